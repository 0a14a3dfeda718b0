' Wraps a native collaborative staging library declared from CSdllVB.dll. It keeps one
' fixed-layout datacard that is passed by reference to the library, so calculated fields, error
' bits and messages are written back into the same instance. Text results come back in
' space-filled String buffers whose length travels with each call, and TrimNullChars then cuts
' them at the first null character. GetSchemaNumber resolves site, histology and discriminator
' into m_iSchema and may also set m_iTable; GetLookup, GetNotes, GetFootnotes and the ByRef
' GetDefaultSSF25 read those fields, so a public lookup entry method or GetSchemaNumber must run
' before them. SummarizeErrorCode turns the datacard's bit-flag error code into resource messages,
' keeping only the sections for the calculations that were requested.
Imports System
Imports System.Runtime.InteropServices
Imports System.Data
Imports AbstractPlus.Logger

''' <summary>
''' Each instance carries its own datacard and its own current schema, table and discriminator
''' selection, so separate instances do not share lookup state.
''' </summary>
Public Class CStage

#Region "PInvoke"
    ''' <summary>
    ''' Text-returning calls take a String the caller has pre-filled with spaces, along with that
    ''' buffer's length, and the library writes into it. Callers then pass the result through
    ''' TrimNullChars. A return value of 0 is treated as success wherever the code checks one.
    ''' </summary>
    Public Declare Function CStage_VB_get_version Lib "CSdllVB.dll" Alias "CStage_VB_get_version" (ByVal version As String, ByVal l As Integer) As Integer

    ''' <summary>
    ''' GetSchemaNumber stores this count in m_NumberSchemas. It uses the count to tell a plain
    ''' schema number from a larger value that packs a schema and a table together.
    ''' </summary>
    Public Declare Function CStage_VB_get_number_of_schemas Lib "CSdllVB.dll" Alias "CStage_VB_get_number_of_schemas" () As Short

    ''' <summary>
    ''' GetSchemaNumber treats a result of 0 or less as no schema. It treats a result above the
    ''' schema count as a packed schema and table value.
    ''' </summary>
    Public Declare Function CStage_VB_get_schema_number Lib "CSdllVB.dll" Alias "CStage_VB_get_schema_number" (ByVal site As String, ByVal hist As String, ByVal discriminator As String) As Integer

    Public Declare Function CStage_VB_get_schema_name Lib "CSdllVB.dll" Alias "CStage_VB_get_schema_name" (ByVal schema_number As Integer, ByVal schemaname As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_tables Lib "CSdllVB.dll" Alias "CStage_VB_get_number_of_tables" (ByVal schema_number As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_rows Lib "CSdllVB.dll" Alias "CStage_VB_get_number_of_rows" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_timestamp Lib "CSdllVB.dll" Alias "CStage_VB_get_timestamp" (ByVal timestamp As String, ByVal length As Integer) As Integer

    ''' <summary>
    ''' The datacard is passed ByRef, so the library reads its inputs from m_card and writes its
    ''' derived fields, ErrorCode and messages back into the same structure.
    ''' </summary>
    Public Declare Function CStage_VB_calculate Lib "CSdllVB.dll" Alias "CStage_VB_calculate" (ByRef dc As tDatacard) As Integer

    Public Declare Function CStage_VB_code_is_valid Lib "CSdllVB.dll" Alias "CStage_VB_code_is_valid" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal code_cell_number As Integer, ByVal code As String) As Integer

    ''' <summary>
    ''' The pattern comes back as three hyphen-separated counts. The lookup builders add the counts
    ''' to get the total column count and put the description column at the first count plus one.
    ''' </summary>
    Public Declare Function CStage_VB_get_table_pattern Lib "CSdllVB.dll" Alias "CStage_VB_get_table_pattern" (ByVal schema_number As Integer, table_number As Integer, ByVal pattern As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_description_string Lib "CSdllVB.dll" Alias "CStage_VB_get_description_string" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal row_number As Integer, ByVal descrip As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_code_string Lib "CSdllVB.dll" Alias "CStage_VB_get_code_string" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal row_number As Integer, ByVal code_cell_number As Integer, ByVal code As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_notes Lib "CSdllVB.dll" Alias "CStage_VB_get_number_of_notes" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_note Lib "CSdllVB.dll" Alias "CStage_VB_get_table_note" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal note_number As Integer, ByVal note As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_footnotes Lib "CSdllVB.dll" Alias "CStage_VB_get_number_of_footnotes" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_footnote Lib "CSdllVB.dll" Alias "CStage_VB_get_table_footnote" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal footnote_number As Integer, ByVal footnote As String, ByVal length As Integer) As Integer

    ''' <summary>
    ''' GetCSDescription calls this with a list number taken from eeDerivedTable, not with the field
    ''' number the caller supplied.
    ''' </summary>
    Public Declare Function CStage_VB_get_display_code Lib "CSdllVB.dll" Alias "CStage_VB_get_display_code" (ByVal list_number As Integer, ByVal storage_code As String, ByVal code As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_table_title Lib "CSdllVB.dll" Alias "CStage_VB_get_table_title" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal tabletitle As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_table_subtitle Lib "CSdllVB.dll" Alias "CStage_VB_get_table_subtitle" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal tablesubtitle As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_move_naaccr_to_datacard Lib "CSdllVB.dll" Alias "CStage_VB_move_naaccr_to_datacard" (ByRef dc As tDatacard, ByVal naaccr_buffer As String) As Integer

    Public Declare Function CStage_VB_move_datacard_to_naaccr Lib "CSdllVB.dll" Alias "CStage_VB_move_datacard_to_naaccr" (ByVal naaccr_buffer As String, ByRef dc As tDatacard) As Integer

    Public Declare Function CStage_VB_get_code_col_header Lib "CSdllVB.dll" Alias "CStage_VB_get_code_col_header" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal column_number As Integer, ByVal colheader As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_descrip_col_header Lib "CSdllVB.dll" Alias "CStage_VB_get_descrip_col_header" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal colheader As String, ByVal length As Integer) As Integer

    ''' <summary>
    ''' input_flags and ssf_flags are ByRef, so the library can hand flag words back through them as
    ''' well as through the return value.
    ''' </summary>
    Public Declare Function CStage_VB_validate_inputs Lib "CSdllVB.dll" Alias "CStage_VB_validate_inputs" (ByVal schema_number As Integer, ByRef dc As tDatacard, ByRef input_flags As Integer, ByRef ssf_flags As Integer) As Integer

    Public Declare Function CStage_VB_get_table_usage Lib "CSdllVB.dll" Alias "CStage_VB_get_table_usage" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_currency Lib "CSdllVB.dll" Alias "CStage_VB_get_table_currency" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_role Lib "CSdllVB.dll" Alias "CStage_VB_get_table_role" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_clear_datacard Lib "CSdllVB.dll" Alias "CStage_VB_clear_datacard" (ByRef dc As tDatacard) As Integer

#End Region

#Region "Class Variables"
    ''' <summary>
    ''' Passed ByRef to CStage_VB_calculate and read by GetMessage and GetError. Its char arrays
    ''' must be sized by InitalizeDataCard, or set through DataCard, before any library call
    ''' receives the structure.
    ''' </summary>
    Public m_card As tDatacard
    ''' <summary>
    ''' Holds zero until GetSchemaNumber runs. It is refreshed from the library on every
    ''' GetSchemaNumber call.
    ''' </summary>
    Friend m_NumberSchemas As Short
    ''' <summary>
    ''' Holds the schema chosen by the last GetSchemaNumber call. It is reset to 0 when no schema
    ''' matches, and GetLookup, GetNotes and GetFootnotes read it.
    ''' </summary>
    Private m_iSchema As Integer = 0
    ''' <summary>
    ''' Set by the lookup entry methods from their iCSTable argument. GetSchemaNumber overwrites it
    ''' when the library returns a packed schema and table value.
    ''' </summary>
    Private m_iTable As Short = 0
    ''' <summary>
    ''' Replaced on every GetSchemaNumber call. GetCSLookupValues overwrites it only when it is
    ''' given a non-blank discriminator.
    ''' </summary>
    Private m_sDiscriminator As String = Space(20)
    ''' <summary>
    ''' Written by both GetDefaultSSF25 overloads. It is True unless more than one row was kept, and
    ''' GetCSLookupValuesSSF25 reads it to decide whether notes and footnotes are loaded.
    ''' </summary>
    Private m_bSSF25DefaultValueSelected As Boolean
