Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class CStage

#Region "Declarations"

#Region "Enums"

    ''' <summary>
    ''' These values are passed unchanged as list_number to CStage_VB_get_display_code, so the
    ''' numbers themselves matter, not just the names.
    ''' </summary>
    Enum eeDerivedTable As Integer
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

#End Region

#Region "Constants"

    'These are Error flag bits put together by Collaborative STAGING for VB 
    'to indicate that an error has occured.

    '* No AJCC-Related failures *
    Friend Const AOK As Short = &H0
    ''' <summary>
    ''' NONFAILMSG lies outside every summary mask, so it never produces a line in
    ''' SummarizeErrorCode.
    ''' </summary>
    Friend Const NONFAILMSG As Short = &H1              'This bit is set if a message is displayed on execute screen with an error.
    '* AJCC 6-related failures *
    Friend Const EXTAJCCFAIL As Short = &H2
    Friend Const NODESAJCCFAIL As Short = &H4
    Friend Const METSAJCCFAIL As Short = &H8
    Friend Const EXTEVALFAIL As Short = &H10
    Friend Const NODESEVALFAIL As Short = &H20
    Friend Const METSEVALFAIL As Short = &H40
    Friend Const STAGEAJCCFAIL As Short = &H80
    '* summary AJCC flags *
    Friend Const TNMAJCCFAIL As Short = EXTAJCCFAIL Or NODESAJCCFAIL Or METSAJCCFAIL
    ''' <summary>
    ''' AJCCFAIL is &amp;H8E, and TNMAJCCFAIL is &amp;HE. SummarizeErrorCode tests these group masks
    ''' before the single bits.
    ''' </summary>
    Friend Const AJCCFAIL As Short = EXTAJCCFAIL Or NODESAJCCFAIL Or METSAJCCFAIL Or STAGEAJCCFAIL
    Friend Const EVALSFAIL As Short = EXTEVALFAIL Or NODESEVALFAIL Or METSEVALFAIL
    ''' <summary>
    ''' TNMorEVALSFAIL is &amp;HFE, which is every AJCC 6 bit except NONFAILMSG.
    ''' </summary>
    Friend Const TNMorEVALSFAIL As Short = AJCCFAIL Or EVALSFAIL
    '* SEER 1977 relayed failures *
    Friend Const EXT77FAIL As Short = &H100
    Friend Const NODES77FAIL As Short = &H200
    Friend Const METS77FAIL As Short = &H400
    Friend Const STAGE77FAIL As Short = &H800
    '* summary 1977-related flags *
    Friend Const TNM77FAIL As Short = EXT77FAIL Or NODES77FAIL Or METS77FAIL
    ''' <summary>
    ''' SEER77FAIL is &amp;HF00, and TNM77FAIL is &amp;H700.
    ''' </summary>
    Friend Const SEER77FAIL As Short = TNM77FAIL Or STAGE77FAIL
    '* SEER 2000 relayed failures *
    Friend Const EXT2000FAIL As Short = &H1000
    Friend Const NODES2000FAIL As Short = &H2000
    Friend Const METS2000FAIL As Short = &H4000
    ''' <summary>
    ''' &amp;H8000 is 32768, which is beyond Short's range, so this flag alone is an Integer. The
    ''' unsuffixed hex literal stays positive.
    ''' </summary>
    Friend Const STAGE2000FAIL As Integer = &H8000
    '* summary 2000-related flags *
    Friend Const TNM2000FAIL As Short = EXT2000FAIL Or NODES2000FAIL Or METS2000FAIL
    ''' <summary>
    ''' With no type given, Short Or Integer widens to Integer. The value is &amp;HF000, bits 12 to
    ''' 15.
    ''' </summary>
    Friend Const SEER2000FAIL = TNM2000FAIL Or STAGE2000FAIL
    '* In AJCC6 a failure for nodeseval and EXTEVALFAIL has no effect on outputs *
    '	so nodeseval and EXTEVALFAIL is not tested for Failures
    '* specific inputs causing failure *
    Friend Const TorEFAIL As Short = EXTAJCCFAIL Or EXTEVALFAIL
    Friend Const NorEFAIL As Short = NODESAJCCFAIL Or NODESEVALFAIL
    Friend Const MorEFAIL As Short = METSAJCCFAIL Or METSEVALFAIL
    ''' <summary>
    ''' These bits are written in decimal: 65536 = &amp;H10000, 131072 = &amp;H20000, 262144 =
    ''' &amp;H40000 and 524288 = &amp;H80000. They sit between the SEER 2000 bits and the AJCC 7
    ''' bits.
    ''' </summary>
    Friend Const SITEFAIL As Integer = 65536
    Friend Const HISTFAIL As Integer = 131072
    Friend Const DISCRIMINATORFIAL As Integer = 262144
    Friend Const VERSIONFAIL As Integer = 524288

    Friend Const SITEorHISTFAIL As Integer = SITEFAIL Or HISTFAIL
    ''' <summary>
    ''' SCHEMASLECTIONFAIL is &amp;H70000. VERSIONFAIL is not part of it.
    ''' </summary>
    Friend Const SCHEMASLECTIONFAIL As Integer = SITEorHISTFAIL Or DISCRIMINATORFIAL

    '* AJCC7-related failures *
    ' TNM failures for Stage:

    Friend Const EXTAJCC7FAIL As Integer = &H100000
    Friend Const NODESAJCC7FAIL As Integer = &H200000
    Friend Const METSAJCC7FAIL As Integer = &H400000
    Friend Const EXTEVALAJCC7FAIL As Integer = &H800000
    Friend Const NODESEVALAJCC7FAIL As Integer = &H1000000
    Friend Const METSEVALAJCC7FAIL As Integer = &H2000000
    Friend Const STAGEAJCC7FAIL As Integer = &H4000000

    ' summary AJCC flags 
    Friend Const TNMAJCC7FAIL As Integer = EXTAJCC7FAIL Or NODESAJCC7FAIL Or METSAJCC7FAIL
    ''' <summary>
    ''' AJCC7FAIL is &amp;H4700000, and EVALS7FAIL below is &amp;H3800000.
    ''' </summary>
    Friend Const AJCC7FAIL As Integer = TNMAJCC7FAIL Or STAGEAJCC7FAIL
    Friend Const EVALS7FAIL As Integer = EXTEVALAJCC7FAIL Or NODESEVALAJCC7FAIL Or METSEVALAJCC7FAIL
    ''' <summary>
    ''' TNM7orEVALS7FAIL is &amp;H7F00000, the seven AJCC 7 bits.
    ''' </summary>
    Friend Const TNM7orEVALS7FAIL = AJCC7FAIL Or EVALS7FAIL
    ' summary flags:
    Friend Const CSTAGEFAIL As Integer = SEER2000FAIL Or SEER77FAIL Or TNMorEVALSFAIL Or AJCC7FAIL Or TNM7orEVALS7FAIL

    'Schema numbers for derived tables.
    Friend Const Derived_AJCC6_T_Field As Integer = 2940
    ''' <summary>
    ''' These field numbers are the cases of the Select in GetCSDescription, so each must stay
    ''' distinct.
    ''' </summary>
    Friend Const Derived_AJCC6_N_Field As Integer = 2960
    Friend Const Derived_AJCC6_M_Field As Integer = 2980
    ''' <summary>
    ''' 3000 is also used as the length of the messages array in InitalizeDataCard.
    ''' </summary>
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
    ''' <summary>
    ''' GetCSDescription maps the AJCC 7 description fields to the same T_Eval, N_Eval and M_Eval
    ''' lists as the AJCC 6 ones.
    ''' </summary>
    Friend Const Derived_AJCC7_T_Descr_Field As Integer = 3402
    Friend Const Derived_AJCC7_N_Descr_Field As Integer = 3412
    Friend Const Derived_AJCC7_M_Descr_Field As Integer = 3422

    'Values of the table "role" attribute, as returned by CStage*_get_table_role () function
    ' only some "roles" will appear in the documented Coding Instructions.  These need to be 
    '   displayed on Execute screens in more than one schema or are Stage tables.

    Friend Const ATTRROLE_INPUT As Integer = 0
    Friend Const ATTRROLE_HISTOINC As Integer = 1
    Friend Const ATTRROLE_HISTOEXC As Integer = 2
    Friend Const ATTRROLE_STAGE As Integer = 3
    Friend Const ATTRROLE_EXTRA As Integer = 4

#End Region

#Region "Structure"

    ''' <summary>
    ''' Sequential layout with the default Ansi character set: each Char marshals as one byte, and
    ''' fields are laid out in declaration order. The order and the SizeConst values here therefore
    ''' define the card layout that the native calls read and write.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Structure tDatacard

        'site, hist, lvistology
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public hist() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public site() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public diagnosis_year() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public csver_original() As Char

        'TNM Elements
        Public behav As Char
        Public grade As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public age() As Char
        Public lvi As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public tsize() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ext() As Char
        Public exteval As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public nodes() As Char
        Public nodeseval As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public lnpos() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public lnexam() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public mets() As Char
        Public metseval As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf1() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf2() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf3() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf4() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf5() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf6() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf7() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf8() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf9() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf10() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf11() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf12() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf13() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf14() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf15() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf16() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf17() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf18() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf19() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf20() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf21() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf22() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf23() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf24() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public ssf25() As Char
        ' AJCC ACS SCHEMAS 
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public t() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public tdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public n() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public ndescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public m() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public mdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public ajcc() As Char

        ' AJCC7 Values:
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public ajcc7_t() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public ajcc7_tdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public ajcc7_n() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public ajcc7_ndescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public ajcc7_m() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public ajcc7_mdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public ajcc7_stage() As Char

        ' SEER-SUMMARY STAGE SCHEMAS 
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public t77() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public n77() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public m77() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public ss77() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public t2000() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public n2000() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public m2000() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public ss2000() As Char

        'STORage for derived values
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_t() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_tdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_n() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ndescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_m() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_mdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ajcc() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public stor_ajcc7_t() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ajcc7_tdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public stor_ajcc7_n() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ajcc7_ndescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public stor_ajcc7_m() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ajcc7_mdescr() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public stor_ajcc7_stage() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ss77() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public stor_ss2000() As Char
        ''' <summary>
        ''' Holds the failure bits defined above. SummarizeErrorCode decodes them.
        ''' </summary>
        Public ErrorCode As Integer
        ''' <summary>
        ''' 3000 characters of message text. GetMessage returns all of them, padding included.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3000)> Public messages() As Char
    End Structure

