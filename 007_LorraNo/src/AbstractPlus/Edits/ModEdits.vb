Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace AbstractPlus.Edits
Module ModEdits
	'************************************************************
	' ModEdits module contains public declarations for EDITS.
	'************************************************************

	' Global Constants

	Public Const EE_NOSKIP As Short = 0
	Public Const EE_SKIPEMPTY As Short = 1
	Public Const EE_SKIPFAIL As Short = 2
	Public Const EE_MULTIFIELD As Short = 4
	Public Const EE_SUPPRESSWARN As Short = 128
	Public Const EE_SUPPRESS As Short = 8
	''' <summary>
	''' EE_NEVEREMPTY has the same value as EE_MULTIFIELD, so an option word holding 4 cannot tell
	''' the two apart with And.
	''' </summary>
	Public Const EE_NEVEREMPTY As Short = 4
	Public Const EE_EDSETOPTION As Short = 512

	''' <summary>
	''' The status values are single bits and are combined with Or. Test each one with And rather
	''' than equality, e.g. 1 Or 8 = 9 means passed with the field suppressed.
	''' </summary>
	Public Const EES_PASSED As Short = 1
	Public Const EES_FAILED As Short = 2
	Public Const EES_WARNED As Short = 4
	Public Const EES_FIELDSUPPRESSED As Short = 8
	Public Const EES_SKIPEMPTY As Short = 16
	Public Const EES_SKIPFAIL As Short = 32
	Public Const EES_SKIPWARN As Short = 64
	Public Const EES_IRRELEVANT As Short = 128
	Public Const EES_MISSFIELD As Short = 256
	Public Const EES_EDITSUPPRESSED As Short = 512

	''' <summary>
	''' The "D" pattern follows the current culture, so the text it produces changes with the user's
	''' regional settings.
	''' </summary>
	Public Const DATE_FORMAT As String = "D" 'Long date format
    ''' <summary>
    ''' These fields match the outputs of EE_GetEditInfoEx: name, field count, status, option,
    ''' errors, warnings and skips.
    ''' </summary>
    Public Structure tEdits
        Dim EditName As String
        Dim NumFields As Integer
        Dim EditOption As Integer
        Dim EditOldOption As Integer 'so we can restore after edit
        Dim EditIndex As Short
        Dim Status As Integer
        Dim Errors As Integer
        Dim Warnings As Integer
        Dim Skips As Integer
    End Structure
    ''' <summary>
    ''' tEdSet is a structure, so assigning EdSet to another variable copies it. Changes must be
    ''' written to EdSet itself, though the copy still shares the EditsetList array.
    ''' </summary>
    Public EdSet As tEdSet
    Public Structure tEdSet
        Dim Handle As Integer 'handle to Editset
        Dim EditsetList() As String 'List of Editsets available to user
        Dim AppDefault As String 'app default editset
        Dim DebugEdit As String
        Dim LastRunOption As Short
        Dim EditSetName As String
        Dim DisplayName As String
        Dim ConfigName As String
        ''' <summary>
        ''' When marshaled as ByValTStr with SizeConst 26, the inline buffer keeps at most 25
        ''' characters plus the terminating null. Longer names are cut.
        ''' </summary>
        <VBFixedString(26), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=26)> Dim LastField As String
        Dim RunOnOpen As Boolean
        Dim RunOnSave As Boolean
        Dim RunSingle As Boolean
        Dim RunMulti As Boolean
        Dim RunOnMove As Boolean
        Dim IsDefault As Boolean
        Dim ExeOption As Integer
        Dim CurEditSet As Integer
        Dim LocalNum As Integer
        Dim NumEdits As Integer
        Dim Unsaved As Boolean
    End Structure
    ''' <summary>
    ''' Native calls fill fixed-length string buffers and leave null padding after the text. This
    ''' keeps only the text before the first null, e.g. "AB" followed by two nulls gives "AB".
    ''' </summary>
    Function TrimNulls(ByRef strValue As String) As String
        Dim loc As Short

        ' loc is a Short, so the first null must lie within the first 32767 characters; a later
        ' one makes the implicit conversion throw OverflowException.
        loc = strValue.IndexOf(Chr(0))
        If loc >= 1 Then
            TrimNulls = strValue.Substring(0, loc)
        ElseIf loc = 0 Then
            TrimNulls = String.Empty
        Else
            TrimNulls = strValue
        End If
    End Function

    ''' <summary>
    ''' This scans g_rpDataSet from the first row and returns the FieldNumber of the first row whose
    ''' FieldStart equals startpos. It returns -1 when no row matches or the table is empty.
    ''' </summary>
    Function StrtToFieldNum(ByRef startpos As Short) As Short
        Dim loc As Short

        ' g_rpDataSet must be assigned before this is called. loc is a Short, so a table with more
        ' than 32767 rows overflows the loop counter.
        For loc = 0 To g_rpDataSet.Rows.Count - 1
            ' Item returns Object, and under Option Strict Off the comparison with startpos is
            ' late bound.
            If g_rpDataSet.Rows(loc).Item("FieldStart") = startpos Then
                StrtToFieldNum = g_rpDataSet.Rows(loc).Item("FieldNumber")
                Exit Function
            End If
        Next

        StrtToFieldNum = -1
    End Function
    Declare Function EE_Init Lib "EDITS40.DLL" (ByVal s As String, ByVal ver As String) As Integer

    ''' <summary>
    ''' Handle is passed by reference and receives the handle of the new record buffer of Size
    ''' bytes.
    ''' </summary>
    Declare Function EE_AllocRecord Lib "EDITS40.DLL" (ByVal Size As Integer, ByRef Handle As Integer) As Integer

    ''' <summary>
    ''' flagval receives the result by reference, and flagno comes second here. EE_SetFlag takes
    ''' flagno first and flagval by value, so the argument order differs between the two calls.
    ''' </summary>
    Declare Function EE_CheckFlag Lib "EDITS40.DLL" (ByRef flagval As Integer, ByVal flagno As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_ClearAllFlags
    '- Purpose      :This function is currently unsupported and
    '-               is used only as a placeholder.
    '-*************************************************************************
    Declare Function EE_ClearAllFlags Lib "EDITS40.DLL" () As Integer


    '-*************************************************************************
    '- Function     :EE_CountFlags
    '- Purpose      :This function is currently unsupported and
    '-               is used only as a placeholder.
    '-*************************************************************************
    Declare Function EE_CountFlags Lib "EDITS40.DLL" (ByRef Count As Integer) As Integer

    Declare Function EE_EditOptions Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal edindex As Integer, ByRef Options As Integer) As Integer

    Declare Function EE_Exit Lib "EDITS40.DLL" () As Integer


    '-*************************************************************************
    '- Function     :EE_FieldHandle
    '- Purpose      :This function is used to gain access to the low-level
    '-               Edit API. It returns the handle to be used to access a
    '-               specific field.  The input for this function is the standard
    '-               name and title of the field as it was defined in the record
    '-               layout.
    '-*************************************************************************

    Declare Function EE_FieldHandle Lib "EDITS40.DLL" (ByVal fldname As String, ByVal nametype As String, ByVal recordname As String) As Integer

    Declare Function EE_FieldHandleByLocal Lib "EDITS40.DLL" (ByVal LocalNum As Integer, ByVal recordname As String) As Integer

    Declare Function EE_FieldName Lib "EDITS40.DLL" (ByVal LocalNum As Integer, ByVal recordname As String) As Integer

    Declare Function EE_FieldOptions Lib "EDITS40.DLL" (ByVal Handle As Integer, ByRef Options As Integer) As Integer

    Declare Function EE_FreeChoices Lib "EDITS40.DLL" () As Integer

    Declare Function EE_FreeEditSet Lib "EDITS40.DLL" (ByVal Handle As Integer) As Integer

    Declare Function EE_FreeRecord Lib "EDITS40.DLL" (ByVal Handle As Integer) As Integer

    Declare Function EE_FreeRecordLayout Lib "EDITS40.DLL" (ByVal recordname As String) As Integer

    Declare Function EE_GetChoices Lib "EDITS40.DLL" (ByVal rb As String, ByVal direction As Integer, ByVal maxnum As Integer, ByRef numret As Integer) As Integer

    Declare Function EE_GetEditCounts Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByRef Fields As Integer, ByRef Errors As Integer, ByRef Warnings As Integer, ByRef skipped As Integer) As Integer


    '-*************************************************************************
    '- Function     :EEx_GetEditDescript
    '- Purpose      :This function is used to get Edit description wrapped
    '-               and returned as a VB  string.
    '-*************************************************************************
    Declare Function EEx_GetEditDescript Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByVal maxlinelen As Integer, ByVal MaxBufLen As Integer, ByRef retbuflen As Integer, ByVal retbuf As String, ByVal fmtoption As Integer) As Integer

    ''' <summary>
    ''' retbuf is written by the native code. The string passed in must be at least MaxBufLen
    ''' characters long, and the result should go through TrimNulls.
    ''' </summary>
    Declare Function EE_GetEditDescript Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByVal maxlinelen As Integer, ByVal MaxBufLen As Integer, ByRef retbuflen As Integer, ByVal retbuf As String, ByVal fmtoption As Integer) As Integer

    Declare Function EE_GetEditHelp Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByVal maxlinelen As Integer, ByVal MaxBufLen As Integer, ByRef retbuflen As Integer, ByVal retbuf As String, ByVal fmtoption As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetEditInfo
    '- Purpose      :This function is used to get Edit name information
    '-               from the passed Edit Handle. This information is
    '-               returned in a buffer and is formatted based on the
    '-               fmt parameter.  This function was designed to access a
    '-               drop down list.  This list of Edits could be used as a
    '-               Bookmark/Go To list.
    '-*************************************************************************

    Declare Function EE_GetEditInfo Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByVal fmt As String, ByVal pbuf As String, ByVal bufsize As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetEditInfoEx
    '- Purpose      :This function is used to return the basic Edit info
    '-*************************************************************************
    Declare Function EE_GetEditInfoEx Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByVal EditName As String, ByRef numflds As Integer, ByRef edstatus As Integer, ByRef EdOption As Integer, ByRef Errors As Integer, ByRef Warnings As Integer, ByRef Skips As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetEditName
    '- Purpose      :Replacement for EE_GetEditInfo.  Returns the edit name.
    '-*************************************************************************
    Declare Function EE_GetEditName Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByVal EditIndex As Integer, ByVal EditName As String) As Integer

    Declare Function EE_GetEditSetCount Lib "EDITS40.DLL" (ByRef Count As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetEditSetHandle
    '- Purpose      :This function is used to get the Edit Set handle from
    '-               the passed Edit number.
    '-*************************************************************************

    Declare Function EE_GetEditSetHandle Lib "EDITS40.DLL" (ByVal msgno As Integer, ByRef edsethnd As Integer, ByRef EditIndex As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetEditSetInfo
    '- Purpose      :This function is used to get Edit Set information from
    '-               a given Edit Set Handle (Index).
    '-*************************************************************************

    Declare Function EE_GetEditSetInfo Lib "EDITS40.DLL" (ByVal eshnd As Integer, ByVal edsetname As String, ByRef esSize As Integer, ByRef lastoption As Integer, ByRef locfldnum As Integer) As Integer

    Declare Function EE_GetEditSetName Lib "EDITS40.DLL" (ByVal Indx As Integer, ByVal edsetname As String) As Integer

    Declare Function EE_GetEditSetSize Lib "EDITS40.DLL" (ByVal edsethnd As Integer, ByRef NumEdits As Integer) As Integer

    ''' <summary>
    ''' msg is the output buffer and must be pre-sized to at least bufsize characters.
    ''' </summary>
    Declare Function EE_GetMessageText Lib "EDITS40.DLL" (ByVal MsgType As String, ByVal msgindex As Integer, ByVal msg As String, ByVal bufsize As Integer) As Integer

    ''' <summary>
    ''' msg must be pre-sized to bufsize. The ByRef arguments return the error code, editset handle,
    ''' edit index and field count for the message.
    ''' </summary>
    Declare Function EE_GetMessageTextEx Lib "EDITS40.DLL" (ByVal MsgType As String, ByVal msgindex As Integer, ByVal msg As String, ByVal bufsize As Integer, ByRef errorcode As Integer, ByRef edsethnd As Integer, ByRef EditIndex As Integer, ByVal EditName As String, ByRef numflds As Integer) As Integer

    Declare Function EE_GetMessageCount Lib "EDITS40.DLL" (ByRef Count As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetRecordLayoutCount
    '- Purpose      :This function is used to get the number of Record Layouts
    '-               that have been loaded (currently only one).
    '-*************************************************************************
    Declare Function EE_GetRecordLayoutCount Lib "EDITS40.DLL" (ByRef Count As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetRecordLayoutField
    '- Purpose      :This function is used to gain access to the Record
    '-               Layout information.  As input the location of the field
    '-               in the record is sent with the starting position.  The
    '-               location starts at position 1 of the record.  The output
    '-               returns information about the field any renamed field
    '-               names and the Handle to be used to access the field.
    '-*************************************************************************

    Declare Function EE_GetRecordLayoutField Lib "EDITS40.DLL" (ByRef startpos As Integer, ByRef locnum As Integer, ByVal stdname As String, ByVal locname As String, ByVal datatype As String, ByVal title As String, ByRef Length As Integer, ByRef Handle As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetRecordLayoutInit
    '- Purpose      :This function is used to initialize the record layout.
    '-               It returns the number of fields and the Record Layout name.
    '-               If the record has not been read in then this subroutine will
    '-               read it in.
    '-*************************************************************************

    Declare Function EE_GetRecordLayoutInit Lib "EDITS40.DLL" (ByVal rlname As String, ByRef numflds As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_GetRecordLayoutName
    '- Purpose      :This function is used to get the name of the layout file
    '-*************************************************************************
    Declare Function EE_GetRecordLayoutName Lib "EDITS40.DLL" (ByVal Indx As Integer, ByVal rlname As String, ByRef numflds As Integer) As Integer

    Declare Function EE_GetVar Lib "EDITS40.DLL" (ByVal varname As String, ByVal Value As String) As Integer

    Declare Function EE_GetVarIndex Lib "EDITS40.DLL" (ByVal varname As String, ByVal Indx As Integer, ByVal Value As String) As Integer


    '-*************************************************************************
    '- Function     :EE_GetVarSize
    '- Purpose      :This function is used by the application to get the
    '-               Choice record length from EDITS. This function returns
    '-               the total size of the choice record.
    '-*************************************************************************

    Declare Function EE_GetVarSize Lib "EDITS40.DLL" (ByVal varname As String, ByRef Size As Integer) As Integer

    Declare Function EE_InitAltRecordLayout Lib "EDITS40.DLL" (ByVal Handle As Integer, ByVal RecName As String) As Integer

    Declare Function EE_InitChoices Lib "EDITS40.DLL" (ByVal tblname As String, ByVal srchval As String, ByVal fldcodes As String, ByRef reclen As Integer, ByRef numrecs As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_InitFieldChoices
    '- Purpose      :This function is used to gain access to choice files
    '-               that have been defined in EDITS.ini.
    '-*************************************************************************

    Declare Function EE_InitFieldChoices Lib "EDITS40.DLL" (ByVal FieldNum As Integer, ByVal srchval As String, ByVal fldcodes As String, ByRef reclen As Integer, ByRef numrecs As Integer) As Integer

    Declare Function EE_InitRecordLayout Lib "EDITS40.DLL" (ByVal Handle As Integer, ByVal RecName As String) As Integer

    ''' <summary>
    ''' Handle is passed by reference and receives the handle of the loaded editset.
    ''' </summary>
    Declare Function EE_LoadEditSet Lib "EDITS40.DLL" (ByRef Handle As Integer, ByVal edsetname As String, ByRef Status As Integer, ByVal j As Integer) As Integer

    Declare Function EE_LocalNumFromHnd Lib "EDITS40.DLL" (ByVal Handle As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_RecordLayoutOptions
    '- Purpose      :This function is used to get Record Layout Options
    '-*************************************************************************
    Declare Function EE_RecordLayoutOptions Lib "EDITS40.DLL" (ByVal rlname As String, ByRef Options As Integer) As Integer

    Declare Function EE_RecWriteClear Lib "EDITS40.DLL" (ByVal recordname As String) As Integer

    Declare Function EE_RecWritten Lib "EDITS40.DLL" (ByVal recordname As String, ByRef writtenflag As Integer) As Integer

    Declare Function EE_RetrieveRecord Lib "EDITS40.DLL" (ByVal Handle As Integer, ByVal record As String) As Integer

    ''' <summary>
    ''' ErrorFromEdit is passed by reference and receives the result of the batch run. The return
    ''' value is separate from it.
    ''' </summary>
    Declare Function EE_RunBatch Lib "EDITS40.DLL" (ByVal EdSet As Integer, ByVal EditOption As Integer, ByRef ErrorFromEdit As Integer) As Integer


    '-*************************************************************************
    '- Function     :EE_RunEditByName
    '- Purpose      :This function is used to execute all Edits defined by the
    '-               passed field name.
    '-*************************************************************************
    Declare Function EE_RunEditByName Lib "EDITS40.DLL" (ByVal EditName As String) As Integer

    ''' <summary>
    ''' fld selects the single field to run against, and ErrorFromEdit receives the result by
    ''' reference.
    ''' </summary>
    Declare Function EE_RunSingle Lib "EDITS40.DLL" (ByVal EdSet As Integer, ByVal fld As Integer, ByVal EditOption As Integer, ByRef ErrorFromEdit As Integer) As Integer

    Declare Function EE_SetFlag Lib "EDITS40.DLL" (ByVal flagno As Integer, ByVal flagval As Integer) As Integer

    Declare Function EE_SetRecord Lib "EDITS40.DLL" (ByVal Handle As Integer, ByVal charval As Integer) As Integer

    Declare Function EE_SetVar Lib "EDITS40.DLL" (ByVal varname As String, ByVal varvalue As String) As Integer

    Declare Function EE_SetVarIndex Lib "EDITS40.DLL" (ByVal varname As String, ByVal varvalue As String, ByVal Indx As Integer) As Integer

    Declare Function EE_SumFlags Lib "EDITS40.DLL" (ByRef flagsum As Integer) As Integer

    Declare Function EE_UpdateField Lib "EDITS40.DLL" (ByVal fldhnd As Integer, ByVal flddata As String, ByVal fldtype As String) As Integer

    Declare Function EE_UpdateRecord Lib "EDITS40.DLL" (ByVal RecNum As Integer, ByVal edata As String) As Integer

    Declare Function EE_UpdateRecordEx Lib "EDITS40.DLL" (ByVal RecNum As Integer, ByVal edata As String, ByVal start As Integer, ByVal Length As Integer) As Integer

  Declare Function EE_GetDebug Lib "EDITS40.DLL" (ByVal txt As String) As Integer

  Declare Function EE_SetDebug Lib "EDITS40.DLL" (ByVal EditName As String) As Integer


  '-*************************************************************************
  '- Function     :keybd_event
  '- Purpose      :The function to synthesize a keystroke
  '-*************************************************************************
  Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

  Public Const KEYEVENTF_KEYUP As Short = 2
  ''' <summary>
  ''' These are the standard Windows virtual-key codes for the End and F1 keys.
  ''' </summary>
  Public Const VK_END As Short = &H23
  Public Const VK_F1 As Short = &H70


  '-*************************************************************************
  '- Function     :SendMessage
  '- Purpose      :An alternate windows API to synthesize keystroke
  '-*************************************************************************
  Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal Hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer

    Public arFldList() As tpRLFld

    '-*************************************************************************
    '- Public Structure   :tpRLFld
    '- Purpose            :Structure to define the record Layout structure
    '-                     of Abstract 4.0 files
    '-*************************************************************************
    Public Structure tpRLFld
        ''' <summary>
        ''' start and Length are Shorts, so record positions and widths above 32767 do not fit.
        ''' </summary>
        Dim fldnum As Integer
        Dim start As Short
        Dim Length As Short
        Dim Handle As Short
    End Structure
    Public g_rpDataSet As DataTable
    ''' <summary>
    ''' The instance is created when the module is first used and is shared by all callers.
    ''' </summary>
    Public g_objEdSet As EditSet = New EditSet

    ''' <summary>
    ''' ver is an Integer here, while EE_Init takes its version as a String.
    ''' </summary>
    Declare Function EEx_GetVersion Lib "EDITS40.DLL" (ByVal s As String, ByVal ver As Integer) As Integer
End Module
End Namespace