#End Region

#Region "Class Methods"

#Region "Public"

    ''' <summary>
    ''' Gives every char-array field of the datacard a space-filled array whose length equals its
    ''' MarshalAs SizeConst. An embedded ByValArray whose length does not match the declared size
    ''' cannot be marshaled into the structure.
    ''' </summary>
    Public Sub InitalizeDataCard()

        Try
            Log.Write("Initializing DataCard", True, False)


            ' With targets the field itself, not a property, so each assignment changes m_card in
            ' place instead of changing a copy of the structure.
            With m_card
                ' ErrorCode is the only field that is not a character field. It is not touched
                ' here, so on a reused card it keeps whatever value it last held.
                .site = Space(5).ToCharArray()
                .[hist] = Space(4).ToCharArray()
                .diagnosis_year = Space(4).ToCharArray()
                .csver_original = Space(6).ToCharArray()
                .behav = " "c
                .grade = " "c
                .age = Space(3).ToCharArray()
                .lvi = " "c
                .tsize = Space(3).ToCharArray()
                .ext = Space(3).ToCharArray()
                .exteval = " "c
                .nodes = Space(3).ToCharArray()
                .nodeseval = " "c
                .lnpos = Space(2).ToCharArray()
                .lnexam = Space(2).ToCharArray()
                .mets = Space(2).ToCharArray()
                .metseval = " "c
                .ssf1 = Space(3).ToCharArray()
                .ssf2 = Space(3).ToCharArray()
                .ssf3 = Space(3).ToCharArray()
                .ssf4 = Space(3).ToCharArray()
                .ssf5 = Space(3).ToCharArray()
                .ssf6 = Space(3).ToCharArray()
                .ssf7 = Space(3).ToCharArray()
                .ssf8 = Space(3).ToCharArray()
                .ssf9 = Space(3).ToCharArray()
                .ssf10 = Space(3).ToCharArray()
                .ssf11 = Space(3).ToCharArray()
                .ssf12 = Space(3).ToCharArray()
                .ssf13 = Space(3).ToCharArray()
                .ssf14 = Space(3).ToCharArray()
                .ssf15 = Space(3).ToCharArray()
                .ssf16 = Space(3).ToCharArray()
                .ssf17 = Space(3).ToCharArray()
                .ssf18 = Space(3).ToCharArray()
                .ssf19 = Space(3).ToCharArray()
                .ssf20 = Space(3).ToCharArray()
                .ssf21 = Space(3).ToCharArray()
                .ssf22 = Space(3).ToCharArray()
                .ssf23 = Space(3).ToCharArray()
                .ssf24 = Space(3).ToCharArray()
                .ssf25 = Space(3).ToCharArray()
                .t = Space(12).ToCharArray()
                .tdescr = Space(4).ToCharArray()
                .n = Space(12).ToCharArray()
                .ndescr = Space(4).ToCharArray()
                .m = Space(12).ToCharArray()
                .mdescr = Space(4).ToCharArray()
                .ajcc = Space(12).ToCharArray()
                .ajcc7_t = Space(12).ToCharArray()
                .ajcc7_tdescr = Space(4).ToCharArray()
                .ajcc7_n = Space(12).ToCharArray()
                .ajcc7_ndescr = Space(4).ToCharArray()
                .ajcc7_m = Space(12).ToCharArray()
                .ajcc7_mdescr = Space(4).ToCharArray()
                .ajcc7_stage = Space(12).ToCharArray()
                .t77 = Space(8).ToCharArray()
                .n77 = Space(8).ToCharArray()
                .m77 = Space(8).ToCharArray()
                .ss77 = Space(8).ToCharArray()
                .t2000 = Space(8).ToCharArray()
                .n2000 = Space(8).ToCharArray()
                .m2000 = Space(8).ToCharArray()
                .ss2000 = Space(8).ToCharArray()
                .stor_t = Space(3).ToCharArray()
                .stor_tdescr = Space(3).ToCharArray()
                .stor_n = Space(3).ToCharArray()
                .stor_ndescr = Space(3).ToCharArray()
                .stor_m = Space(3).ToCharArray()
                .stor_mdescr = Space(3).ToCharArray()
                .stor_ajcc = Space(3).ToCharArray()
                .stor_ajcc7_t = Space(4).ToCharArray()
                .stor_ajcc7_tdescr = Space(3).ToCharArray()
                .stor_ajcc7_n = Space(4).ToCharArray()
                .stor_ajcc7_ndescr = Space(3).ToCharArray()
                .stor_ajcc7_m = Space(4).ToCharArray()
                .stor_ajcc7_mdescr = Space(3).ToCharArray()
                .stor_ajcc7_stage = Space(4).ToCharArray()
                .stor_ss77 = Space(3).ToCharArray()
                .stor_ss2000 = Space(3).ToCharArray()
                ' Derived_AJCC6_StGrp_Field is 3000, which is the same as the SizeConst on
                ' messages, so this buffer matches the declared length. Changing that constant
                ' would break the match.
                .messages = Space(Derived_AJCC6_StGrp_Field).ToCharArray()
            End With
        Catch ex As Exception
            Log.Write("Problem found in CStage.getVersion " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Sub

    ''' <summary>
    ''' Summarizes the CS Error Codes.
    ''' </summary>
    ''' <returns>The summary of the errors</returns>
    Public Function SummarizeErrorCode(ByVal errcode As Long, ByVal iCS_Pref As Integer, ByVal strErrMsg As String) As String
        ' Builds the message text only when errcode has at least one bit inside CSTAGEFAIL. Each
        ' section is gated by a bit in iCS_Pref: a group header is added when any bit of the group
        ' is set, followed by one detail line per set component. Example: errcode 2 with iCS_Pref
        ' 4 matches TNMorEVALSFAIL (254), AJCCFAIL (142), TNMAJCCFAIL (14) and EXTAJCCFAIL, which
        ' gives four lines: TNMorEvals, AJCC, TNMAJCC and ExtAJCC.
        Dim sOutput As String = String.Empty
        Try
            Log.Write("Summarizing ErrorCode ", True, False)

            ' The Long result of the And is converted to Boolean, so any nonzero overlap counts as
            ' True. A code with only NONFAILMSG (1) or schema-selection bits from 65536 to 524288
            ' set lies outside the mask, so the method returns an empty string.
            If (errcode And CSTAGEFAIL) Then
                'See if there was an error with AJCC first
                If (iCS_Pref And CS_COMPUTEAJCC) Then
                    If (errcode And TNMorEVALSFAIL) Then
                        sOutput &= My.Resources.TNMorEvalsFailMsg & vbCrLf
                        If (errcode And AJCCFAIL) Then
                            sOutput &= My.Resources.AJCCFailMsg & vbCrLf
                            ' The TNM header is added once whether or not the extension bit is
                            ' set. The extension, nodes and mets bits each only add their own
                            ' detail line after it.
                            If (errcode And TNMAJCCFAIL) Then
                                If (errcode And EXTAJCCFAIL) Then
                                    sOutput &= My.Resources.TNMAJCCFailMsg & vbCrLf
                                    sOutput &= My.Resources.ExtAJCCFailMsg & vbCrLf
                                Else
                                    sOutput &= My.Resources.TNMAJCCFailMsg & vbCrLf
                                End If
                                If (errcode And NODESAJCCFAIL) Then
                                    sOutput &= My.Resources.NodesAJCCFailMsg & vbCrLf
                                End If
                                If (errcode And METSAJCCFAIL) Then
                                    sOutput &= My.Resources.MetsAJCCFailMsg & vbCrLf
                                End If
                            End If
                            If (errcode And STAGEAJCCFAIL) Then
                                sOutput &= My.Resources.StageAJCCFailMsg & vbCrLf
                            End If
                        End If
                        ' The evaluation messages sit inside the TNMorEVALSFAIL test, because that
                        ' mask includes all three evaluation bits (16, 32 and 64).
                        If (errcode And EVALSFAIL) Then
                            If (errcode And EXTEVALFAIL) Then
                                sOutput &= My.Resources.EvalsFailMsg & vbCrLf
                                sOutput &= My.Resources.ExtEvalFailMsg & vbCrLf
                            Else
                                sOutput &= My.Resources.EvalsFailMsg & vbCrLf
                            End If
                            If (errcode And NODESEVALFAIL) Then
                                sOutput &= My.Resources.NodesEvalFailMsg & vbCrLf
                            End If
                            If (errcode And METSEVALFAIL) Then
                                sOutput &= My.Resources.MetsEvalFailMsg & vbCrLf
                            End If
                        End If
                    End If

                    ' Uses the same layout as the AJCC 6 block but tests the bits from 1048576 up
                    ' to 67108864.
                    If (errcode And TNM7orEVALS7FAIL) Then
                        sOutput &= My.Resources.TNM7orEvals7FailMsg & vbCrLf
                        If (errcode And AJCC7FAIL) Then
                            sOutput &= My.Resources.AJCC7FailMsg & vbCrLf
                            If (errcode And TNMAJCC7FAIL) Then
                                If (errcode And EXTAJCC7FAIL) Then
                                    sOutput &= My.Resources.TNMAJCC7FailMsg & vbCrLf
                                    sOutput &= My.Resources.ExtAJCC7FailMsg & vbCrLf
                                Else
                                    sOutput &= My.Resources.TNMAJCC7FailMsg & vbCrLf
                                End If
                                If (errcode And NODESAJCC7FAIL) Then
                                    sOutput &= My.Resources.NodesAJCC7FailMsg & vbCrLf
                                End If
                                If (errcode And METSAJCC7FAIL) Then
                                    sOutput &= My.Resources.MetsAJCC7FailMsg & vbCrLf
                                End If
                            End If
                            If (errcode And STAGEAJCC7FAIL) Then
                                sOutput &= My.Resources.StageAJCC7FailMsg & vbCrLf
                            End If
                        End If
                        If (errcode And EVALS7FAIL) Then
                            If (errcode And EXTEVALAJCC7FAIL) Then
                                sOutput &= My.Resources.Evals7FailMsg & vbCrLf
                                sOutput &= My.Resources.ExtEvalAJCC7FailMsg & vbCrLf
                            Else
                                sOutput &= My.Resources.Evals7FailMsg & vbCrLf
                            End If
                            If (errcode And NODESEVALAJCC7FAIL) Then
                                sOutput &= My.Resources.NodesEvalAJCC7FailMsg & vbCrLf
                            End If
                            If (errcode And METSEVALAJCC7FAIL) Then
                                sOutput &= My.Resources.MetsEvalAJCC7FailMsg & vbCrLf
                            End If
                        End If
                    End If
                End If

                ' Tested with CS_COMPUTESEER77 (1). It covers bits 256 to 2048, whose sum is
                ' SEER77FAIL, 3840.
                If (CS_COMPUTESEER77 And iCS_Pref) Then
                    If (errcode And SEER77FAIL) Then
                        sOutput &= My.Resources.SEER77FailMsg & vbCrLf

                        If (errcode And TNM77FAIL) Then
                            If (errcode And EXT77FAIL) Then
                                sOutput &= My.Resources.TNM77FailMsg & vbCrLf
                                sOutput &= My.Resources.Ext77FailMsg & vbCrLf
                            Else
                                sOutput &= My.Resources.TNM77FailMsg & vbCrLf
                            End If

                            If (errcode And NODES77FAIL) Then
                                sOutput &= My.Resources.Nodes77FailMsg & vbCrLf
                            End If

                            If (errcode And METS77FAIL) Then
                                sOutput &= My.Resources.Mets77FailMsg & vbCrLf
                            End If
                        End If

                        If (errcode And STAGE77FAIL) Then
                            sOutput &= My.Resources.Stage77FailMsg & vbCrLf
                        End If
                    End If
                End If

                ' Tested with CS_COMPUTESEER2000 (2). It covers bits 4096 to 32768, whose sum is
                ' SEER2000FAIL, 61440.
                If (CS_COMPUTESEER2000 And iCS_Pref) Then
                    If (errcode And SEER2000FAIL) Then
                        sOutput &= My.Resources.SEER2000FailMsg & vbCrLf

                        If (errcode And TNM2000FAIL) Then
                            If (errcode And EXT2000FAIL) Then
                                sOutput &= My.Resources.TNM2000FailMsg & vbCrLf
                                sOutput &= My.Resources.Ext2000FailMsg & vbCrLf
                            Else
                                sOutput &= My.Resources.TNM2000FailMsg & vbCrLf
                            End If

                            If (errcode And NODES2000FAIL) Then
                                sOutput &= My.Resources.Nodes2000FailMsg & vbCrLf
                            End If

                            If (errcode And METS2000FAIL) Then
                                sOutput &= My.Resources.Mets2000FailMsg & vbCrLf
                            End If
                        End If

                        If (errcode And STAGE2000FAIL) Then
                            sOutput &= My.Resources.Stage2000FailMsg & vbCrLf
                        End If
                    End If

                End If

                ' A failure bit can be set while no requested section produced a line, for example
                ' SEER77 bits with iCS_Pref 4. In that case only the library's own message text,
                ' if any, is returned, after the disclaimer and a blank line.
                If (String.IsNullOrEmpty(sOutput)) Then
                    If (String.IsNullOrEmpty(strErrMsg)) Then
                        Return String.Empty
                    Else
                        ' Bare line feeds in the library text are turned into CRLF so the text
                        ' shows as separate lines in Windows controls.
                        Return String.Format("{0}{1}{1}{2}", My.Resources.DisclaimerStatement, vbCrLf, strErrMsg.Replace(Chr(10), vbCrLf))
                    End If
                End If

                ' sOutput already ends with a CRLF, so the two further CRLFs leave two blank lines
                ' before the disclaimer. Another blank line separates the disclaimer from the
                ' library text.
                If (String.IsNullOrEmpty(strErrMsg)) Then
                    Return String.Format("{0}", sOutput)
                Else
                    Return String.Format("{0}{1}{1}{2}{1}{1}{3}", sOutput, vbCrLf, My.Resources.DisclaimerStatement, strErrMsg.Replace(Chr(10), vbCrLf))
                End If

            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Log.Write("Problem found in CStage.SummarizeErrorCode " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)

        Finally
            ' The Finally block also runs on each early Return, so the completion line is logged
            ' on every path, including the exception path.
            Log.Write("Summarizing ErrorCode Complete", True, False)
        End Try

    End Function

    ''' <summary>
    ''' Calls the CS function to get the description based on the Value passed
    ''' </summary>
    ''' <param name="iFieldNo">CS ID for the Collaborative Stage Field</param>
    ''' <param name="strValue">Value to Find the CS Description for</param>
    ''' <returns>Returns the CS Description</returns>
    Public Function GetCSDescription(ByVal iFieldNo As Integer, ByVal strValue As String) As String
        ' Maps the record field number to the library's list number, then asks the library to
        ' render strValue as display text in a 150-character buffer. A field number not listed
        ' leaves iListNumber at 0, and that 0 is still passed to the library. Any nonzero return
        ' gives an empty string.
        Dim ret As Integer
        Dim outputText As String = String.Empty
        Dim iListNumber As Integer

        Try

            ' Turns the empty string into 150 spaces, matching the length passed to
            ' CStage_VB_get_display_code.
            outputText = outputText.PadRight(150)


            'This is done because the List Number as used by CS dll is a different than in the Rec
            Select Case iFieldNo

                Case Derived_AJCC6_T_Field
                    iListNumber = eeDerivedTable.AJCC6_T
                    Exit Select
                Case Derived_AJCC6_N_Field
                    iListNumber = eeDerivedTable.AJCC6_N
                    Exit Select
                Case Derived_AJCC6_M_Field
                    iListNumber = eeDerivedTable.AJCC6_M
                    Exit Select
                Case Derived_AJCC6_StGrp_Field
                    iListNumber = eeDerivedTable.AJCC6_STAGE
                    Exit Select
                Case Derived_SS1977_Field
                    iListNumber = eeDerivedTable.SEERSS1977
                    Exit Select
                Case Derived_SS2000_Field
                    iListNumber = eeDerivedTable.SEERSS2000
                    Exit Select
                ' The AJCC 6 and AJCC 7 descriptor fields share the T_Eval, N_Eval and M_Eval
                ' lists, so both editions get the same descriptor text.
                Case Derived_AJCC6_T_Descr_Field
                    iListNumber = eeDerivedTable.T_Eval
                    Exit Select
                Case Derived_AJCC6_N_Descr_Field
                    iListNumber = eeDerivedTable.N_Eval
                    Exit Select
                Case Derived_AJCC6_M_Descr_Field
                    iListNumber = eeDerivedTable.M_Eval
                    Exit Select
                Case Derived_AJCC7_T_Field
                    iListNumber = eeDerivedTable.AJCC7_T
                    Exit Select
                Case Derived_AJCC7_N_Field
                    iListNumber = eeDerivedTable.AJCC7_N
                    Exit Select
                Case Derived_AJCC7_M_Field
                    iListNumber = eeDerivedTable.AJCC7_M
                    Exit Select
                Case Derived_AJCC7_StGrp_Field
                    iListNumber = eeDerivedTable.AJCC7_STAGE
                    Exit Select
                Case Derived_AJCC7_T_Descr_Field
                    iListNumber = eeDerivedTable.T_Eval
                    Exit Select
                Case Derived_AJCC7_N_Descr_Field
                    iListNumber = eeDerivedTable.N_Eval
                    Exit Select
                Case Derived_AJCC7_M_Descr_Field
                    iListNumber = eeDerivedTable.M_Eval
                    Exit Select
            End Select


            ret = CStage_VB_get_display_code(iListNumber, strValue, outputText, 150)

            If ret = 0 Then
                ' Trim runs before the cut at the first null, so it removes only whitespace after
                ' any null. Text before the null comes back as the library wrote it.
                Return TrimNullChars(outputText.Trim)
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetCSDescription " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try


    End Function

    ''' <summary>
    ''' Gets the current Version number of the CS DLL
    ''' </summary>
    ''' <returns>String with Version number. For example 02.06</returns>
    Public Function getVersion() As String
        ' Callers get the whole 15-character buffer: no TrimNullChars or Trim is applied here, and
        ' the library's return value is not checked.
        Try

            Dim strVersion As String = Space(15)
            CStage_VB_get_version(strVersion, 15)
            Return strVersion
        Catch ex As Exception
            Log.Write("Problem found in CStage.getVersion " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Builds a lookup table in the same way as GetLookup, but for the Schema and Table arguments.
    ''' It then reports a default SSF25 code only when at most one row survives the description
    ''' filter. It sets m_bSSF25DefaultValueSelected and returns the first column of the first row,
    ''' or an empty string.
    ''' </summary>
    Private Function GetDefaultSSF25(Schema As Long, Table As Integer) As String


        Dim x As Integer, i As Integer
        Dim ret As Integer
        Dim xCount As Short
        Dim iCodes As Short
        Dim iCodeIndex As Integer
        Dim iDescIndex As Short
        Dim bFirst As Boolean
        Dim bFirstDesc As Boolean
        Dim temp As Object
        Dim strPattern As String = Space(20)
        Dim strDescrip As String = Space(5000)
        Dim strCode As String = Space(20)
        Dim colheader As String = Space(40)
        Dim tLookup As Object = New DataTable("CSLookup")
        Dim strDefault As String
        Try

            ' The row count is raised by one and the loop runs to xCount - 1, so rows 1 to N are
            ' read. For example, 4 rows give xCount 5 and x from 1 to 4.
            xCount = CStage_VB_get_number_of_rows(Schema, Table) + 1

            ' With a pattern of "1-2-1", iCodes is 4 and iDescIndex is 2: column 1 is a code,
            ' column 2 is the description and columns 3 and 4 are codes. The split needs at least
            ' three numeric parts for the CInt calls to succeed.
            ret = CStage_VB_get_table_pattern(Schema, Table, strPattern, 20)
            'need to figure out the number of columns
            temp = strPattern.Split("-"c)
            iCodes = CInt(temp(0)) + CInt(temp(1)) + CInt(temp(2))
            iDescIndex = CInt(temp(0)) + 1

            ' iCodeIndex counts code columns only, skipping the description slot, so code headers
            ' are requested as cells 1, 2, 3 and so on. When a header call fails, the column is
            ' named "Code" followed by the cell number.
            iCodeIndex = 1
            For i = 1 To iCodes
                colheader = Space(40)
                If i = iDescIndex Then 'Description column
                    ret = CStage_VB_get_descrip_col_header(Schema, Table, colheader, 40)
                    ' Rows later store the description through the column name "Description", so
                    ' this header text must read exactly that. Two headers with the same text
                    ' would make Columns.Add throw.
                    tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                Else
                    ret = CStage_VB_get_code_col_header(Schema, Table, iCodeIndex, colheader, 40)
                    If ret = 0 Then
                        tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                    Else
                        tLookup.Columns.Add(New DataColumn("Code" & Convert.ToString(iCodeIndex)))
                    End If
                    iCodeIndex = iCodeIndex + 1
                End If
            Next
            Dim r As DataRow
            For x = 1 To xCount - 1
                r = tLookup.NewRow
                For i = 1 To iCodes
                    strCode = Space(20)

                    If (i <> iDescIndex) Then 'this is not the place for descrip
                        ' The code cell requested is i for the first column and i - 1 after it.
                        ' This follows the column order when the description is in column 2: with
                        ' iDescIndex 2, columns 1, 3 and 4 read cells 1, 2 and 3.
                        If i = 1 Then
                            ret = CStage_VB_get_code_string(m_iSchema, Table, x, i, strCode, 20)
                        Else
                            ret = CStage_VB_get_code_string(m_iSchema, Table, x, i - 1, strCode, 20)
                        End If

                        If ret = 0 Then
                            strCode = TrimNullChars(strCode).Trim()
                            If strCode.Length = 0 Then strCode = String.Empty Else strCode.Replace(Chr(10), vbCrLf)

                            ' Set when a code in any row, whether kept or not, equals the
                            ' DefaultSSF25 resource. It stays set for the rest of the scan.
                            If strCode = My.Resources.DefaultSSF25 Then bFirstDesc = True
                            r(i - 1) = strCode
                        End If
                    Else 'this is the place for descrip
                        strDescrip = Space(5000)

                        ret = CStage_VB_get_description_string(Schema, Table, x, strDescrip, 5000)

                        If ret = 0 Then
                            strDescrip = TrimNullChars(strDescrip).Trim()
                            ' And evaluates both searches. A row is kept only when its description
                            ' contains neither the ObsoleteDataString nor the BlankString
                            ' resource. If the description call fails, bFirst keeps the previous
                            ' row's value.
                            If strDescrip.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescrip.IndexOf(My.Resources.BlankString) < 0 Then
                                strDescrip.Replace(Chr(10), vbCrLf)
                                r("Description") = strDescrip.Trim
                                bFirst = True
                            Else
                                bFirst = False
                            End If
                        End If
                    End If
                Next

                If bFirst = True Then
                    tLookup.Rows.Add(r)
                    iCodeIndex = 1
                End If
            Next


            Dim view As DataView = New DataView(tLookup)

            ' More than one kept row means no single default exists. Otherwise the flag is set,
            ' and a code is returned only when the DefaultSSF25 code was seen.
            If tLookup.rows.count > 1 Then
                m_bSSF25DefaultValueSelected = False
                strDefault = String.Empty

            ElseIf bFirstDesc = True Then
                m_bSSF25DefaultValueSelected = True
                strDefault = tLookup.Rows(0).Item(0)

            Else
                m_bSSF25DefaultValueSelected = True
                strDefault = String.Empty
            End If

            Return strDefault
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetDefaultSSF25 " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try


    End Function

    ''' <summary>
    ''' Resolves the schema with the stored discriminator and loads the title, subtitle, lookup,
    ''' notes and footnotes through ByRef arguments. In the branch that uses the ByRef
    ''' GetDefaultSSF25, bDefault comes back True and notes and footnotes are left as passed, unless
    ''' more than one lookup row was kept.
    ''' </summary>
    Public Function GetCSLookupValuesSSF25(ByVal strSite As String, ByVal strHistType As String, ByVal iCSTable As Short, ByRef strSchema As String, ByRef strTitle As String, ByRef strSubTitle As String, ByRef dvNotes As DataView, ByRef dvLookup As DataView, ByRef dvFootNotes As DataView, ByRef bDefault As Boolean, ByRef strDefault As String) As Boolean

        Try
            m_iTable = iCSTable
            If GetSchemaNumber(strSite, strHistType, m_sDiscriminator, m_iSchema) = False Then Return False
            ' GetSchemaNumber may replace m_iTable with the table packed into a large schema
            ' value. If that leaves 0, the caller's table number is restored.
            If m_iTable = 0 Then m_iTable = iCSTable

            ' Space(100) gives 100-character buffers that match the lengths passed to the title
            ' and subtitle calls.
            strTitle = Space(100)
            strSubTitle = Space(100)
            strSchema = getSchemaName(m_iSchema)

            If m_iSchema > m_NumberSchemas Then  'SSF25 works when SSF25 lookup is to be used
                CStage_VB_get_table_title(m_iSchema, m_iTable, strTitle, 100)
                strTitle = TrimNullChars(strTitle)
                CStage_VB_get_table_subtitle(m_iSchema, m_iTable, strSubTitle, 100)
                strSubTitle = TrimNullChars(strSubTitle)
                dvNotes = GetNotes()
                dvLookup = GetLookup()
                dvFootNotes = GetFootnotes()
                Return True
            Else
                ' Title and subtitle are not passed through TrimNullChars in this branch, so any
                ' null padding reaches the caller.
                CStage_VB_get_table_title(m_iSchema, m_iTable, strTitle, 100)
                CStage_VB_get_table_subtitle(m_iSchema, m_iTable, strSubTitle, 100)
                ' A single String argument selects the ByRef overload. That overload reads
                ' m_iSchema and m_iTable, returns the view of kept rows and fills strDefault.
                dvLookup = GetDefaultSSF25(strDefault)
                bDefault = True
                If m_bSSF25DefaultValueSelected = False Then
                    dvNotes = GetNotes()
                    dvFootNotes = GetFootnotes()
                    bDefault = False
                End If
                Return True
            End If
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetCSLookupValuesSSF25 " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Same flow as GetCSLookupValuesSSF25 but always returns the full lookup, notes and footnotes.
    ''' It forwards sCSVerOrg so that GetLookup can decide whether obsolete rows are kept. Title and
    ''' subtitle are returned untrimmed.
    ''' </summary>
    Public Function GetCSLookupValues(ByVal strSite As String, ByVal strHistType As String, ByVal iCSTable As Short, ByRef strSchema As String, ByRef strTitle As String, ByRef strSubTitle As String, ByRef dvNotes As DataView, ByRef dvLookup As DataView, ByRef dvFootNotes As DataView, ByRef strDiscriminator As String, ByRef sCSVerOrg As String) As Boolean

        Try
            m_iTable = iCSTable
            ' A non-blank strDiscriminator replaces the stored one. A blank one keeps the stored
            ' value, so a discriminator set by GetSchemaNumber carries into this call.
            If Trim(strDiscriminator) <> String.Empty Then m_sDiscriminator = strDiscriminator
            If GetSchemaNumber(strSite, strHistType, m_sDiscriminator, m_iSchema) = False Then Return False
            If m_iTable = 0 Then m_iTable = iCSTable

            strTitle = Space(100)
            strSubTitle = Space(100)
            strSchema = getSchemaName(m_iSchema)
            CStage_VB_get_table_title(m_iSchema, m_iTable, strTitle, 100)
            CStage_VB_get_table_subtitle(m_iSchema, m_iTable, strSubTitle, 100)
            dvNotes = GetNotes()
            dvLookup = GetLookup(sCSVerOrg)
            dvFootNotes = GetFootnotes()
            Return True
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetCSLookupValues " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