#End Region

#Region "DLL Import Functions"

    Friend Const CS_NOCOMPUTE As Short = 0
    ''' <summary>
    ''' Preference bits, combined with Or: 1 is SEER 1977, 2 is SEER 2000 and 4 is AJCC.
    ''' SummarizeErrorCode reports only the parts whose bit is set.
    ''' </summary>
    Friend Const CS_COMPUTEAJCC As Short = 4               'COMPUTE_AJCC    
    Friend Const CS_COMPUTESEER77 As Short = 1             'COMPUTE_SEER77  
    Friend Const CS_COMPUTESEER2000 As Short = 2           'COMPUTE_SEER2000
    ''' <summary>
    ''' This is a public field, so callers may fill it directly. DataCard exposes the same storage
    ''' by value.
    ''' </summary>
    Public m_card As tDatacard
    ''' <summary>
    ''' Set by GetSchemaNumber, and 0 until the first call.
    ''' </summary>
    Friend m_NumberSchemas As Short
    ''' <summary>
    ''' m_iSchema and m_iTable select the table read by GetLookup, GetNotes, GetFootnotes and
    ''' GetDefaultSSF25, so they must be set before those calls.
    ''' </summary>
    Private m_iSchema As Integer = 0
    Private m_iTable As Short = 0
    Private m_sDiscriminator As String = Space(20)
    ''' <summary>
    ''' Written by GetDefaultSSF25 and read by GetCSLookupValuesSSF25 right after.
    ''' </summary>
    Private m_bSSF25DefaultValueSelected As Boolean

#Region "CStage Functions"

#Region "Para Out are passed as Reference and can handle string and array of char"

    ''' <summary>
    ''' String arguments are ANSI output buffers. Fill each with Space(n) and pass n as the length,
    ''' never more than the string's length.
    ''' </summary>
    Public Declare Function CStage_VB_get_version Lib "CSdllVB.dll" (ByVal version As String, ByVal l As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_schemas Lib "CSdllVB.dll" () As Short

    Public Declare Function CStage_VB_get_schema_number Lib "CSdllVB.dll" (ByVal site As String, ByVal hist As String, ByVal discriminator As String) As Integer

    Public Declare Function CStage_VB_get_schema_name Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal schemaname As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_tables Lib "CSdllVB.dll" (ByVal schema_number As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_rows Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_timestamp Lib "CSdllVB.dll" (ByVal timestamp As String, ByVal length As Integer) As Integer

    ''' <summary>
    ''' The card goes ByRef, so the marshaller copies it to native memory and back, and outputs land
    ''' in the variable passed.
    ''' </summary>
    Public Declare Function CStage_VB_calculate Lib "CSdllVB.dll" (ByRef dc As tDatacard) As Integer

    Public Declare Function CStage_VB_code_is_valid Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal code_cell_number As Integer, ByVal code As String) As Integer

    Public Declare Function CStage_VB_get_table_pattern Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal pattern As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_description_string Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal row_number As Integer, ByVal descrip As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_code_string Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal row_number As Integer, ByVal code_cell_number As Integer, ByVal code As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_notes Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_note Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal note_number As Integer, ByVal note As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_number_of_footnotes Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_footnote Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal footnote_number As Integer, ByVal footnote As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_display_code Lib "CSdllVB.dll" (ByVal list_number As Integer, ByVal storage_code As String, ByVal code As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_table_title Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal tabletitle As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_table_subtitle Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal tablesubtitle As String, ByVal length As Integer) As Integer

#End Region

#Region "ByRef Functions Decl can handle data card strucure argument"

    Public Declare Function CStage_VB_move_naaccr_to_datacard Lib "CSdllVB.dll" (ByRef dc As tDatacard, ByVal naaccr_buffer As String) As Integer

    Public Declare Function CStage_VB_move_datacard_to_naaccr Lib "CSdllVB.dll" (ByVal naaccr_buffer As String, ByRef dc As tDatacard) As Integer

    Public Declare Function CStage_VB_get_code_col_header Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal column_number As Integer, ByVal colheader As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_get_descrip_col_header Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer, ByVal colheader As String, ByVal length As Integer) As Integer

    Public Declare Function CStage_VB_validate_inputs Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByRef dc As tDatacard, ByRef input_flags As Integer, ByRef ssf_flags As Integer) As Integer

    Public Declare Function CStage_VB_get_table_usage Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_currency Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_get_table_role Lib "CSdllVB.dll" (ByVal schema_number As Integer, ByVal table_number As Integer) As Integer

    Public Declare Function CStage_VB_clear_datacard Lib "CSdllVB.dll" (ByRef dc As tDatacard) As Integer

#End Region

#End Region

#End Region

#End Region

#Region "DataCard Sendable to Dll"
    ''' <summary>
    ''' Every array is created with exactly its SizeConst length. An embedded array of any other
    ''' length cannot be marshalled, so each Space(n) must stay equal to the SizeConst of its field.
    ''' </summary>
    Public Sub InitalizeDataCard()
        m_card.site = Space(5).ToCharArray
        m_card.hist = Space(4).ToCharArray
        m_card.diagnosis_year = Space(4).ToCharArray
        m_card.csver_original = Space(6).ToCharArray

        m_card.behav = " "c
        m_card.grade = " "c
        m_card.age = Space(3).ToCharArray
        m_card.lvi = " "c
        m_card.tsize = Space(3).ToCharArray()
        m_card.ext = Space(3).ToCharArray()
        m_card.exteval = " "c
        m_card.nodes = Space(3).ToCharArray()
        m_card.nodeseval = " "c
        m_card.lnpos = Space(2).ToCharArray
        m_card.lnexam = Space(2).ToCharArray
        m_card.mets = Space(2).ToCharArray()
        m_card.metseval = " "c

        m_card.ssf1 = Space(3).ToCharArray
        m_card.ssf2 = Space(3).ToCharArray
        m_card.ssf3 = Space(3).ToCharArray
        m_card.ssf4 = Space(3).ToCharArray
        m_card.ssf5 = Space(3).ToCharArray
        m_card.ssf6 = Space(3).ToCharArray
        m_card.ssf7 = Space(3).ToCharArray
        m_card.ssf8 = Space(3).ToCharArray
        m_card.ssf9 = Space(3).ToCharArray
        m_card.ssf10 = Space(3).ToCharArray
        m_card.ssf11 = Space(3).ToCharArray
        m_card.ssf12 = Space(3).ToCharArray
        m_card.ssf13 = Space(3).ToCharArray
        m_card.ssf14 = Space(3).ToCharArray
        m_card.ssf15 = Space(3).ToCharArray
        m_card.ssf16 = Space(3).ToCharArray
        m_card.ssf17 = Space(3).ToCharArray
        m_card.ssf18 = Space(3).ToCharArray
        m_card.ssf19 = Space(3).ToCharArray
        m_card.ssf20 = Space(3).ToCharArray
        m_card.ssf21 = Space(3).ToCharArray
        m_card.ssf22 = Space(3).ToCharArray
        m_card.ssf23 = Space(3).ToCharArray
        m_card.ssf24 = Space(3).ToCharArray
        m_card.ssf25 = Space(3).ToCharArray

        m_card.t = Space(12).ToCharArray
        m_card.tdescr = Space(4).ToCharArray
        m_card.n = Space(12).ToCharArray
        m_card.ndescr = Space(4).ToCharArray
        m_card.m = Space(12).ToCharArray
        m_card.mdescr = Space(4).ToCharArray
        m_card.ajcc = Space(12).ToCharArray


        m_card.ajcc7_t = Space(12).ToCharArray
        m_card.ajcc7_tdescr = Space(4).ToCharArray
        m_card.ajcc7_n = Space(12).ToCharArray
        m_card.ajcc7_ndescr = Space(4).ToCharArray
        m_card.ajcc7_m = Space(12).ToCharArray
        m_card.ajcc7_mdescr = Space(4).ToCharArray
        m_card.ajcc7_stage = Space(12).ToCharArray

        m_card.t77 = Space(8).ToCharArray
        m_card.n77 = Space(8).ToCharArray
        m_card.m77 = Space(8).ToCharArray
        m_card.ss77 = Space(8).ToCharArray
        m_card.t2000 = Space(8).ToCharArray
        m_card.n2000 = Space(8).ToCharArray
        m_card.m2000 = Space(8).ToCharArray
        m_card.ss2000 = Space(8).ToCharArray

        'STORage for derived values
        m_card.stor_t = Space(3).ToCharArray
        m_card.stor_tdescr = Space(3).ToCharArray
        m_card.stor_n = Space(3).ToCharArray
        m_card.stor_ndescr = Space(3).ToCharArray
        m_card.stor_m = Space(3).ToCharArray
        m_card.stor_mdescr = Space(3).ToCharArray
        m_card.stor_ajcc = Space(3).ToCharArray
        ' The AJCC 7 stored T, N, M and stage fields are 4 characters and the other stored fields
        ' are 3, matching their declarations.
        m_card.stor_ajcc7_t = Space(4).ToCharArray
        m_card.stor_ajcc7_tdescr = Space(3).ToCharArray
        m_card.stor_ajcc7_n = Space(4).ToCharArray
        m_card.stor_ajcc7_ndescr = Space(3).ToCharArray
        m_card.stor_ajcc7_m = Space(4).ToCharArray
        m_card.stor_ajcc7_mdescr = Space(3).ToCharArray
        m_card.stor_ajcc7_stage = Space(4).ToCharArray

        m_card.stor_ss77 = Space(3).ToCharArray
        m_card.stor_ss2000 = Space(3).ToCharArray
        ' Derived_AJCC6_StGrp_Field is 3000, the same as the SizeConst of messages. A change to
        ' either constant breaks the match.
        m_card.messages = Space(Derived_AJCC6_StGrp_Field).ToCharArray

    End Sub

