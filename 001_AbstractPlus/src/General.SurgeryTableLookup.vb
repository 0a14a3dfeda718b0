' Maps a primary-site code and a histology code to the name of a surgery table, returned as a
' string such as "Surgery_BREAST", with one function per code set. Each function tests the
' histology first, and a match returns "Surgery_HEMATOP" whatever the site. Otherwise the site
' alone picks the table through a Select Case of code ranges. The two functions share the same
' site table and differ only in which histology codes they treat as hematopoietic. Neither keeps
' any state.
#Region " Imports "

#End Region

Partial Friend Module General

    ''' <summary>
    ''' Both inputs are compared as strings, not numbers, so the ranges are lexical and depend on
    ''' the Option Compare setting. For example "9811" lies between "9800" and "9820", while "980"
    ''' is below "9800" and does not match. A Nothing input compares as an empty string, so it
    ''' matches no histology range and falls to Case Else.
    ''' </summary>
    Public Function SurgeryTable_SiteLookup(ByVal strSite As String, ByVal strHist As String) As String
        Try
            ' This test runs before the site Select, so it overrides every site. With hist "9811"
            ' and site "C509" the result is "Surgery_HEMATOP", not "Surgery_BREAST". Or does not
            ' short-circuit, so every comparison is evaluated.
            If strHist = "9750" Or (strHist >= "9760" And strHist <= "9764") Or (strHist >= "9800" And strHist <= "9820") Or strHist = "9826" Or (strHist >= "9831" And strHist <= "9920") Or (strHist >= "9931" And strHist <= "9964") Or (strHist >= "9980" And strHist <= "9989") Then
                Return "Surgery_HEMATOP"
            End If

            ' Select Case takes the first matching Case, so a code listed in two cases would go to
            ' the earlier one. The site ranges are also lexical: "C0695" sorts after "C069" and so
            ' falls outside the "C000" To "C069" range.
            Select Case strSite
                Case "C420", "C421", "C423", "C424"
                    Return "Surgery_HEMATOP"
                Case "C000" To "C069"
                    Return "Surgery_ORALCAVITY"
                Case "C079" To "C089"
                    Return "Surgery_PAROTID"
                Case "C090" To "C119", "C129" To "C140"
                    Return "Surgery_PHARYNX"
                Case "C150" To "C159"
                    Return "Surgery_ESOPHAGUS"
                Case "C160" To "C169"
                    Return "Surgery_STOMACH"
                Case "C180" To "C189"
                    Return "Surgery_COLON"
                Case "C199"
                    Return "Surgery_RECTOSIGMOID"
                Case "C209"
                    Return "Surgery_RECTUM"
                Case "C210" To "C218"
                    Return "Surgery_ANUS"
                Case "C220" To "C221"
                    Return "Surgery_LIVER"
                Case "C250" To "C259"
                    Return "Surgery_PANCREAS"
                Case "C320" To "C329"
                    Return "Surgery_LARYNX"
                Case "C340" To "C349"
                    Return "Surgery_LUNG"
                Case "C400" To "C419", "C470" To "C479", "C490" To "C499"
                    Return "Surgery_BONES"
                ' C422 is split out from the C420 to C424 hematopoietic group above and goes to
                ' its own table.
                Case "C422"
                    Return "Surgery_SPLEEN"
                Case "C440" To "C449"
                    Return "Surgery_SKIN"
                Case "C500" To "C509"
                    Return "Surgery_BREAST"
                Case "C530" To "C539"
                    Return "Surgery_CERVIX"
                Case "C540" To "C559"
                    Return "Surgery_CORPUSUTERI"
                Case "C569"
                    Return "Surgery_OVARY"
                Case "C619"
                    Return "Surgery_PROSTATE"
                Case "C620" To "C629"
                    Return "Surgery_TESTIS"
                Case "C649", "C659", "C669"
                    Return "Surgery_KIDNEY"
                Case "C670" To "C679"
                    Return "Surgery_BLADDER"
                Case "C700" To "C729"
                    Return "Surgery_BRAIN"
                Case "C739"
                    Return "Surgery_THYROID"
                Case "C770" To "C779"
                    Return "Surgery_LYMPHNODES"
                ' Anything here goes to a shared catch-all table rather than a table of its own.
                ' Any code not covered by any Case, such as "C141", reaches Case Else instead.
                Case "C142" To "C148", "C170" To "C179", "C239", "C240" To "C249", "C260" To "C269", "C300" To "C301", "C310" To "C319", "C339", "C379", "C380" To "C388", "C390" To "C399", "C480" To "C488", "C510" To "C519", "C529", "C570" To "C579", "C589", "C600" To "C609", "C630" To "C639", "C680" To "C689", "C690" To "C699", "C740" To "C749", "C750" To "C759"
                    Return "Surgery_OTHERSITES"
                Case "C760" To "C768", "C809"
                    Return "Surgery_UNKSITES"
                ' Callers receive the literal "UNKNOWN" instead of an exception when the site
                ' matches no range.
                Case Else
                    Return "UNKNOWN"
            End Select
        Catch ex As Exception
            ' Any exception is rethrown to the caller, so the function never hides a failure
            ' behind a default table name.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works like SurgeryTable_SiteLookup, with an identical site table but a different set of
    ''' histology codes that force the hematopoietic table.
    ''' </summary>
    Public Function SurgeryTable_SiteLookup2010(ByVal strSite As String, ByVal strHist As String) As String
        Try
            ' The 2010 histology set differs from the first function's. With hist "9811" and site
            ' "C509", the first function returns "Surgery_HEMATOP". Here "9811" is above "9809"
            ' and below "9840", so the site decides and the result is "Surgery_BREAST".
            If strHist = "9727" Or strHist = "9733" Or strHist = "9741" Or strHist = "9742" Or (strHist >= "9764" And strHist <= "9809") Or strHist = "9832" Or (strHist >= "9840" And strHist <= "9931") Or strHist = "9945" Or strHist = "9946" Or (strHist >= "9950" And strHist <= "9967") Or (strHist >= "9975" And strHist <= "9992") Then
                Return "Surgery_HEMATOP"
            End If

            ' This site mapping must be kept identical to the one in SurgeryTable_SiteLookup.
            ' Editing only one of them would make the two code sets assign different tables to the
            ' same site.
            Select Case strSite
                Case "C420", "C421", "C423", "C424"
                    Return "Surgery_HEMATOP"
                Case "C000" To "C069"
                    Return "Surgery_ORALCAVITY"
                Case "C079" To "C089"
                    Return "Surgery_PAROTID"
                Case "C090" To "C119", "C129" To "C140"
                    Return "Surgery_PHARYNX"
                Case "C150" To "C159"
                    Return "Surgery_ESOPHAGUS"
                Case "C160" To "C169"
                    Return "Surgery_STOMACH"
                Case "C180" To "C189"
                    Return "Surgery_COLON"
                Case "C199"
                    Return "Surgery_RECTOSIGMOID"
                Case "C209"
                    Return "Surgery_RECTUM"
                Case "C210" To "C218"
                    Return "Surgery_ANUS"
                Case "C220" To "C221"
                    Return "Surgery_LIVER"
                Case "C250" To "C259"
                    Return "Surgery_PANCREAS"
                Case "C320" To "C329"
                    Return "Surgery_LARYNX"
                Case "C340" To "C349"
                    Return "Surgery_LUNG"
                Case "C400" To "C419", "C470" To "C479", "C490" To "C499"
                    Return "Surgery_BONES"
                Case "C422"
                    Return "Surgery_SPLEEN"
                Case "C440" To "C449"
                    Return "Surgery_SKIN"
                Case "C500" To "C509"
                    Return "Surgery_BREAST"
                Case "C530" To "C539"
                    Return "Surgery_CERVIX"
                Case "C540" To "C559"
                    Return "Surgery_CORPUSUTERI"
                Case "C569"
                    Return "Surgery_OVARY"
                Case "C619"
                    Return "Surgery_PROSTATE"
                Case "C620" To "C629"
                    Return "Surgery_TESTIS"
                Case "C649", "C659", "C669"
                    Return "Surgery_KIDNEY"
                Case "C670" To "C679"
                    Return "Surgery_BLADDER"
                Case "C700" To "C729"
                    Return "Surgery_BRAIN"
                Case "C739"
                    Return "Surgery_THYROID"
                Case "C770" To "C779"
                    Return "Surgery_LYMPHNODES"
                Case "C142" To "C148", "C170" To "C179", "C239", "C240" To "C249", "C260" To "C269", "C300" To "C301", "C310" To "C319", "C339", "C379", "C380" To "C388", "C390" To "C399", "C480" To "C488", "C510" To "C519", "C529", "C570" To "C579", "C589", "C600" To "C609", "C630" To "C639", "C680" To "C689", "C690" To "C699", "C740" To "C749", "C750" To "C759"
                    Return "Surgery_OTHERSITES"
                Case "C760" To "C768", "C809"
                    Return "Surgery_UNKSITES"
                Case Else
                    Return "UNKNOWN"
            End Select
        Catch ex As Exception
            ' Exceptions propagate as in the first function, and no fallback value is returned.
            Throw ex
        End Try
    End Function

End Module