#End Region

#Region "Private"

    ''' <summary>
    ''' Returns the lookup table for the specified schema and table
    ''' </summary>
    ''' <returns>Returns a DataView object of the lookup table</returns>
    Private Function GetLookup(Optional ByVal sCSVerOrg As String = "020000") As DataView


        ' Builds a DataTable for m_iSchema and m_iTable from the pattern, the column headers and
        ' each row's code and description strings. Rows whose description is filtered out are
        ' dropped unless the original version sorts before "020000".
        Dim x As Integer, i As Integer
        Dim ret As Integer
        Dim xCount As Short
        Dim iCodes As Short
        Dim iCodeIndex As Integer
        Dim iDescIndex As Short
        Dim bFirst As Boolean = False
        Dim bFirstLine As Boolean
        Dim temp As Object
        Dim strPattern As String = Space(20)
        Dim strDescrip As String = Space(5000)
        Dim strCode As String = Space(20)
        Dim colheader As String = Space(40)
        Dim tLookup As Object = New DataTable("CSLookup")
        'bFirstLine keeps the obsolete lines in the lookup for versions prior to 020000
        Try
            ' Versions are compared as six-digit strings. For example, "010401" sorts before
            ' "020000", so obsolete rows are kept. The default "020000", or a blank version, drops them.
            If (Trim(sCSVerOrg) <> String.Empty AndAlso String.Compare(sCSVerOrg, "020000") < 0) Then
                bFirstLine = True
            Else
                bFirstLine = False
            End If

            ' The row count is raised by one and the loop runs to xCount - 1, so library rows 1 to
            ' N are visited.
            xCount = CStage_VB_get_number_of_rows(m_iSchema, m_iTable) + 1

            ret = CStage_VB_get_table_pattern(m_iSchema, m_iTable, strPattern, 20)
            'need to figure out the number of columns
            temp = TrimNullChars(strPattern).Split("-"c)
            iCodes = CInt(temp(0)) + CInt(temp(1)) + CInt(temp(2))
            iDescIndex = CInt(temp(0)) + 1

            iCodeIndex = 1
            For i = 1 To iCodes
                colheader = Space(40)
                If i = iDescIndex Then 'Description column
                    ret = CStage_VB_get_descrip_col_header(m_iSchema, m_iTable, colheader, 40)
                    tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                Else
                    ret = CStage_VB_get_code_col_header(m_iSchema, m_iTable, iCodeIndex, colheader, 40)
                    If ret = 0 Then
                        tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                    Else
                        tLookup.Columns.Add(New DataColumn("Code" & Convert.ToString(iCodeIndex)))
                    End If
                    iCodeIndex = iCodeIndex + 1
                End If
            Next
            Dim r As DataRow
            For x = 1 To xCount - 1
                r = tLookup.NewRow
                For i = 1 To iCodes
                    strCode = Space(20)

                    If (i <> iDescIndex) Then 'this is not the place for descrip
                        If i = 1 Then
                            ret = CStage_VB_get_code_string(m_iSchema, m_iTable, x, i, strCode, 20)
                        Else
                            ret = CStage_VB_get_code_string(m_iSchema, m_iTable, x, i - 1, strCode, 20)
                        End If

                        If ret = 0 Then
                            ' Only null padding is removed here; trailing spaces stay, unlike the
                            ' SSF25 builders, which also Trim the code.
                            strCode = TrimNullChars(strCode)
                            If strCode.Length = 0 Then strCode = String.Empty Else strCode.Replace(Chr(10), vbCrLf)
                            r(i - 1) = strCode
                        End If
                    Else 'this is the place for descrip
                        strDescrip = Space(5000)

                        ret = CStage_VB_get_description_string(m_iSchema, m_iTable, x, strDescrip, 5000)

                        If ret = 0 Then
                            strDescrip = TrimNullChars(strDescrip).Trim()
                            ' And evaluates both IndexOf calls. A description containing either
                            ' resource string takes the version-dependent branch below.
                            If strDescrip.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescrip.IndexOf(My.Resources.BlankString) < 0 Then
                                strDescrip = strDescrip.Replace(Chr(10), vbCrLf)
                                r("Description") = strDescrip.Trim
                                bFirst = True
                            ElseIf (bFirstLine = True) Then
                                strDescrip = strDescrip.Replace(Chr(10), vbCrLf)
                                r("Description") = strDescrip.Trim
                                bFirst = True
                            Else
                                bFirst = False
                            End If
                        End If
                    End If
                Next

                ' A row is added only after all of its columns have been filled, and only when the
                ' description test kept it.
                If bFirst = True Then
                    tLookup.Rows.Add(r)
                    iCodeIndex = 1
                End If
            Next

            Return New DataView(tLookup)
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetLookup " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns a one-column table named "Note" with one row per library note for m_iSchema and
    ''' m_iTable, numbered from 1. A count of zero gives an empty table that still has the column.
    ''' </summary>
    Private Function GetNotes() As DataView

        Dim x As Integer
        Dim strNote As String = Space(5000)
        ' Declared As Object, so Columns, NewRow and Rows are resolved by late binding at run
        ' time.
        Dim tNotes As Object = New DataTable
        Dim rNote As DataRow, cNote As Object = New DataColumn("Note")

        Try

            x = CStage_VB_get_number_of_notes(m_iSchema, m_iTable)
            tNotes.Columns.Add(cNote)

            For i As Short = 1 To x
                strNote = Space(5000)
                ' The buffer length is passed as strNote.Length, so it always matches the 5000
                ' spaces set just above.
                CStage_VB_get_table_note(m_iSchema, m_iTable, i, strNote, strNote.Length)
                strNote = TrimNullChars(strNote).Trim()
                strNote = strNote.Replace(Chr(10), vbCrLf)
                rNote = tNotes.NewRow
                rNote("Note") = strNote
                tNotes.Rows.Add(rNote)
            Next

            Return New DataView(tNotes)

        Catch ex As Exception
            Log.Write("Problem found in CStage.GetNotes " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetNotes, with a "Footnote" column. Every footnote becomes a row, even when
    ''' its text is empty after trimming.
    ''' </summary>
    Private Function GetFootnotes() As DataView

        Dim i As Short
        Dim x As Integer
        Dim strFootnote As String = Space(5000)
        Dim tFootnotes As Object = New DataTable
        Dim rFootnote As DataRow, cFootnote As Object = New DataColumn("Footnote")

        Try
            x = CStage_VB_get_number_of_footnotes(m_iSchema, m_iTable)
            tFootnotes.Columns.Add(cFootnote)

            For i = 1 To x
                strFootnote = Space(5000)
                CStage_VB_get_table_footnote(m_iSchema, m_iTable, i, strFootnote, strFootnote.Length)
                strFootnote = TrimNullChars(strFootnote).Trim()
                strFootnote = strFootnote.Replace(Chr(10), vbCrLf)
                rFootnote = tFootnotes.NewRow
                rFootnote("Footnote") = strFootnote
                tFootnotes.Rows.Add(rFootnote)
            Next

            Return New DataView(tFootnotes)

        Catch ex As Exception
            Log.Write("Problem found in CStage.GetFootnotes " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Builds the lookup for m_iSchema and m_iTable and returns its view whatever the outcome.
    ''' Three kept rows give a False flag and an empty default. One kept row, with the DefaultSSF25
    ''' code seen, gives a True flag and that row's first column. Zero rows give a True flag and an
    ''' empty default.
    ''' </summary>
    Private Function GetDefaultSSF25(ByRef strDefault As String) As DataView


        Dim x As Integer, i As Integer
        Dim ret As Integer
        Dim xCount As Short
        Dim iCodes As Short
        Dim iCodeIndex As Integer
        Dim iDescIndex As Short
        Dim bFirst As Boolean
        Dim bFirstDesc As Boolean = False
        Dim temp As Object
        Dim strPattern As String = Space(20)
        Dim strDescrip As String = Space(5000)
        Dim strCode As String = Space(20)
        Dim colheader As String = Space(40)
        Dim tLookup As Object = New DataTable("CSLookup")

        Try

            xCount = CStage_VB_get_number_of_rows(m_iSchema, m_iTable) + 1

            ret = CStage_VB_get_table_pattern(m_iSchema, m_iTable, strPattern, 20)
            'need to figure out the number of columns
            temp = TrimNullChars(strPattern).Split("-"c)
            iCodes = CInt(temp(0)) + CInt(temp(1)) + CInt(temp(2))
            iDescIndex = CInt(temp(0)) + 1

            iCodeIndex = 1
            For i = 1 To iCodes
                colheader = Space(40)
                If i = iDescIndex Then 'Description column
                    ret = CStage_VB_get_descrip_col_header(m_iSchema, m_iTable, colheader, 40)
                    tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                Else
                    ret = CStage_VB_get_code_col_header(m_iSchema, m_iTable, iCodeIndex, colheader, 40)
                    If ret = 0 Then
                        tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                    Else
                        tLookup.Columns.Add(New DataColumn("Code" & Convert.ToString(iCodeIndex)))
                    End If
                    iCodeIndex = iCodeIndex + 1
                End If
            Next
            Dim r As DataRow
            For x = 1 To xCount - 1
                r = tLookup.NewRow
                For i = 1 To iCodes
                    strCode = Space(20)

                    If (i <> iDescIndex) Then 'this is not the place for descrip
                        If (i = 1) Then
                            ret = CStage_VB_get_code_string(m_iSchema, m_iTable, x, i, strCode, 20)
                        Else
                            ret = CStage_VB_get_code_string(m_iSchema, m_iTable, x, i - 1, strCode, 20)
                        End If

                        If ret = 0 Then
                            strCode = TrimNullChars(strCode).Trim()
                            If strCode.Length = 0 Then strCode = String.Empty Else strCode.Replace(Chr(10), vbCrLf)

                            If strCode = My.Resources.DefaultSSF25 Then bFirstDesc = True
                            r(i - 1) = strCode
                        End If
                    Else 'this is the place for descrip
                        strDescrip = Space(5000)

                        ret = CStage_VB_get_description_string(m_iSchema, m_iTable, x, strDescrip, 5000)

                        If ret = 0 Then
                            strDescrip = TrimNullChars(strDescrip).Trim()
                            If strDescrip.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescrip.IndexOf(My.Resources.BlankString) < 0 Then
                                strDescrip = strDescrip.Replace(Chr(10), vbCrLf)
                                r("Description") = strDescrip.Trim
                                bFirst = True
                            Else
                                bFirst = False
                            End If
                        End If
                    End If
                Next

                If bFirst = True Then
                    tLookup.Rows.Add(r)
                    iCodeIndex = 1
                End If
            Next

            Dim view As Object = New DataView(tLookup)

            If tLookup.rows.count > 1 Then
                m_bSSF25DefaultValueSelected = False
                strDefault = String.Empty

            ElseIf bFirstDesc = True AndAlso tLookup.rows.count = 1 Then
                m_bSSF25DefaultValueSelected = True
                strDefault = tLookup.Rows(0).Item(0)

            Else
                m_bSSF25DefaultValueSelected = True
                strDefault = String.Empty
            End If

            Return view
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetDefaultSSF25 " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Public and independent of the stored selection: it reads only iSchema and iTable. It returns
    ''' the first column of the single kept row, or an empty string when zero or several rows
    ''' survive the description filter. The DefaultSSF25 resource is not consulted here.
    ''' </summary>
    Public Function GetDefaultSSFValue(ByVal iSchema As Integer, ByVal iTable As Integer) As String


        Dim x As Integer, i As Integer
        Dim ret As Integer
        Dim xCount As Short
        Dim iCodes As Short
        Dim iCodeIndex As Integer
        Dim iDescIndex As Short
        Dim bFirst As Boolean
        Dim temp As Object
        Dim strPattern As String = Space(20)
        Dim strDescrip As String = Space(5000)
        Dim strCode As String = Space(20)
        Dim colheader As String = Space(40)
        Dim tLookup As Object = New DataTable("CSLookup")

        Try

            xCount = CStage_VB_get_number_of_rows(iSchema, iTable) + 1

            ret = CStage_VB_get_table_pattern(iSchema, iTable, strPattern, 20)
            'need to figure out the number of columns
            temp = TrimNullChars(strPattern).Split("-"c)
            iCodes = CInt(temp(0)) + CInt(temp(1)) + CInt(temp(2))
            iDescIndex = CInt(temp(0)) + 1

            iCodeIndex = 1
            For i = 1 To iCodes
                colheader = Space(40)
                If i = iDescIndex Then 'Description column
                    ret = CStage_VB_get_descrip_col_header(iSchema, iTable, colheader, 40)
                    tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                Else
                    ret = CStage_VB_get_code_col_header(iSchema, iTable, iCodeIndex, colheader, 40)
                    If ret = 0 Then
                        tLookup.Columns.Add(New DataColumn(TrimNullChars(colheader).Trim))
                    Else
                        tLookup.Columns.Add(New DataColumn("Code" & Convert.ToString(iCodeIndex)))
                    End If
                    iCodeIndex = iCodeIndex + 1
                End If
            Next
            Dim r As DataRow
            For x = 1 To xCount - 1
                r = tLookup.NewRow
                For i = 1 To iCodes
                    strCode = Space(20)

                    If (i <> iDescIndex) Then 'this is not the place for descrip
                        If (i = 1) Then
                            ret = CStage_VB_get_code_string(iSchema, iTable, x, i, strCode, 20)
                        Else
                            ret = CStage_VB_get_code_string(iSchema, iTable, x, i - 1, strCode, 20)
                        End If

                        If ret = 0 Then
                            strCode = TrimNullChars(strCode).Trim()
                            If strCode.Length = 0 Then strCode = String.Empty Else strCode.Replace(Chr(10), vbCrLf)
                            r(i - 1) = strCode
                        End If
                    Else 'this is the place for descrip
                        strDescrip = Space(5000)

                        ret = CStage_VB_get_description_string(iSchema, iTable, x, strDescrip, 5000)

                        If ret = 0 Then
                            strDescrip = TrimNullChars(strDescrip).Trim()
                            If strDescrip.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescrip.IndexOf(My.Resources.BlankString) < 0 Then
                                strDescrip.Replace(Chr(10), vbCrLf)
                                r("Description") = strDescrip.Trim
                                bFirst = True
                            Else
                                bFirst = False
                            End If
                        End If
                    End If
                Next

                If bFirst = True Then
                    tLookup.Rows.Add(r)
                    iCodeIndex = 1
                End If
            Next

            ' Item(0) is the first column, which is a code column unless the pattern's first count
            ' is zero.
            If tLookup.rows.count = 1 Then
                Return tLookup.Rows(0).Item(0)
            End If

            Return String.Empty

        Catch ex As Exception
            Log.Write("Problem found in CStage.GetDefaultSSFValue " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Cuts strValue at the first Chr(0). For example, "AB" + Chr(0) + "CD" gives index 2 and
    ''' returns "AB"; a leading null returns empty; no null returns the string unchanged. The ByRef
    ''' argument is only read, so the caller's variable is not altered. A Nothing argument throws,
    ''' and the error is logged and rethrown.
    ''' </summary>
    Public Function TrimNullChars(ByRef strValue As String) As String
        Dim index As Short
        Try
            index = strValue.IndexOf(Chr(0))
            If index >= 1 Then
                Return strValue.Substring(0, index)
            ElseIf index = 0 Then
                Return String.Empty
            Else
                Return strValue
            End If
        Catch ex As Exception
            Log.Write("Problem found in CStage.TrimNullChars " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' tDatacard is a structure, so Get returns a copy. The copy's char arrays are the same array
    ''' objects, so element writes through the copy still reach m_card.
    ''' </summary>
    Public Property DataCard() As tDatacard
        Get
            Return m_card
        End Get
        Set(ByVal value As tDatacard)
            m_card = value
        End Set
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Does nothing, so m_card's arrays stay Nothing until InitalizeDataCard runs or DataCard is
    ''' assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds the string from the whole messages array, so trailing spaces and nulls are kept.
    ''' Callers may need TrimNullChars.
    ''' </summary>
    Public Function GetMessage() As String
        Return New String(m_card.messages)
    End Function

    ''' <summary>
    ''' Widens the Integer ErrorCode to Long, which is the type SummarizeErrorCode accepts.
    ''' </summary>
    Public Function GetError() As Long
        Return m_card.ErrorCode
    End Function

#End Region

#Region "Collaborative Stage Code"

    ''' <summary>
    ''' Passes m_card ByRef to the library, so the calculated stages and the error bits land in
    ''' m_card. Read them afterwards with GetError, GetMessage or DataCard.
    ''' </summary>
    Public Function ComputeCollaborativeStaging() As Integer

        CStage_VB_calculate(m_card)
    End Function

    ''' <summary>
    ''' List numbers used by CStage_VB_get_display_code. GetCSDescription maps record field numbers
    ''' onto them.
    ''' </summary>
    Public Enum eeDerivedTable
        AJCC6_T = 1
        AJCC6_N = 2
        AJCC6_M = 3
        AJCC6_STAGE = 4
        SEERSS1977 = 5
        SEERSS2000 = 6
        T_Eval = 7
        N_Eval = 8
        M_Eval = 9
        AJCC7_T = 10
        AJCC7_N = 11
        AJCC7_M = 12
        AJCC7_STAGE = 13
    End Enum

    ''' <summary>
    ''' Stores the discriminator, refreshes the schema count and asks the library for a schema.
    ''' Results of 0 or less clear m_iSchema and return False. Results above the count are split
    ''' into a schema number and a table number, which is written to m_iTable.
    ''' </summary>
    Public Function GetSchemaNumber(ByVal strSite As String, ByVal strHistology As String, ByVal strDiscriminator As String, ByRef iSchema As Integer) As Boolean

        Dim iTemp As Integer
        Try

            m_sDiscriminator = strDiscriminator

            m_NumberSchemas = CStage_VB_get_number_of_schemas()
            iSchema = CStage_VB_get_schema_number(strSite, strHistology, m_sDiscriminator)

            If iSchema <= 0 Then
                iSchema = 0
                m_iSchema = 0
                Return False
            End If

            If iSchema > m_NumberSchemas Then
                iTemp = iSchema
                ' Example: 196613 is 3 × 65536 + 5, so the division converted to Integer gives
                ' schema 3 and Mod gives table 5.
                iSchema = iTemp / 65536
                m_iTable = iTemp Mod 65536
            End If

            m_iSchema = iSchema
            Return True
        Catch ex As Exception
            Log.Write("Problem found in CStage.GetSchemaNumber " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns the name in a 50-character buffer, cut at the first null. The library's return value
    ''' is not checked.
    ''' </summary>
    Public Function getSchemaName(ByVal iSchema As Integer) As String
        Dim strSchemaName = Space(50)
        Try


            CStage_VB_get_schema_name(iSchema, strSchemaName, 50)
            Return TrimNullChars(strSchemaName)

        Catch ex As Exception
            Log.Write("Problem found in CStage.getSchemaName " & Chr(13) & Chr(10) & ex.Message, True, False)
            Throw (ex)
        End Try

    End Function

#End Region

#Region " Enums "

    ''' <summary>
    ''' The layout of the datacard exchanged with the library. VB structures are laid out
    ''' sequentially, so the field order and each SizeConst must stay as they are for the library to
    ''' find each field.
    ''' </summary>
    Public Structure tDatacard
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public [hist] As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Public site As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public diagnosis_year As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Public csver_original As Char()
        Public behav As Char
        Public grade As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public age As Char()
        Public lvi As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public tsize As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ext As Char()
        Public exteval As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public nodes As Char()
        Public nodeseval As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Public lnpos As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Public lnexam As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Public mets As Char()
        Public metseval As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf1 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf2 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf3 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf4 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf5 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf6 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf7 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf8 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf9 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf10 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf11 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf12 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf13 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf14 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf15 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf16 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf17 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf18 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf19 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf20 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf21 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf22 As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf23 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf24 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public ssf25 As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public t As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public tdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public n As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public ndescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public m As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public mdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public ajcc As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public ajcc7_t As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public ajcc7_tdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public ajcc7_n As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public ajcc7_ndescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public ajcc7_m As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public ajcc7_mdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public ajcc7_stage As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public t77 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public n77 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public m77 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public ss77 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public t2000 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public n2000 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public m2000 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Public ss2000 As Char()

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_t As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_tdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_n As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ndescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_m As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_mdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ajcc As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public stor_ajcc7_t As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ajcc7_tdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public stor_ajcc7_n As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ajcc7_ndescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public stor_ajcc7_m As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ajcc7_mdescr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Public stor_ajcc7_stage As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ss77 As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Public stor_ss2000 As Char()
        ''' <summary>
        ''' Bit flags defined by the constants below. GetError returns them and SummarizeErrorCode
        ''' interprets them.
        ''' </summary>
        Public ErrorCode As Integer
        ''' <summary>
        ''' Read whole by GetMessage. InitalizeDataCard sizes this buffer with a constant whose
        ''' value is also 3000.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3000)> Public messages As Char()
    End Structure

    Friend Const ATTRROLE_INPUT As Integer = 0
    Friend Const ATTRROLE_HISTOINC As Integer = 1
    Friend Const ATTRROLE_HISTOEXC As Integer = 2
    Friend Const ATTRROLE_STAGE As Integer = 3
    Friend Const ATTRROLE_EXTRA As Integer = 4


    ''' <summary>
    ''' Calculation-request bits that callers combine with Or. SummarizeErrorCode tests iCS_Pref
    ''' with And, so 7 asks for the SEER 1977, SEER 2000 and AJCC sections.
    ''' </summary>
    Friend Const CS_NOCOMPUTE As Short = 0
    Friend Const CS_COMPUTEAJCC As Short = 4
    Friend Const CS_COMPUTESEER77 As Short = 1
    Friend Const CS_COMPUTESEER2000 As Short = 2

    Friend Const Derived_AJCC6_T_Field As Integer = 2940
    Friend Const Derived_AJCC6_N_Field As Integer = 2960
    Friend Const Derived_AJCC6_M_Field As Integer = 2980
    Friend Const Derived_AJCC6_StGrp_Field As Integer = 3000
    Friend Const Derived_SS1977_Field As Integer = 3010
    Friend Const Derived_SS2000_Field As Integer = 3020

    Friend Const Derived_AJCC6_T_Descr_Field As Integer = 2950
    Friend Const Derived_AJCC6_N_Descr_Field As Integer = 2970
    Friend Const Derived_AJCC6_M_Descr_Field As Integer = 2990

    Friend Const Derived_AJCC7_T_Field As Integer = 3400
    Friend Const Derived_AJCC7_N_Field As Integer = 3410
    Friend Const Derived_AJCC7_M_Field As Integer = 3420
    Friend Const Derived_AJCC7_StGrp_Field As Integer = 3430

    Friend Const Derived_AJCC7_T_Descr_Field As Integer = 3402
    Friend Const Derived_AJCC7_N_Descr_Field As Integer = 3412
    Friend Const Derived_AJCC7_M_Descr_Field As Integer = 3422

    ''' <summary>
    ''' Each base flag is a distinct power of two, so the composite masks below are sums of separate
    ''' bits, and each sum equals the Or of those bits.
    ''' </summary>
    Friend Const AOK As Short = 0
    Friend Const NONFAILMSG As Short = 1
    Friend Const EXTAJCCFAIL As Short = 2
    Friend Const NODESAJCCFAIL As Short = 4
    Friend Const METSAJCCFAIL As Short = 8
    Friend Const EXTEVALFAIL As Short = 16
    Friend Const NODESEVALFAIL As Short = 32
    Friend Const METSEVALFAIL As Short = 64
    Friend Const STAGEAJCCFAIL As Short = 128

    ''' <summary>
    ''' TNMAJCCFAIL = 2 + 4 + 8 = 14, AJCCFAIL = 142, EVALSFAIL = 16 + 32 + 64 = 112 and
    ''' TNMorEVALSFAIL = 254.
    ''' </summary>
    Friend Const TNMAJCCFAIL As Short = EXTAJCCFAIL + NODESAJCCFAIL + METSAJCCFAIL
    Friend Const AJCCFAIL As Short = STAGEAJCCFAIL + TNMAJCCFAIL
    Friend Const EVALSFAIL As Short = EXTEVALFAIL + NODESEVALFAIL + METSEVALFAIL
    Friend Const TNMorEVALSFAIL As Short = EVALSFAIL + AJCCFAIL

    Friend Const EXT77FAIL As Short = 256
    Friend Const NODES77FAIL As Short = 512
    Friend Const METS77FAIL As Short = 1024
    Friend Const STAGE77FAIL As Short = 2048
    Friend Const TNM77FAIL As Short = EXT77FAIL + NODES77FAIL + METS77FAIL
    Friend Const SEER77FAIL As Short = TNM77FAIL + STAGE77FAIL

    Friend Const EXT2000FAIL As Short = 4096
    ''' <summary>
    ''' CShort(8192) has the same value as the plain literal 8192. TNM2000FAIL, 28672, still fits in
    ''' a Short.
    ''' </summary>
    Friend Const NODES2000FAIL As Short = CShort(8192)
    Friend Const METS2000FAIL As Short = 16384
    ''' <summary>
    ''' 32768 is one above Short's maximum of 32767, so this constant and SEER2000FAIL (61440) are
    ''' Integer.
    ''' </summary>
    Friend Const STAGE2000FAIL As Integer = 32768
    Friend Const TNM2000FAIL As Short = EXT2000FAIL + NODES2000FAIL + METS2000FAIL
    Friend Const SEER2000FAIL As Integer = TNM2000FAIL + STAGE2000FAIL

    ''' <summary>
    ''' Per-component masks that join the AJCC bit and the evaluation bit, for example TorEFAIL = 2
    ''' + 16 = 18.
    ''' </summary>
    Friend Const TorEFAIL As Short = (EXTAJCCFAIL + EXTEVALFAIL)
    Friend Const NorEFAIL As Short = (NODESAJCCFAIL + NODESEVALFAIL)
    Friend Const MorEFAIL As Short = (METSAJCCFAIL + METSEVALFAIL)
    ''' <summary>
    ''' These schema-selection bits lie outside CSTAGEFAIL. SCHEMASLECTIONFAIL = 65536 + 131072 +
    ''' 262144 = 458752.
    ''' </summary>
    Friend Const SITEFAIL As Integer = 65536
    Friend Const HISTFAIL As Integer = 131072
    Friend Const DISCRIMINATORFIAL As Integer = 262144
    Friend Const VERSIONFAIL As Integer = 524288
    Friend Const SITEorHISTFAIL As Integer = (SITEFAIL + HISTFAIL)
    Friend Const SCHEMASLECTIONFAIL As Integer = (SITEorHISTFAIL + DISCRIMINATORFIAL)
    ' AJCC 7 Fields
    Friend Const EXTAJCC7FAIL As Integer = 1048576
    ''' <summary>
    ''' The AJCC 7 flags take bits 2^20 to 2^26, above the schema-selection bits, so the two groups
    ''' never overlap.
    ''' </summary>
    Friend Const NODESAJCC7FAIL As Integer = 2097152
    Friend Const METSAJCC7FAIL As Integer = 4194304
    Friend Const EXTEVALAJCC7FAIL As Integer = 8388608
    Friend Const NODESEVALAJCC7FAIL As Integer = 16777216
    Friend Const METSEVALAJCC7FAIL As Integer = 33554432
    Friend Const STAGEAJCC7FAIL As Integer = 67108864
    Friend Const TNMAJCC7FAIL As Integer = (EXTAJCC7FAIL + NODESAJCC7FAIL + METSAJCC7FAIL)
    Friend Const AJCC7FAIL As Integer = (STAGEAJCC7FAIL + TNMAJCC7FAIL)

    Friend Const EVALS7FAIL As Integer = (EXTEVALAJCC7FAIL + NODESEVALAJCC7FAIL + METSEVALAJCC7FAIL)
    Friend Const TNM7orEVALS7FAIL As Integer = (EVALS7FAIL + AJCC7FAIL)

    ''' <summary>
    ''' Sums to 133234686: bits 2 to 32768 (65534) plus the seven AJCC 7 bits (133169152).
    ''' NONFAILMSG and the schema-selection bits are left out.
    ''' </summary>
    Friend Const CSTAGEFAIL As Integer = (TNM7orEVALS7FAIL + TNMorEVALSFAIL + SEER77FAIL + SEER2000FAIL)

#End Region

End Class