#End Region

    ''' <summary>
    ''' Builds one line per failure bit in errcode, limited to the computations selected in
    ''' iCS_Pref, then appends strErrMsg after a disclaimer. Example: errcode &amp;H12 (EXTAJCCFAIL
    ''' and EXTEVALFAIL) with iCS_Pref 4 gives six lines: TNM-or-evals, AJCC, TNM, extension, evals
    ''' and extension eval.
    ''' </summary>
    Public Function SummarizeErrorCode(ByVal errcode As Long, ByVal iCS_Pref As Integer, ByVal strErrMsg As String) As String
        Dim strSummaryMsg As String = String.Empty
        ' CSTAGEFAIL is &H7F0FFFE. It leaves out NONFAILMSG (bit 0) and the site, histology,
        ' discriminator and version bits (&H10000 to &H80000). A code that carries only those bits
        ' returns an empty string here, and strErrMsg is dropped with it.
        If (errcode And CSTAGEFAIL) = 0 Then
            Return String.Empty
        End If

        ' AJCC 6 and AJCC 7 messages both depend on this one AJCC bit. There is no separate AJCC 7
        ' preference.
        If ((iCS_Pref And CS_COMPUTEAJCC) <> 0) Then
            ' errcode is a Long, and a non-zero And result converts to True. So this reads as a
            ' bit test without "<> 0".
            If (errcode And TNMorEVALSFAIL) Then
                strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.TNMorEvalsFailMsg, vbCrLf)
                If (errcode And AJCCFAIL) Then
                    strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.AJCCFailMsg, vbCrLf)

                    If (errcode And TNMAJCCFAIL) Then
                        If (errcode And EXTAJCCFAIL) Then
                            ' {2} appears twice so that the TNM message and the extension message
                            ' each end with their own line break.
                            strSummaryMsg = String.Format("{0}{1}{2}{3}{2}", strSummaryMsg, My.Resources.TNMAJCCFailMsg, vbCrLf, My.Resources.ExtAJCCFailMsg)
                        Else
                            strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.TNMAJCCFailMsg, vbCrLf)
                        End If

                        If (errcode And NODESAJCCFAIL) Then
                            strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.NodesAJCCFailMsg, vbCrLf)
                        End If
                        If (errcode And METSAJCCFAIL) Then
                            strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.MetsAJCCFailMsg, vbCrLf)
                        End If
                    End If

                    If (errcode And STAGEAJCCFAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.StageAJCCFailMsg, vbCrLf)
                    End If
                End If

                If (errcode And EVALSFAIL) Then
                    If (errcode And EXTEVALFAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}{3}{2}", strSummaryMsg, My.Resources.EvalsFailMsg, vbCrLf, My.Resources.ExtEvalFailMsg)
                    Else
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.EvalsFailMsg, vbCrLf)
                    End If

                    If (errcode And NODESEVALFAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.NodesEvalFailMsg, vbCrLf)
                    End If
                    If (errcode And METSEVALFAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.MetsEvalFailMsg, vbCrLf)
                    End If
                End If
            End If

            If (errcode And TNM7orEVALS7FAIL) Then
                strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.TNM7orEvals7FailMsg, vbCrLf)

                If (errcode And AJCC7FAIL) Then
                    strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.AJCC7FailMsg, vbCrLf)

                    If (errcode And TNMAJCC7FAIL) Then
                        If (errcode And EXTAJCC7FAIL) Then
                            strSummaryMsg = String.Format("{0}{1}{2}{3}{2}", strSummaryMsg, My.Resources.TNMAJCC7FailMsg, vbCrLf, My.Resources.ExtAJCC7FailMsg)
                        Else
                            strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.TNMAJCC7FailMsg, vbCrLf)
                        End If

                        If (errcode And NODESAJCC7FAIL) Then
                            strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.NodesAJCC7FailMsg, vbCrLf)
                        End If
                        If (errcode And METSAJCC7FAIL) Then
                            strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.MetsAJCC7FailMsg, vbCrLf)
                        End If
                    End If

                    If (errcode And STAGEAJCC7FAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.StageAJCC7FailMsg, vbCrLf)
                    End If
                End If

                If (errcode And EVALS7FAIL) Then
                    If (errcode And EXTEVALAJCC7FAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}{3}{2}", strSummaryMsg, My.Resources.Evals7FailMsg, vbCrLf, My.Resources.ExtEvalAJCC7FailMsg)
                    Else
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Evals7FailMsg, vbCrLf)
                    End If

                    If (errcode And NODESEVALAJCC7FAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.NodesEvalAJCC7FailMsg, vbCrLf)
                    End If
                    If (errcode And METSEVALAJCC7FAIL) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.MetsEvalAJCC7FailMsg, vbCrLf)
                    End If
                End If
            End If

        End If

        'SEER 77 Derived Values
        If ((CS_COMPUTESEER77 And iCS_Pref) <> 0) Then
            ' The SEER 1977 preference bit is 1. For example, iCS_Pref 5 reports AJCC and SEER
            ' 1977 failures but skips SEER 2000.
            If ((errcode And SEER77FAIL) <> 0) Then
                strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.SEER77FailMsg, vbCrLf)
                If ((errcode And TNM77FAIL) <> 0) Then
                    If ((errcode And EXT77FAIL) <> 0) Then
                        strSummaryMsg = String.Format("{0}{1}{2}{3}{2}", strSummaryMsg, My.Resources.TNM77FailMsg, vbCrLf, My.Resources.Ext77FailMsg)
                    Else
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.TNM77FailMsg, vbCrLf)
                    End If
                    If ((errcode And NODES77FAIL) <> 0) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Nodes77FailMsg, vbCrLf)
                    End If
                    If ((errcode And METS77FAIL) <> 0) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Mets77FailMsg, vbCrLf)
                    End If
                End If
                If ((errcode And STAGE77FAIL) <> 0) Then
                    strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Stage77FailMsg, vbCrLf)
                End If
            End If
        End If

        If ((CS_COMPUTESEER2000 And iCS_Pref) <> 0) Then
            ' SEER2000FAIL is &HF000, which includes STAGE2000FAIL (&H8000).
            If ((errcode And SEER2000FAIL) <> 0) Then
                strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.SEER2000FailMsg, vbCrLf)
                If ((errcode And TNM2000FAIL) <> 0) Then
                    If ((errcode And EXT2000FAIL) <> 0) Then
                        strSummaryMsg = String.Format("{0}{1}{2}{3}{2}", strSummaryMsg, My.Resources.TNM2000FailMsg, vbCrLf, My.Resources.Ext2000FailMsg)
                    Else
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.TNM2000FailMsg, vbCrLf)
                    End If
                    If ((errcode And NODES2000FAIL) <> 0) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Nodes2000FailMsg, vbCrLf)
                    End If
                    If ((errcode And METS2000FAIL) <> 0) Then
                        strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Mets2000FailMsg, vbCrLf)
                    End If
                End If
                If ((errcode And STAGE2000FAIL) <> 0) Then
                    strSummaryMsg = String.Format("{0}{1}{2}", strSummaryMsg, My.Resources.Stage2000FailMsg, vbCrLf)
                End If
            End If
        End If

        ' The summary is empty here when errcode carries CSTAGEFAIL bits only for computations not
        ' selected in iCS_Pref.
        If String.IsNullOrEmpty(strSummaryMsg) Then
            If String.IsNullOrEmpty(strErrMsg) Then
                Return String.Empty
            Else
                ' Disclaimer, one empty line, then strErrMsg with each line feed turned into CR
                ' LF.
                Return String.Format("{0}{1}{1}{2}", My.Resources.DisclaimerStatement, vbCrLf, strErrMsg.Replace(Chr(10), vbCrLf))
            End If
        Else

            If String.IsNullOrEmpty(strErrMsg) Then
                Return String.Format("{0}", strSummaryMsg)
            Else
                ' The summary already ends in CR LF, so two more CR LFs leave two empty lines
                ' before the disclaimer and one empty line after it.
                Return String.Format("{0}{1}{1}{2}{1}{1}{3}", strSummaryMsg, vbCrLf, My.Resources.DisclaimerStatement, strErrMsg.Replace(Chr(10), vbCrLf))
            End If
        End If

    End Function

    ''' <summary>
    ''' Maps a derived field number to its display list and asks the native library for the text of
    ''' strValue. Any non-zero result gives an empty string.
    ''' </summary>
    Public Function GetCSDescription(ByVal iFieldNo As Integer, ByVal strValue As String) As String

        Dim iListNo As Integer
        Dim iRet As Integer
        Dim strDesc As New FixedLengthString(150)

        ' A field number not listed here leaves iListNo at 0, and that 0 is still passed to the
        ' native call.
        Select Case iFieldNo
            Case Derived_AJCC6_T_Field
                iListNo = eeDerivedTable.AJCC6_T
            Case Derived_AJCC6_N_Field
                iListNo = eeDerivedTable.AJCC6_N
            Case Derived_AJCC6_M_Field
                iListNo = eeDerivedTable.AJCC6_M
            Case Derived_AJCC6_StGrp_Field
                iListNo = eeDerivedTable.AJCC6_STAGE
            Case Derived_SS1977_Field
                iListNo = eeDerivedTable.SEERSS1977
            Case Derived_SS2000_Field
                iListNo = eeDerivedTable.SEERSS2000
            Case Derived_AJCC6_T_Descr_Field
                iListNo = eeDerivedTable.T_Eval
            Case Derived_AJCC6_N_Descr_Field
                iListNo = eeDerivedTable.N_Eval
            Case Derived_AJCC6_M_Descr_Field
                iListNo = eeDerivedTable.M_Eval
            Case Derived_AJCC7_T_Field
                iListNo = eeDerivedTable.AJCC7_T
            Case Derived_AJCC7_N_Field
                iListNo = eeDerivedTable.AJCC7_N
            Case Derived_AJCC7_M_Field
                iListNo = eeDerivedTable.AJCC7_M
            Case Derived_AJCC7_StGrp_Field
                iListNo = eeDerivedTable.AJCC7_STAGE
            Case Derived_AJCC7_T_Descr_Field
                iListNo = eeDerivedTable.T_Eval
            Case Derived_AJCC7_N_Descr_Field
                iListNo = eeDerivedTable.N_Eval
            Case Derived_AJCC7_M_Descr_Field
                iListNo = eeDerivedTable.M_Eval
        End Select

        ' The fixed buffer length (150) and the length argument must match.
        iRet = CStage_VB_get_display_code(iListNo, strValue, strDesc.Value, 150)
        If iRet = 0 Then
            ' Trim runs first and removes only whitespace. TrimNullChars then drops everything
            ' from the first Chr(0).
            Return TrimNullChars(strDesc.Value.ToString.Trim)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' To get Dll version Calling CStage_VB_get_version()
    ''' </summary>
    ''' <returns>As String</returns>
    ''' <remarks></remarks>
    Public Function getVersion() As String
        Dim ret As Integer
        Dim version As String = Space(15)
        ' The 15-character buffer is returned untrimmed whatever the result code, so it can end in
        ' spaces or nulls.
        ret = CStage_VB_get_version(version, 15)
        Return version
    End Function

#Region "Collaborative staging rules."
    ''' <summary>
    ''' return default value which is rule number 1 if exist for component SSF25,
    '''  or empty string if no default, or have more than one (2 & SSF -> Rule #1 ,
    '''     or #2 & SSF -> #2 end NOS ...)
    ''' </summary>
    ''' <param name="Schema"></param>
    ''' <param name="Table"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''     If the Default value is a Rule #1,
    '''     Force CS to set the SSF25 Rule to #1 if it is blank
    ''' </remarks>
    Private Function GetDefaultSSF25(ByVal Schema As Long, ByVal Table As Integer) As String

        Dim column As DataColumn
        Dim row As DataRow
        Dim view As Object
        Dim i As Integer
        Dim j As Integer
        Dim iReturnCode As Integer
        Dim iColCnt As Integer
        Dim iRowCnt As Short
        Dim iCodeCol As Short
        Dim iDescCol As Short
        Dim strTableName As String = Space(20)  'schemaName may not be longer than 40 characters
        Dim strDescript As String = Space(5000) ' description_t may not be longer than 500 characters
        Dim strCode As String = Space(20)   'code_t may not be longer than 15 characters
        Dim strHeader As String = Space(40) 'column_header may not be longer than 30 characters
        Dim strArray() As String    'array of strings
        Dim bSaveRow, bDefault As Boolean

        'Counter to walk accross the table and populate the data table
        iColCnt = 1

        'Initialize
        bDefault = False

        'Create a DataTable for lookup.
        Dim tCSLookup As DataTable = New DataTable("CSLookup")

        'get the number of rows in the table
        iRowCnt = CStage_VB_get_number_of_rows(Schema, Table) + 1

        'In order to correctly populate the datatable with columns we must first know how
        'many code columns there are before we know the description column. This is because
        'some of the tables pass the code before description, some pass it after, and some
        'pass it twice.

        'To figure this out we first get the table pattern object that contains how many
        'code columns there are each table.  The patten, for example, look like 3-5-2 where this is
        '3 code columns, 5 code columns, and 2 code columns. The second number represents
        'where the description needs to be placed.

        'Use above description to build columns from code against schema
        iReturnCode = CStage_VB_get_table_pattern(Schema, Table, strTableName, 20)
        strArray = strTableName.Split("-")    '20 defined at create twice.
        iCodeCol = CInt(strArray(0)) + CInt(strArray(1)) + CInt(strArray(2))
        iDescCol = CInt(strArray(0)) + 1

        'Get descriptions
        For j = 1 To iCodeCol
            'Set my object 
            strHeader = Space(40)

            If j = iDescCol Then
                iReturnCode = CStage_VB_get_descrip_col_header(Schema, Table, strHeader, 40)
                column = New DataColumn(TrimNullChars(strHeader).Trim)

            Else
                iReturnCode = CStage_VB_get_code_col_header(Schema, Table, iColCnt, strHeader, 40)

                If iReturnCode = 0 Then
                    column = New DataColumn(TrimNullChars(strHeader).Trim)
                Else
                    column = New DataColumn("Code" & iColCnt)
                End If
                iColCnt = iColCnt + 1
            End If
            tCSLookup.Columns.Add(column)
        Next

        'We should have a column definition for all the table before populating the data.
        'Let us populate the rows of the table. We use the similar loop incase the column
        'definitions and code * datamay not be in sync ever.


        For i = 1 To iRowCnt - 1
            'Create a new row object with the existing defined columns
            row = tCSLookup.NewRow()
            For j = 1 To iCodeCol
                strCode = Space(20)

                'Once the code reaches the code number we skip over the code description until
                'we reach just after it, specifying the CodeColumn by: CodeColumn -1

                'Get our column number based on the description column, otherwise we get an off by one.
                'I keep iterating through everyting again just in case something out of sync

                If j <> iDescCol Then
                    If j = 1 Then
                        iReturnCode = CStage_VB_get_code_string(m_iSchema, Table, i, j, strCode, 20)
                    Else
                        iReturnCode = CStage_VB_get_code_string(m_iSchema, Table, i, j - 1, strCode, 20)
                    End If

                    If iReturnCode = 0 Then

                        strCode = TrimNullChars(strCode).Trim
                        If strCode.Length = 0 Then
                            strCode = String.Empty
                        Else
                            strCode.Replace(Chr(10), vbCrLf)
                        End If

                        'To be added to the SEER 1977 summary staging table Rule 1 must exist 
                        If strCode = My.Resources.DefaultSSF25 Then
                            bDefault = True
                        End If
                        row(j - 1) = strCode
                    End If

                Else
                    strDescript = Space(5000)
                    iReturnCode = CStage_VB_get_description_string(Schema, Table, i, strDescript, 5000)

                    If iReturnCode = 0 Then
                        strDescript = TrimNullChars(strDescript).Trim

                        If strDescript.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescript.IndexOf(My.Resources.BlankString) < 0 Then
                            strDescript.Replace(Chr(10), vbCrLf)
                            row("Description") = strDescript.Trim
                            bSaveRow = True
                        Else
                            bSaveRow = False
                        End If
                    End If
                End If
            Next j

            If bSaveRow Then
                tCSLookup.Rows.Add(row)
                iColCnt = 1
            End If
        Next i

        'Create a data view of the Lookup table
        view = New DataView(tCSLookup)
        'Because the default values are processed if the other cs table values are passed in,
        ' but we know there is already cs rules available on the execute screen
        'if the table rows count is more than 1, then there are more than 1 disabled components for SSF25 
        ' so, set the SSF25 = 99 NOS, and then disabled fields would have no values
        'We need to check only the SSF field for non-empty, not the other fields  
        If tCSLookup.Rows.Count > 1 Then
            ' More than one kept row means there is no single default. The flag is cleared and an
            ' empty string is returned.
            m_bSSF25DefaultValueSelected = False
            Return String.Empty
        End If

        If bDefault Then
            ' A matching code with at most one kept row gives the first column as the default.
            m_bSSF25DefaultValueSelected = True
            ' Return rule #1
            Return tCSLookup.Rows(0).Item(0)
        Else
            m_bSSF25DefaultValueSelected = True
            ' no SSF25 value selected (but there maybe other SS fields), don't return anything
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' GetCSLookupTableValues sets of lookup/coverts all the Cstage tables into arrays of Code,Label,and Help tables
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks>
    ''' This method can lookup a value for one of the following:
    ''' 1. Lookup the value of a TNM schema table
    ''' 2. Lookup the result of an equation, Equations only have results and no codes
    ''' It will first look up the schema number of the given cs value and based on that
    ''' schema number it will look up the schema values.
    ''' </remarks>
    Public Function GetCSLookupValuesSSF25(ByVal strSite As String, _
                                               ByVal strHistType As String, _
                                               ByVal iCSTable As Short, _
                                               ByRef strSchema As String, _
                                               ByRef strTitle As String, _
                                               ByRef strSubTitle As String, _
                                               ByRef dvNotes As DataView, _
                                               ByRef dvLookup As DataView, _
                                               ByRef dvFootNotes As DataView, _
                                               ByRef bDefault As Boolean, _
                                               ByRef strDefault As String) As Boolean

        Dim iRtnVal As Integer

        ' This method takes no discriminator. The schema lookup below uses whatever
        ' m_sDiscriminator was left by the last GetCSLookupValues or GetSchemaNumber call, and
        ' that is 20 spaces at first.
        m_iTable = iCSTable

        'GetSchemaNumber returns "-1" With Valid Schema , Site and Histotype width no Discriminator field.
        'GetSchemaNumber takes Discriminator "xxx" if exists and pass down iSchema and iTable "topography code" which is used to locate the SSF25 stage tables stage version 1 through 13. 
        If GetSchemaNumber(strSite, strHistType, m_sDiscriminator, m_iSchema) = False Then
            Return False
        End If

        'GetSchemaNumber() will re initialize the table number if 2980 to 0 so reinitialize m_iTable
        If m_iTable = 0 Then
            ' m_iTable is set before the schema lookup because GetSchemaNumber may replace it with
            ' the table packed into the result. A 0 from that unpacking falls back to iCSTable.
            m_iTable = iCSTable
        End If

        strTitle = Space(100)
        strSubTitle = Space(100)

        strSchema = getSchemaName(m_iSchema)

        ' This branch runs only while m_iSchema is above the schema count read by GetSchemaNumber.
        ' Otherwise the SSF25 path below builds the lookup and may skip notes and footnotes.
        If m_iSchema > m_NumberSchemas Then

            'Get the table title and subtitle 
            iRtnVal = CStage_VB_get_table_title(m_iSchema, m_iTable, strTitle, 100)
            strTitle = TrimNullChars(strTitle)

            iRtnVal = CStage_VB_get_table_subtitle(m_iSchema, m_iTable, strSubTitle, 100)
            strSubTitle = TrimNullChars(strSubTitle)

            'Get values of Notes, Lookups and Footnotes from CStage Dlls

            dvNotes = GetNotes()

            dvLookup = GetLookup()

            dvFootNotes = GetFootnotes()

            Return True
        Else
            'Get the table title and subtitle
            iRtnVal = CStage_VB_get_table_title(m_iSchema, m_iTable, strTitle, 100)

            iRtnVal = CStage_VB_get_table_subtitle(m_iSchema, m_iTable, strSubTitle, 100)

            'Get values of Notes, Lookups and Footnotes from CStage Dlls

            dvLookup = GetDefaultSSF25(strDefault)  'set default value with rule # if exist then has no notes and footnotes.
            ' bDefault stays True unless GetDefaultSSF25 found more than one kept row. When it
            ' stays True, dvNotes and dvFootNotes keep whatever the caller passed in.
            bDefault = True

            ' GetDefaultSSF25 has just set this flag. It is False only for a table with more than
            ' one kept row.
            If m_bSSF25DefaultValueSelected = False Then
                dvNotes = GetNotes()
                dvFootNotes = GetFootnotes()
                bDefault = False
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' GetCSLookupTableValues sets of lookup/coverts all the Cstage tables into arrays of Code,Label,and Help tables
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks>
    ''' This method can lookup a value for one of the following:
    ''' 1. Lookup the value of a TNM schema table
    ''' 2. Lookup the result of an equation, Equations only have results and no codes
    ''' It will first look up the schema number of the given cs value and based on that
    ''' schema number it will look up the schema values.
    ''' </remarks>
    Public Function GetCSLookupValues(ByVal strSite As String, _
                                               ByVal strHistType As String, _
                                               ByVal iCSTable As Short, _
                                               ByRef strSchema As String, _
                                               ByRef strTitle As String, _
                                               ByRef strSubTitle As String, _
                                               ByRef dvNotes As DataView, _
                                               ByRef dvLookup As DataView, _
                                               ByRef dvFootNotes As DataView, _
                                               ByRef strDiscriminator As String, _
                                               ByRef sCSVerOrg As String) As Boolean

        Dim iRtnVal As Integer

        m_iTable = iCSTable

        'GetSchemaNumber returns "-1" With Valid Schema , Site and Histotype width no Discriminator field.
        If Trim(strDiscriminator) <> String.Empty Then
            ' A non-blank strDiscriminator replaces the stored one. A blank one keeps the stored
            ' value, so a discriminator set by GetSchemaNumber carries into this call.
            m_sDiscriminator = strDiscriminator
        End If

        'GetSchemaNumber takes Discriminator "xxx" if exists,
        If GetSchemaNumber(strSite, strHistType, m_sDiscriminator, m_iSchema) = False Then
            Return False
        End If

        'GetSchemaNumber() will re initialize the table number if 2980 to 0 so reinitialize m_iTable
        If m_iTable = 0 Then
            ' This restores the caller's table only when the packed schema result carried table 0.
            m_iTable = iCSTable
        End If

        strTitle = Space(100)
        strSubTitle = Space(100)

        strSchema = getSchemaName(m_iSchema)

        'Get the table title and subtitle
        iRtnVal = CStage_VB_get_table_title(m_iSchema, m_iTable, strTitle, 100)

        iRtnVal = CStage_VB_get_table_subtitle(m_iSchema, m_iTable, strSubTitle, 100)

        'Get values of Notes, Lookups and Footnotes from CStage Dlls
        dvNotes = GetNotes()

        ' GetLookup runs here with the case's original CS version, so obsolete and blank rows are
        ' filtered out only from version "020000" on, or when the version is blank.
        dvLookup = GetLookup(sCSVerOrg)

        dvFootNotes = GetFootnotes()
        Return True

    End Function

    ''' <summary>
    ''' GetLookup subroutine sets teh contents of the table to the lookup page
    ''' Set lkupAdapter = m_reader.OleDbDataAdapter
    ''' </summary>
    ''' <returns>DataView</returns>
    ''' <remarks></remarks>
    Private Function GetLookup(Optional ByVal sCSVerOrg As String = "020000") As DataView
        'Code columns vary significantly between tables. Therein lies the problem
        'that fields are loaded into the table by column and are not passed by
        'reference. Thus, we need to get a column, and then copy the items so they
        'can be used for lookup.

        'We can used the Field.getChunck ability, but we have to load all the columns as
        'binary objects.  This happens to take longer.  The preferred approach is to
        'collect the code length and initialize a string of a given length and pass it back
        'to be filled with data.  The CStage_VB_get_code_length() function determines
        'code length given Table and Schema number.  This function returns the length of the
        'code string given a request.

        'Another find about this is in order to populate the table the column definition needs
        'to be setup first. If you will notice when the table is initially populated if a table
        'has a code column followed by a description column you can see (old CStageI2V)
        'the description is populated as a field after each code column. While the discriptions
        'need to come before because it populates the rows which the DataTable object is
        'expecting.

        Dim column As DataColumn
        Dim row As DataRow
        Dim view As Object
        Dim i As Integer
        Dim j As Integer
        Dim iReturnCode As Integer
        Dim iColCnt As Integer
        Dim iRowCnt As Short
        Dim iCodeCol As Short
        Dim iDescCol As Short
        Dim strTableName As String = Space(20)  'schemaName may not be longer than 40 characters
        Dim strDescript As String = Space(5000) ' description_t may not be longer than 500 characters
        Dim strCode As String = Space(20)   'code_t may not be longer than 15 characters
        Dim strHeader As String = Space(40) 'column_header may not be longer than 30 characters
        Dim strArray() As String    'array of strings
        Dim bSaveRow, bLt_2_0 As Boolean


        'Counter to walk accross the table and populate the data table
        iColCnt = 1

        'Create a DataTable for lookup.
        Dim tCSLookup As DataTable = New DataTable("CSLookup")

        ' A plain string comparison of six-digit version strings. A value sorting before "020000",
        ' such as one starting "01", counts as older. The default "020000", or a blank version, does not.
        If Trim(sCSVerOrg) <> String.Empty AndAlso String.Compare(sCSVerOrg, "020000") < 0 Then
            bLt_2_0 = True
        Else
            bLt_2_0 = False
        End If

        'get the number of rows in the table
        iRowCnt = CStage_VB_get_number_of_rows(m_iSchema, m_iTable) + 1

        'In order to correctly populate the datatable with columns we must first know how
        'many code columns there are before we know the description column. This is because
        'some of the tables pass the code before description, some pass it after, and some
        'pass it twice.

        'To figure this out we first get the table pattern object that contains how many
        'code columns there are each table.  The patten, for example, look like 3-5-2 where this is
        '3 code columns, 5 code columns, and 2 code columns. The second number represents
        'where the description needs to be placed.

        'Use above description to build columns from code against schema
        iReturnCode = CStage_VB_get_table_pattern(m_iSchema, m_iTable, strTableName, 20)
        ' The pattern reads as a-b-c. a+b+c is the total number of columns, description included,
        ' and the description sits at position a+1. For "1-1-1" that is three columns with the
        ' description second. Fewer than three parts throw IndexOutOfRangeException, and a part
        ' that is not a number throws InvalidCastException.
        strArray = TrimNullChars(strTableName).Split("-")    '20 defined at create twice.
        iCodeCol = CInt(strArray(0)) + CInt(strArray(1)) + CInt(strArray(2))
        iDescCol = CInt(strArray(0)) + 1

        'Get descriptions
        For j = 1 To iCodeCol
            'Set my object 
            strHeader = Space(40)

            ' The description header must come out as "Description", because rows are filled
            ' through row("Description").
            If j = iDescCol Then
                iReturnCode = CStage_VB_get_descrip_col_header(m_iSchema, m_iTable, strHeader, 40)
                column = New DataColumn(TrimNullChars(strHeader).Trim)

            Else
                ' iColCnt counts code columns only, so headers are requested for code columns 1,
                ' 2, ... with no gap at the description.
                iReturnCode = CStage_VB_get_code_col_header(m_iSchema, m_iTable, iColCnt, strHeader, 40)

                If iReturnCode = 0 Then
                    column = New DataColumn(TrimNullChars(strHeader).Trim)
                Else
                    ' A failed header call gives a "CodeN" name, so the column still exists and
                    ' later positions stay aligned.
                    column = New DataColumn("Code" & iColCnt)
                End If
                iColCnt = iColCnt + 1
            End If

            ' Two columns with the same name make Columns.Add throw DuplicateNameException.
            tCSLookup.Columns.Add(column)
        Next

        'We should have a column definition for all the table before populating the data.
        'Let us populate the rows of the table. We use the similar loop incase the column
        'definitions and code * datamay not be in sync ever.


        For i = 1 To iRowCnt - 1
            'Create a new row object with the existing defined columns
            row = tCSLookup.NewRow()
            For j = 1 To iCodeCol
                strCode = Space(20)

                'Once the code reaches the code number we skip over the code description until
                'we reach just after it, specifying the CodeColumn by: CodeColumn -1

                'Get our column number based on the description column, otherwise we get an off by one.
                'I keep iterating through everyting again just in case something out of sync

                If j <> iDescCol Then
                    If j = 1 Then
                        iReturnCode = CStage_VB_get_code_string(m_iSchema, m_iTable, i, j, strCode, 20)
                    Else
                        ' After the description column, j - 1 skips the description position. With
                        ' pattern "1-1-1", table column 3 reads code cell 2.
                        iReturnCode = CStage_VB_get_code_string(m_iSchema, m_iTable, i, j - 1, strCode, 20)
                    End If

                    If iReturnCode = 0 Then

                        ' Codes here are cut at the first null but not trimmed, unlike the SSF25
                        ' builders, so any spaces before the null stay in the lookup.
                        strCode = TrimNullChars(strCode)
                        If strCode.Length = 0 Then
                            strCode = String.Empty
                        Else
                            strCode.Replace(Chr(10), vbCrLf)
                        End If

                        ' DataRow columns are zero-based, so table column j is row(j - 1).
                        row(j - 1) = strCode
                    End If

                Else
                    strDescript = Space(5000)
                    iReturnCode = CStage_VB_get_description_string(m_iSchema, m_iTable, i, strDescript, 5000)

                    If iReturnCode = 0 Then
                        strDescript = TrimNullChars(strDescript).Trim

                        ' Rows whose description contains ObsoleteDataString or BlankString are
                        ' dropped, unless the version is below "020000".
                        If strDescript.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescript.IndexOf(My.Resources.BlankString) < 0 Then
                            strDescript = strDescript.Replace(Chr(10), vbCrLf)
                            row("Description") = strDescript.Trim
                            bSaveRow = True
                        Else
                            If bLt_2_0 Then
                                strDescript = strDescript.Replace(Chr(10), vbCrLf)
                                row("Description") = strDescript.Trim
                                bSaveRow = True
                            Else
                                bSaveRow = False

                            End If

                        End If
                    End If
                End If
            Next j

            If bSaveRow Then
                tCSLookup.Rows.Add(row)
                iColCnt = 1
            End If
        Next i

        'Create a data view of the Lookup table
        view = New DataView(tCSLookup)
        Return view
    End Function

    ''' <summary>
    ''' GetNotes subroutine sets teh contents of the table to the notes page
    ''' </summary>
    ''' <returns>DataView</returns>
    ''' <remarks></remarks>
    Private Function GetNotes() As DataView
        'Notes should be consisntent through out the code base across tables.
        'They start at code 1 and one for each row. So we can just specify the size when
        'calling the getChunkStr and not have to worry about code size on a per column basis.

        'Initialize note handling
        Dim i As Short
        Dim strNote As String = Space(5000)
        ' Notes are numbered from 1 up to this count. A count of 0 gives an empty single-column
        ' view.
        Dim iNotes As Integer
        Dim iReturnCode As Integer

        'Create a DataTable for Notes 
        Dim tCSNotes As New DataTable


        'Create a Note column to define
        Dim colNote As New DataColumn("Note")

        'Get the number of Notes
        iNotes = CStage_VB_get_number_of_notes(m_iSchema, m_iTable)

        'Add the Note Column
        tCSNotes.Columns.Add(colNote)

        'Create a datarow to populate our footnote into
        For i = 1 To iNotes
            'Initialize the note string
            strNote = Space(5000)

            'Important that we get the note into a fixed length string, so using trimmed.Length
            'is not the proper length here.
            iReturnCode = CStage_VB_get_table_note(m_iSchema, m_iTable, i, strNote, strNote.Length)


            'TrimNulls
            strNote = TrimNullChars(strNote).Trim

            'Replace Chr(10) with vbCrLf.
            'The Windows Controls only understand two Control characters, Carriage Return and LineFeed.
            'Since Chr(10) is only HTML viable we must convert before display.
            strNote = strNote.Replace(Chr(10), vbCrLf)

            'Create Row Object for notes
            Dim rowNote As DataRow = tCSNotes.NewRow()
            'Load the Row
            rowNote("Note") = strNote
            'Add it to our dataTable
            tCSNotes.Rows.Add(rowNote)
        Next

        Dim view As Object
        'Create a View for grid display
        view = New DataView(tCSNotes)
        Return view
    End Function

    ''' <summary>
    ''' This functionGetFootnotes subroutine sets teh contents of the table to teh Footnotes data
    ''' </summary>
    ''' <returns>DataView</returns>
    ''' <remarks></remarks>
    Private Function GetFootnotes() As DataView
        'Footnotes, like notes, are uniform across datatables and start at 1 and increment by 1.

        'Initialize
        Dim i As Short
        Dim strFootnote As String = Space(5000)
        ' Footnotes are numbered from 1 up to this count. A count of 0 gives an empty
        ' single-column view.
        Dim iFootNotes As Integer
        Dim iReturnCode As Integer

        'Create a DataTable for Notes 
        Dim tCSFootnotes As New DataTable

        'Create a Footnote column to define
        Dim colFootnote As New DataColumn("Footnote")

        'Get the number of footnotes
        iFootNotes = CStage_VB_get_number_of_footnotes(m_iSchema, m_iTable)

        'Add the Footnote column
        tCSFootnotes.Columns.Add(colFootnote)

        'Create a datarow to populate our footnote into
        For i = 1 To iFootNotes
            'Initialize the footnote string
            strFootnote = Space(5000)

            ' Passing strFootnote.Length (5000) keeps the length argument equal to the buffer just
            ' allocated.
            iReturnCode = CStage_VB_get_table_footnote(m_iSchema, m_iTable, i, strFootnote, strFootnote.Length)

            'TrimNulls
            strFootnote = TrimNullChars(strFootnote).Trim

            'Replace Chr(10) with vbCrLf.
            'The Windows Controls only understand two Control characters, Carriage Return and LineFeed.
            'Since Chr(10) is only HML viable we must convert before display.
            strFootnote = strFootnote.Replace(Chr(10), vbCrLf)

            'Create Row Object for notes
            Dim rowFootnote As DataRow = tCSFootnotes.NewRow()
            'Load the Row
            rowFootnote("Footnote") = strFootnote
            'Add it to our dataTable
            tCSFootnotes.Rows.Add(rowFootnote)
        Next

        Dim view As Object
        'Create a View for grid display
        view = New DataView(tCSFootnotes)
        Return view
    End Function


    ''' <summary>
    ''' </summary>
    ''' <param name="strDefault"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' GetLookup subroutine sets the contents of the table to the lookup page
    ''' the return values are used as 
    ''' dvNotes = GetNotes()
    ''' dvLookup = GetLookup()
    ''' dvFootNotes = GetFootnotes()
    ''' </remarks>
    Private Function GetDefaultSSF25(ByRef strDefault As String) As DataView
        'Code columns vary significantly between tables. Therein lies the problem
        'that fields are loaded into the table by column and are not passed by
        'reference. Thus, we need to get a column, and then copy the items so they
        'can be used for lookup.

        'We can used the Field.getChunck ability, but we have to load all the columns as
        'binary objects.  This happens to take longer.  The preferred approach is to
        'collect the code length and initialize a string of a given length and pass it back
        'to be filled with data.  The CStage_VB_get_code_length() function determines
        'code length given Table and Schema number.  This function returns the length of the
        'code string given a request.

        'Another find about this is in order to populate the table the column definition needs
        'to be setup first. If you will notice when the table is initially populated if a table
        'has a code column followed by a description column you can see (old CStageI2V)
        'the description is populated as a field after each code column. While the discriptions
        'need to come before because it populates the rows which the DataTable object is
        'expecting.

        Dim column As DataColumn
        Dim row As DataRow
        Dim view As Object
        Dim i As Integer
        Dim j As Integer
        Dim iReturnCode As Integer
        Dim iColCnt As Integer
        Dim iRowCnt As Short
        Dim iCodeCol As Short
        Dim iDescCol As Short
        Dim strTableName As String = Space(20)  'schemaName may not be longer than 40 characters
        Dim strDescript As String = Space(5000) ' description_t may not be longer than 500 characters
        Dim strCode As String = Space(20)   'code_t may not be longer than 15 characters
        Dim strHeader As String = Space(40) 'column_header may not be longer than 30 characters
        Dim strArray() As String    'array of strings
        Dim bSaveRow, bDefault As Boolean

        'Counter to walk accross the table and populate the data table
        iColCnt = 1

        'Initialize
        bDefault = False

        'Create a DataTable for lookup.
        Dim tCSLookup As DataTable = New DataTable("CSLookup")

        'get the number of rows in the table
        iRowCnt = CStage_VB_get_number_of_rows(m_iSchema, m_iTable) + 1

        'In order to correctly populate the datatable with columns we must first know how
        'many code columns there are before we know the description column. This is because
        'some of the tables pass the code before description, some pass it after, and some
        'pass it twice.

        'To figure this out we first get the table pattern object that contains how many
        'code columns there are each table.  The patten, for example, look like 3-5-2 where this is
        '3 code columns, 5 code columns, and 2 code columns. The second number represents
        'where the description needs to be placed.

        'Use above description to build columns from code against schema
        iReturnCode = CStage_VB_get_table_pattern(m_iSchema, m_iTable, strTableName, 20)
        strArray = TrimNullChars(strTableName).Split("-")    '20 defined at create twice.
        iCodeCol = CInt(strArray(0)) + CInt(strArray(1)) + CInt(strArray(2))
        iDescCol = CInt(strArray(0)) + 1

        'Get descriptions
        For j = 1 To iCodeCol
            'Set my object 
            strHeader = Space(40)

            If j = iDescCol Then
                iReturnCode = CStage_VB_get_descrip_col_header(m_iSchema, m_iTable, strHeader, 40)
                column = New DataColumn(TrimNullChars(strHeader).Trim)

            Else
                iReturnCode = CStage_VB_get_code_col_header(m_iSchema, m_iTable, iColCnt, strHeader, 40)

                If iReturnCode = 0 Then
                    column = New DataColumn(TrimNullChars(strHeader).Trim)
                Else
                    column = New DataColumn("Code" & iColCnt)
                End If
                iColCnt = iColCnt + 1
            End If
            tCSLookup.Columns.Add(column)
        Next

        'We should have a column definition for all the table before populating the data.
        'Let us populate the rows of the table. We use the similar loop incase the column
        'definitions and code * datamay not be in sync ever.


        For i = 1 To iRowCnt - 1
            'Create a new row object with the existing defined columns
            row = tCSLookup.NewRow()
            For j = 1 To iCodeCol
                strCode = Space(20)

                'Once the code reaches the code number we skip over the code description until
                'we reach just after it, specifying the CodeColumn by: CodeColumn -1

                'Get our column number based on the description column, otherwise we get an off by one.
                'I keep iterating through everyting again just in case something out of sync

                If j <> iDescCol Then
                    If j = 1 Then
                        iReturnCode = CStage_VB_get_code_string(m_iSchema, m_iTable, i, j, strCode, 20)
                    Else
                        iReturnCode = CStage_VB_get_code_string(m_iSchema, m_iTable, i, j - 1, strCode, 20)
                    End If

                    If iReturnCode = 0 Then

                        strCode = TrimNullChars(strCode).Trim
                        If strCode.Length = 0 Then
                            strCode = String.Empty
                        Else
                            strCode.Replace(Chr(10), vbCrLf)
                        End If
                        'To be added to the SEER 1977 summary staging table Rule 1 must exist 
                        If strCode = My.Resources.DefaultSSF25 Then
                            ' Any code cell of any row equal to DefaultSSF25 raises bDefault,
                            ' including rows the description filter later drops.
                            bDefault = True
                        End If

                        row(j - 1) = strCode
                    End If

                Else
                    strDescript = Space(5000)
                    iReturnCode = CStage_VB_get_description_string(m_iSchema, m_iTable, i, strDescript, 5000)

                    If iReturnCode = 0 Then
                        strDescript = TrimNullChars(strDescript).Trim

                        If strDescript.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescript.IndexOf(My.Resources.BlankString) < 0 Then
                            strDescript.Replace(Chr(10), vbCrLf)
                            row("Description") = strDescript.Trim
                            bSaveRow = True
                        Else
                            bSaveRow = False
                        End If
                    End If
                End If
            Next j

            If bSaveRow Then
                tCSLookup.Rows.Add(row)
                iColCnt = 1
            End If
        Next i

        'Create a data view of the Lookup table
        view = New DataView(tCSLookup)
        'Because the default values are processed if the other cs table values are passed in,
        ' but we know there is already cs rules available on the execute screen
        'if the table rows count is more than 1, then there are more than 1 disabled components for SSF25 
        ' so, set the SSF25 = 99 NOS, and then disabled fields would have no values
        'We need to check only the SSF field for non-empty, not the other fields  
        If tCSLookup.Rows.Count > 1 Then
            ' More than one kept row means there is no single default. The cleared flag makes
            ' GetCSLookupValuesSSF25 load notes and footnotes.
            m_bSSF25DefaultValueSelected = False
            strDefault = String.Empty
        ElseIf bDefault AndAlso tCSLookup.Rows.Count = 1 Then
            ' With a matching code, the first column of the kept row becomes the default.
            m_bSSF25DefaultValueSelected = True
            ' Return rule #1
            strDefault = tCSLookup.Rows(0).Item(0)
        Else
            ' The flag is also set when no code matched, so the caller still skips notes and
            ' footnotes, and strDefault is empty.
            m_bSSF25DefaultValueSelected = True
            ' no SSF25 value selected (but there maybe other SS fields), don't return anything
            strDefault = String.Empty
        End If

        ' The view is returned in every case, and strDefault carries the default back.
        Return view
    End Function
#End Region

    ''' <summary>
    ''' This funciton will get all the components of SSF25 in the cs table if exists with first value to set ssf25 = rule # if 2 exist, or if exist at all and return
    ''' </summary>
    ''' <param name="iSchema"></param>
    ''' <param name="iTable"></param>
    ''' <returns>String value of the default SSF25 rule # if exists . No table with ssf25 ever has a rule #2, so we can just return "1" or string.empty</returns>
    ''' <remarks></remarks>
    Public Function GetDefaultSSFValue(ByVal iSchema As Integer, ByVal iTable As Integer) As String
        ' use the schema and table number of 2980 (stage input) as strTableName, returns the stage code for ssf 25

        'This method is used for Get the value (rules) of SSFs 
        'with a 3 columns by table in key to compare with the UB value for the SSF 
        'Return Value should be the value for SSF25 to be entered as default and inactive

        Dim column As DataColumn
        Dim row As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim iReturnCode As Integer
        Dim iColCnt As Integer
        Dim iRowCnt As Short
        Dim iCodeCol As Short
        Dim iDescCol As Short
        Dim strTableName As String = Space(20)  'schemaName may not be longer than 40 characters
        Dim strDescript As String = Space(5000) ' description_t may not be longer than 500 characters
        Dim strCode As String = Space(20)   'code_t may not be longer than 15 characters
        Dim strHeader As String = Space(40) 'column_header may not be longer than 30 characters
        Dim strArray() As String    'array of strings
        Dim bSaveRow As Boolean

        'Counter to walk accross the table and populate the data table
        iColCnt = 1

        'Create a DataTable for lookup.
        Dim tCSLookup As DataTable = New DataTable("CSLookup")

        'get the number of rows in the table
        iRowCnt = CStage_VB_get_number_of_rows(iSchema, iTable) + 1

        'In order to correctly populate the datatable with columns we must first know how
        'many code columns there are before we know the description column. This is because
        'some of the tables pass the code before description, some pass it after, and some
        'pass it twice.

        'To figure this out we first get the table pattern object that contains how many
        'code columns there are each table.  The patten, for example, look like 3-5-2 where this is
        '3 code columns, 5 code columns, and 2 code columns. The second number represents
        'where the description needs to be placed.

        'Use above description to build columns from code against schema
        iReturnCode = CStage_VB_get_table_pattern(iSchema, iTable, strTableName, 20)
        strArray = TrimNullChars(strTableName).Split("-")    '20 defined at create twice.
        iCodeCol = CInt(strArray(0)) + CInt(strArray(1)) + CInt(strArray(2))
        iDescCol = CInt(strArray(0)) + 1

        'Get descriptions
        For j = 1 To iCodeCol
            'Set my object 
            strHeader = Space(40)

            If j = iDescCol Then
                iReturnCode = CStage_VB_get_descrip_col_header(iSchema, iTable, strHeader, 40)
                column = New DataColumn(TrimNullChars(strHeader).Trim)

            Else
                iReturnCode = CStage_VB_get_code_col_header(iSchema, iTable, iColCnt, strHeader, 40)

                If iReturnCode = 0 Then
                    column = New DataColumn(TrimNullChars(strHeader).Trim)
                Else
                    column = New DataColumn("Code" & iColCnt)
                End If
                iColCnt = iColCnt + 1
            End If
            tCSLookup.Columns.Add(column)
        Next

        'We should have a column definition for all the table before populating the data.
        'Let us populate the rows of the table. We use the similar loop incase the column
        'definitions and code * datamay not be in sync ever.


        For i = 1 To iRowCnt - 1
            'Create a new row object with the existing defined columns
            row = tCSLookup.NewRow()
            For j = 1 To iCodeCol
                strCode = Space(20)

                'Once the code reaches the code number we skip over the code description until
                'we reach just after it, specifying the CodeColumn by: CodeColumn -1

                'Get our column number based on the description column, otherwise we get an off by one.
                'I keep iterating through everyting again just in case something out of sync

                If j <> iDescCol Then
                    If j = 1 Then
                        iReturnCode = CStage_VB_get_code_string(iSchema, iTable, i, j, strCode, 20)
                    Else
                        iReturnCode = CStage_VB_get_code_string(iSchema, iTable, i, j - 1, strCode, 20)
                    End If

                    If iReturnCode = 0 Then

                        strCode = TrimNullChars(strCode).Trim
                        If strCode.Length = 0 Then
                            strCode = String.Empty
                        Else
                            strCode.Replace(Chr(10), vbCrLf)
                        End If

                        row(j - 1) = strCode
                    End If

                Else
                    strDescript = Space(5000)
                    iReturnCode = CStage_VB_get_description_string(iSchema, iTable, i, strDescript, 5000)

                    If iReturnCode = 0 Then
                        strDescript = TrimNullChars(strDescript).Trim

                        If strDescript.IndexOf(My.Resources.ObsoleteDataString) < 0 And strDescript.IndexOf(My.Resources.BlankString) < 0 Then
                            strDescript.Replace(Chr(10), vbCrLf)
                            row("Description") = strDescript.Trim
                            bSaveRow = True
                        Else
                            bSaveRow = False
                        End If
                    End If
                End If
            Next j

            If bSaveRow Then
                tCSLookup.Rows.Add(row)
                iColCnt = 1
            End If
        Next i

        'For this method we assume that the 
        'First value of the ssf rules is the default value for SSF25

        If (tCSLookup.rows.count = 1) Then
            ' Only a table with exactly one kept row yields a value, namely its first column.
            ' Unlike GetDefaultSSF25, this does not compare against DefaultSSF25 and leaves
            ' m_bSSF25DefaultValueSelected alone.
            Return tCSLookup.Rows(0).Item(0)
        End If

        Return String.Empty
    End Function


    ''' <summary>
    ''' This method is used for cutting a string off at its first null character
    ''' The return value of the CStage_VB_get_* function calls can have 
    ''' embedded nulls (Chr(0)) characters which should be trimmed of
    ''' </summary>
    ''' <param name="strValue">Value to be trimmed</param>
    ''' <returns>Trimmed String result</returns>
    ''' <remarks></remarks>
    Public Function TrimNullChars(ByRef strValue As String) As String
        ' A Short holds indexes up to 32767, and the buffers passed here are at most 5000
        ' characters. strValue is ByRef but never assigned, so only the return value is trimmed.
        Dim truncIndex As Short

        'get the position of the first Chr(0)
        truncIndex = strValue.IndexOf(ChrW(0))

        ' IndexOf gives -1 when there is no null, and the string is returned whole. It gives 0
        ' when the string starts with a null, and the result is empty. Example: "12" & Chr(0) & "
        ' " returns "12".
        If truncIndex < 1 Then
            If truncIndex = 0 Then
                'there are no usable characters in this string
                'blank it
                Return String.Empty
            Else
                Return strValue
            End If
        Else
            'Truncate the string at the first null character
            Return strValue.Substring(0, truncIndex)
        End If

    End Function

#Region "Wrapper Function Helper Functions"
    Public Property DataCard() As tDatacard
        Get
            ' tDatacard is a structure, so Get returns a copy. To change the card, assign the
            ' whole value through Set.
            Return m_card
        End Get
        Set(ByVal Value As tDatacard)
            m_card = Value
        End Set
    End Property

    Public Function GetMessage() As String
        ' All 3000 characters are returned, padding and any nulls included. Pass the result
        ' through TrimNullChars for display.
        Return New String(m_card.messages)
    End Function

    Public Function GetError() As Long
        ' The Integer flags widen to Long, the type SummarizeErrorCode takes.
        Return m_card.ErrorCode
    End Function

    ''' <summary>
    ''' To Calculate the cs table values assinged to the correct table order Calling CStage_VB_calculate()
    ''' Calls the CStage_VB_calculate function in CSdll to compute stage versions
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ComputeCollaborativeStaging() As Integer
        ' Calculate the value by Calling CStage_VB_calculate()

        Dim ret As Integer

        ' m_card is passed ByRef, so computed fields, ErrorCode and messages land back in m_card.
        ' The method returns 0 whatever the native result, so outcomes are read through GetError
        ' and GetMessage.
        ret = CStage_VB_calculate(m_card)

        Return 0
    End Function

    ''' <summary>
    ''' Pass the case record into global function which returns the result 
    ''' from both CS functions and gets the schema number associated
    ''' with the respective cs version it came from.
    ''' </summary>
    ''' <param name="strSite"></param>
    ''' <param name="strHistology"></param>
    ''' <param name="strDiscriminator"></param>
    ''' <param name="iSchema"></param>
    ''' <returns>Boolean value</returns>
    ''' <remarks></remarks>
    Public Function GetSchemaNumber(ByVal strSite As String, _
                                    ByVal strHistology As String, _
                                    ByVal strDiscriminator As String, _
                                    ByRef iSchema As Integer) As Boolean

        ' The discriminator is stored here before the lookup. GetCSLookupValues keeps
        ' m_sDiscriminator when it is given a blank one, so this value carries into later calls.
        m_sDiscriminator = strDiscriminator
        ' The schema count is read again on every call, because the packed-result test below and
        ' the branch in GetCSLookupValuesSSF25 both compare against it.
        m_NumberSchemas = CStage_VB_get_number_of_schemas()
        iSchema = CStage_VB_get_schema_number(strSite, strHistology, m_sDiscriminator)
        ' Zero or negative means no schema matched. Both the ByRef result and m_iSchema are reset
        ' to 0, so later table calls do not keep the previous schema.
        If iSchema <= 0 Then
            iSchema = 0
            m_iSchema = 0
            Return False
        End If

        'For cs version that is greater than 1.0, a value greater than m_numberSchemas 
        'is returned due to the additional check of the table number in cstage 
        'So we need to use table number as well from our previous table variable
        If iSchema > m_NumberSchemas Then
            Dim i As Integer
            i = iSchema
            ' A schema result above the schema count is read as schema * 65536 + table. For
            ' 196613, 196613 / 65536 is about 3.00008, which is stored as schema 3.
            iSchema = i / 65536
            ' The same example gives 196613 Mod 65536 = 5 as the table. This overwrites the
            ' m_iTable the caller chose. m_iTable is a Short, so the table part must stay below
            ' 32768.
            m_iTable = i Mod 65536
        End If

        m_iSchema = iSchema

        Return True

    End Function

    Public Function getSchemaName(ByVal iSchema As Integer) As String
        Dim iRet As Integer
        ' The buffer and the length argument are both 50. The result is cut at the first null but
        ' not trimmed.
        Dim strSchemaName As String = Space(50)

        iRet = CStage_VB_get_schema_name(iSchema, strSchemaName, 50)

        Return TrimNullChars(strSchemaName)
    End Function
#End Region

End Class
