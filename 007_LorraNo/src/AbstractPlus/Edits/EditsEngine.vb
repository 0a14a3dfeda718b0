' Wraps an external EDITS engine, reached through EE_ functions, for checking one fixed-width data
' record at a time. Initialize loads a metafile, allocates the engine records and fills
' EdSet.EditsetList. It also matches the engine's record layout to the rows of a layout DataTable.
' LoadConfigEx then picks an edit set and its run options from preference and exception tables,
' and calls LoadEditSet to reload that set's edits. RunEditsBatch loads a record into the engine,
' runs the set and turns each engine message into an EditError with its fields; Unload ends the
' session. State is shared through the fields here and the module-level EdSet, g_objEdSet,
' g_rpDataSet and objLogger, so these calls have to come in that order.
Imports System.IO
Imports System.Windows.Forms
Imports AbstractPlus.Utility

Namespace AbstractPlus.Edits

    ''' <summary>
    ''' Holds the layout name, version text and last error collection, while edit-set state lives in
    ''' the shared EdSet and g_objEdSet objects. Initialize and LoadConfigEx report failure by
    ''' throwing; RunEditsBatch reports it through its returned text.
    ''' </summary>
    <Serializable()> Public Class EditsEngine
        Private m_strAppDefault As String


        ''' <summary>
        ''' Passed to EE_InitRecordLayout during Initialize, then used as the layout name by
        ''' EditsListRL and by EE_RecordLayoutOptions in EditsLoadAllFields.
        ''' </summary>
        Private m_strRecordLayout As String
        Private m_strGlobalRecordLayout As String
        ''' <summary>
        ''' Starts as 15 spaces, matching the length 15 passed with it to EEx_GetVersion at the end
        ''' of Initialize.
        ''' </summary>
        Private m_strEditsVersion As String = Space(15)

        ''' <summary>
        ''' Replaced with a new collection on every RunEditsBatch run that gets past the engine
        ''' calls, and handed to the caller through errs.
        ''' </summary>
        Private m_colErrors As Collection


        ''' <summary>
        ''' Asks the engine for the long description of one edit, identified by edit-set handle and
        ''' zero-based edit index as stored in EditError. It returns the text cut to the length the
        ''' engine reports. An engine error gives a warning dialog and an empty string, and an
        ''' exception is logged and rethrown.
        ''' </summary>
        Public Function GetEditDetailedDescription(ByVal iEditSetHandle As Integer, ByVal iEditIndex As Integer) As String
            Dim iDescriptionsize As Long
            Dim GetEditDescriptCode As Short
            ' A 20000-character buffer that the engine writes into. Its unused tail is padding,
            ' which the Substring at the end removes.
            Dim outstring As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(20000)

            Try
                objLogger.Write("Getting Edit Detailed Description", True)
                ' A handle or index of -1 returns an empty string without calling the engine.
                If (iEditIndex = -1 Or iEditSetHandle = -1) Then
                    GetEditDetailedDescription = "No description available for this edit."
                    Return ""

                End If

                ' iDescriptionsize is used below as the number of characters to keep from the
                ' buffer.
                GetEditDescriptCode = EE_GetEditDescript(iEditSetHandle, iEditIndex, 77, 10000, iDescriptionsize, outstring.Value, 1)
                ' Any nonzero code is treated as failure. The user sees the support message and
                ' the caller gets an empty string, the same result as for -1 input.
                If GetEditDescriptCode <> 0 Then
                    Dim st As New StackTrace
                    objLogger.Write(My.Resources.Resources.ContactSupportMsg & vbCrLf & My.Resources.Resources.ContactSupportTitle, True)
                    MessageBox.Show(My.Resources.Resources.ContactSupportMsg, My.Resources.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return ""
                End If
                If outstring.Value.Length = 0 Then
                    outstring.Value = "No description available for this edit."
                End If
                ' The reported length cuts off the buffer's padding. For example, a size of 37
                ' returns the first 37 characters. A size beyond the buffer length makes Substring
                ' throw, and the Catch below logs and rethrows that.
                Return outstring.Value.ToString.Substring(0, CInt(iDescriptionsize))

            Catch ex As Exception
                objLogger.Write("Problem found in EditsEngine.GetEditDetailedDescription" & vbCrLf & ex.Message, True)
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Runs the engine start-up in a fixed order: open the metafile, allocate and lay out the
        ''' evaluation record, and map the layout onto NAACCRLayout. It then selects that record,
        ''' allocates and fills a second record, reads the edit-set names and the version. Each
        ''' step's nonzero return code is logged and thrown, so a failure stops all later steps.
        ''' </summary>
        Public Sub Initialize(ByRef strFileName As String, ByRef NAACCRLayout As DataTable)
            'Purpose:       Initialize EDITS engine. Allocate record, get record layout, allocate modifiable record, get edit sets
            Dim InitCode As Short
            Dim iColCount As Integer
            Dim iReclayoutRecord, iModRec As Long
            ' Five-character buffer passed with the file name to EE_Init.
            Dim strModRec As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(5)
            ' Fixed 51-character buffer reused for each edit-set name. TrimNulls removes the
            ' trailing nulls before the name is stored.
            Dim strName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(51)        ' 50 + 1 - temp variable
            Dim iEditSet As Short
            Try
                objLogger.Write("Initializing " & vbCrLf & strFileName, True)
                ' Checking the file first gives a clear "missing" message instead of a bare
                ' EE_Init error code.
                If File.Exists(strFileName) = False Then
                    objLogger.Write("Required EDITS Meta-file is missing. " & vbCrLf & strFileName, True)
                    Throw New Exception("Required EDITS Meta file is missing. " & vbCrLf & strFileName)
                End If
                ' Everything after this depends on a successful EE_Init, so a nonzero code throws
                ' with the path in the text.
                InitCode = EE_Init(strFileName, strModRec.Value)
                If InitCode <> 0 Then
                    objLogger.Write(String.Format("Error Returned {0}  Error initializing edits meta-file. Please check the path:" & strFileName, InitCode), True)
                    Throw New Exception(String.Format("Error Returned {0}  Error initializing edits meta-file. Please check the path:" & strFileName, InitCode))
                End If

                ' Allocates the main evaluation record. Its handle in iReclayoutRecord is used for
                ' the layout and EE_SetRecord calls below.
                InitCode = CShort(EE_AllocRecord(23000, iReclayoutRecord))
                If CInt(InitCode) <> 0 Then
                    objLogger.Write(String.Format("Initialize:EE_AllocRecord failed Returned {0}.", InitCode), True)
                    Throw New Exception(String.Format("Initialize:EE_AllocRecord failed Returned {0}.", InitCode))
                End If


                ' Must run before EditsListRL, which reads m_strRecordLayout to enumerate the
                ' layout fields.
                InitCode = CShort(EE_InitRecordLayout(iReclayoutRecord, m_strRecordLayout))
                If InitCode <> 0 Then
                    objLogger.Write(String.Format(String.Format("Initialize:EE_InitRecordLayout failed Returned {0}.", InitCode)), True)
                    Throw New Exception(String.Format("Initialize:EE_InitRecordLayout failed Returned {0}.", InitCode))
                End If
                ' Writes engine field handles into the FieldEditHandle column of NAACCRLayout.
                ' EditsLoadAllFields reads that column later.
                EditsListRL(NAACCRLayout)

                ' Clears any edit name left over in the shared EdSet object.
                EdSet.DebugEdit = ""

                ' Makes the record allocated above the current evaluation record.
                InitCode = CShort(EE_SetRecord(iReclayoutRecord, 32))
                If InitCode <> 0 Then
                    objLogger.Write(String.Format(String.Format("Initialize:EE_SetRecord failed Returned {0}.", InitCode)), True)
                    Throw New Exception(String.Format("Initialize:EE_SetRecord failed Returned {0}.", InitCode))
                End If

                ' Create Modification Record for Evaluation Results
                InitCode = CShort(EE_AllocRecord(25, iModRec))
                ' Second allocation, sized 25, receives the fixed string loaded just below.
                If InitCode <> 0 Then
                    objLogger.Write(String.Format(String.Format("Initialize:EE_AllocRecord failed Returned {0}.", InitCode)), True)
                    Throw New Exception(String.Format("Initialize:EE_AllocRecord failed Returned {0}.", InitCode))
                End If

                ' Initialize Modifiable Record
                InitCode = CShort(EE_UpdateRecord(iModRec, "010119731231200112312001"))
                ' The record contents are a fixed literal, and only its return code is checked.
                If InitCode <> 0 Then
                    objLogger.Write(String.Format(String.Format("Initialize:EE_UpdateRecord failed Returned {0}.", InitCode)), True)
                    Throw New Exception(String.Format("Initialize:EE_UpdateRecord failed Returned {0}.", InitCode))
                End If

                ' iColCount receives how many edit sets the metafile holds and sizes the name
                ' array below.
                InitCode = CShort(EE_GetEditSetCount(iColCount))
                If InitCode <> 0 Then
                    objLogger.Write(String.Format(String.Format("Initialize:EE_GetEditSetCount failed Returned {0}.", InitCode)), True)
                    Throw New Exception(String.Format("Initialize:EE_GetEditSetCount failed Returned {0}.", InitCode))
                End If
                ' ReDim to iColCount gives slots 0 through iColCount. Slot 0 is left empty and
                ' names sit at 1 through iColCount; for example, 3 edit sets give an array of
                ' length 4. LoadConfigEx relies on this 1-based layout.
                ReDim EdSet.EditsetList(iColCount)
                For iEditSet = 1 To iColCount
                    ' Edit-set indices passed to the engine are 1-based here. The return code is
                    ' kept in InitCode but not checked.
                    InitCode = CShort(EE_GetEditSetName(iEditSet, strName.Value))
                    EdSet.EditsetList(iEditSet) = TrimNulls(strName.Value)
                Next iEditSet
                ' Fills the 15-character version field that strEditsVersion exposes.
                EEx_GetVersion(m_strEditsVersion, 15)


            Catch ex As Exception
                objLogger.Write("Problem found in EditsEngine.Initialize" & vbCrLf & ex.Message, True)
                Throw ex
            End Try

        End Sub


        ''' <summary>
        ''' For each field the engine reports in the record layout, finds the first NAACCRLayout row
        ''' with the same start and length. It then stores the engine's field handle in that row's
        ''' FieldEditHandle. Rows with no matching engine field keep their old FieldEditHandle
        ''' value.
        ''' </summary>
        Private Sub EditsListRL(ByVal NAACCRLayout As DataTable)
            Dim RLStart, FieldLen, FieldEnd As Integer
            Dim strFieldName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(26)
            Dim FieldType As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(26)
            Dim FieldJustify As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(5)
            Dim FieldNullVal As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(26)

            Dim RLReturnCode, i, r As Integer
            Dim RLHandle As Integer
            Dim InitRLFieldCode As Integer
            Try

                ' RLHandle is used as the loop bound below, i.e. the number of layout fields to
                ' read.
                RLReturnCode = EE_GetRecordLayoutInit(m_strRecordLayout, RLHandle)
                For i = 1 To RLHandle
                    ' Called once per loop pass with no index argument. The start, length and
                    ' handle it returns on each call drive the row match below.
                    RLReturnCode = EE_GetRecordLayoutField(RLStart, FieldEnd, strFieldName.Value, FieldType.Value, FieldJustify.Value, FieldNullVal.Value, FieldLen, InitRLFieldCode)
                    ' A negative handle stops the whole mapping with an exception.
                    If InitRLFieldCode < 0 Then
                        objLogger.Write(String.Format("EditsListRL:Call to EE_GetRecordLayoutField returned invalid handle."), True)
                        Throw New Exception("EditsListRL:Call to EE_GetRecordLayoutField returned invalid handle.")
                    End If
                    For r = 0 To NAACCRLayout.Rows.Count - 1
                        ' A row matches only when both start and length are equal. For example, an
                        ' engine field at start 10, length 4 matches a row with FieldStart 10 and
                        ' FieldLength 4, not one with length 5. Exit For means that when rows are
                        ' duplicated, only the first gets the handle.
                        If RLStart = NAACCRLayout.Rows(r).Item("FieldStart") And FieldLen = NAACCRLayout.Rows(r).Item("FieldLength") Then
                            NAACCRLayout.Rows(r).Item("FieldEditHandle") = InitRLFieldCode
                            Exit For
                        End If
                    Next
                Next i


            Catch ex As Exception
                objLogger.Write("Problem found in EditsEngine.EditsListRL" & vbCrLf & ex.Message, True)
                ' The caller sees only the generic support message, and the real error text goes
                ' to the log.
                Throw New Exception(My.Resources.Resources.ContactSupportMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Changing this changes the layout name used by EditsListRL and by EE_RecordLayoutOptions
        ''' on the next record load.
        ''' </summary>
        Public Property strRecordLayout() As String
            Get
                Return m_strRecordLayout
            End Get
            Set(ByVal Value As String)
                m_strRecordLayout = Value
            End Set
        End Property

        Public Property strEditsVersion() As String
            Get
                Return m_strEditsVersion
            End Get
            Set(ByVal Value As String)
                m_strEditsVersion = Value
            End Set
        End Property

        Public Property AppDefault() As String
            Get
                Return m_strAppDefault
            End Get
            Set(ByVal Value As String)
                m_strAppDefault = Value
            End Set
        End Property

        Public Property strGlobalRecordLayout() As String
            Get
                Return m_strGlobalRecordLayout
            End Get
            Set(ByVal Value As String)
                m_strGlobalRecordLayout = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the shared g_rpDataSet table, which EditsLoadAllFields walks row by
        ''' row. Replacing it changes which layout rows are loaded for every later run.
        ''' </summary>
        Public Property RecordLayout() As DataTable
            Get
                Return g_rpDataSet
            End Get
            Set(ByVal Value As DataTable)
                g_rpDataSet = Value
            End Set
        End Property

        ''' <summary>
        ''' Configures the shared edit set from the first preference row and optional per-edit
        ''' exception rows, and hands g_objEdSet back through objEditSet. The steps are: pick the
        ''' edit set by name, apply the default option to the current edits, and build the
        ''' run-option mask. After that it reloads the edits through LoadEditSet and overrides
        ''' options for edits named in the exceptions table. Every failure ends in the Catch below,
        ''' which throws, so the method only ever returns True.
        ''' </summary>
        Public Function LoadConfigEx(ByRef dtEditsPreference As DataTable, ByRef dtEditsExceptions As DataTable, ByRef objEditSet As EditSet) As Boolean
            'Purpose:       Initialize EDIT sets.
            Dim StatusStr1 As String = String.Empty
            Dim k As Short
            Dim EditOptions As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(25)
            Dim i As Short
            Dim succeed As Boolean
            Dim GroupTrans As Long
            Dim dr As DataRow
            Dim ex As Exception


            Try
                objLogger.Write("Loading Exceptions Configuration ", True)
                ' StatusStr1 holds a numbered trace point that the Catch writes to the log,
                ' showing how far the method got.
                StatusStr1 = CStr(1)
                objLogger.Write("Trace " & StatusStr1, False)
                With dtEditsPreference
                    ' Only the first row is used, and an empty table is treated as fatal.
                    If .Rows.Count > 0 Then
                        dr = .Rows(0)
                    Else
                        objLogger.Write("Application found severe error, and cannot continue" & vbCrLf & My.Resources.Resources.DefaultConfig, True)
                        MessageBox.Show(My.Resources.Resources.DefaultConfig, "Load EDITS Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Throw New Exception("Application found severe error, and cannot continue" & vbCrLf & My.Resources.Resources.DefaultConfig)
                    End If

                    ' A DBNull or empty EditSetName is fatal because no edit set could be
                    ' selected.
                    If IsDBNull(dr("EditSetName")) OrElse dr("EditSetName") = "" Then
                        objLogger.Write("Application found severe error in EditsEngine:LoadConfigEx" & vbCrLf & My.Resources.Resources.EditsetNotDefined, True)
                        MessageBox.Show(My.Resources.Resources.EditsetNotDefined, "Load EDITS Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Throw New Exception("Application found severe error in EditsEngine:LoadConfigEx" & vbCrLf & My.Resources.Resources.EditsetNotDefined)
                    End If
                    StatusStr1 = CStr(3)
                    objLogger.Write("Trace " & StatusStr1, False)

                    StatusStr1 = CStr(4)
                    objLogger.Write("Trace " & StatusStr1, False)


                    ' CType throws for a DBNull PPDefault. This column, and the flag columns read
                    ' below, must hold values that convert to Boolean.
                    EdSet.IsDefault = CType(dr("PPDefault"), Boolean)
                    StatusStr1 = CStr(41)
                    objLogger.Write("Trace " & StatusStr1, False)


                    ' IIf keeps a DBNull display name from reaching CStr, and stores an empty
                    ' string instead.
                    EdSet.DisplayName = CStr(IIf(IsDBNull(dr("DisplayName")), "", dr("DisplayName")))
                    StatusStr1 = CStr(42)
                    objLogger.Write("Trace " & StatusStr1, False)

                    EdSet.ConfigName = CStr(dr("DisplayName"))
                    ' 24 spaces plus one null character fill the 25-character buffer exactly.
                    EditOptions.Value = Space(24) & vbNullChar
                    k = EE_UpdateRecord(GroupTrans, EditOptions.Value)



                    ' Slot 1 is the first name filled by Initialize. If the metafile has no edit
                    ' sets, the array has only slot 0 and this index throws.
                    EdSet.EditSetName = EdSet.EditsetList(1)  ' Default to first edit set. In order that we set an edit set at all times.
                    StatusStr1 = CStr(5)
                    objLogger.Write("Trace " & StatusStr1, False)

                    ' Names are compared ignoring case. CurEditSet is stored zero-based: a match
                    ' in slot 3 gives CurEditSet 2.
                    For k = 1 To (EdSet.EditsetList.Length - 1)
                        If (EdSet.EditsetList(k).ToUpper = dr("EditSetName").ToString.ToUpper) Then
                            EdSet.EditSetName = CStr(dr("EditSetName"))

                            EdSet.CurEditSet = k - 1
                            Exit For
                        End If
                    Next
                    ' A For loop that runs to the end without Exit For leaves k one past its upper
                    ' bound, which equals the array length. For example, with 3 sets the loop ends
                    ' at k = 4. That value means the configured name was not found: the user is
                    ' warned and CurEditSet goes to 0, while EditSetName stays on the first set.
                    If k = EdSet.EditsetList.Length Then
                        Dim Msg As String = String.Format(My.Resources.Resources.MissingEditSet, dr("EditSetName"))
                        MessageBox.Show(Msg, "Load EDITS Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        EdSet.CurEditSet = 0
                    End If

                    ' Works on the edits currently in g_objEdSet, so NumEdits and Edits here come
                    ' from the edit set loaded before. The reload happens further down. Edits is a
                    ' 1-based Collection, and each item carries its own zero-based EditIndex for
                    ' the engine.
                    For k = 1 To EdSet.NumEdits
                        With g_objEdSet.Edits(k)
                            .EditOption = EE_EDSETOPTION

                            ' Any nonzero code from setting an option stops configuration with a
                            ' dialog and an exception.
                            i = CShort(EE_EditOptions(EdSet.Handle, .EditIndex, .EditOption))
                            If i <> 0 Then
                                Dim Msg As String = String.Format("Error ({0}) setting option for {1}", i, g_objEdSet.Edits(k).EditName)
                                MessageBox.Show(Msg, "Load EDITS Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Throw New Exception("Application found severe error in EditsEngine:LoadConfigEx" & vbCrLf & Msg)
                            End If
                        End With
                    Next
                    StatusStr1 = CStr(6)
                    objLogger.Write("Trace " & StatusStr1, False)

                    ' EditsLoadAllFields reads this flag to choose field option 8 or 0 when
                    ' loading a record.
                    g_objEdSet.SuppressInit = CType(dr("SuppressInit"), Boolean)    ' This edit set level
                    EdSet.RunOnOpen = CBool(dr("RunOnOpen"))
                    ' Single, multi and on-move running are always turned off here, whatever the
                    ' preference row holds.
                    EdSet.RunSingle = False
                    EdSet.RunMulti = False
                    EdSet.RunOnMove = False
                    EdSet.RunOnSave = CType(dr("RunOnSave"), Boolean)

                    ' ExeOption is built as a bit mask that RunEditsBatch passes to EE_RunBatch.
                    ' For example, SkipEmpty and SuppressWarn both true give EE_SKIPEMPTY Or
                    ' EE_SUPPRESSWARN. SuppressInit adds the literal bit 8, the same value
                    ' EditsLoadAllFields uses as a field option.
                    EdSet.ExeOption = 0
                    If CBool(dr("SkipEmpty")) Then EdSet.ExeOption = EdSet.ExeOption Or EE_SKIPEMPTY
                    If CBool(dr("SkipFail")) Then EdSet.ExeOption = EdSet.ExeOption Or EE_SKIPFAIL
                    If CBool(dr("SuppressWarn")) Then EdSet.ExeOption = EdSet.ExeOption Or EE_SUPPRESSWARN
                    If CBool(dr("SuppressInit")) Then EdSet.ExeOption = EdSet.ExeOption Or 8

                    ' Frees and reloads the edit set, which replaces g_objEdSet.Edits. If the set
                    ' has no edits, LoadEditSet returns Nothing, and reading Count then throws
                    ' into the Catch below.
                    EdSet.NumEdits = LoadEditSet(g_objEdSet).Count

                    StatusStr1 = CStr(7)
                    objLogger.Write("Trace " & StatusStr1, False)

                    StatusStr1 = CStr(8)
                    objLogger.Write("Trace " & StatusStr1, False)

                    ' Exceptions are optional. When the table is Nothing, every edit keeps the
                    ' options set above.
                    If Not IsNothing(dtEditsExceptions) Then
                        With dtEditsExceptions
                            For Each dr In .Rows
                                ' Finds the first edit whose name equals the exception row's
                                ' EditName. Rows naming an edit that is not in the set are
                                ' ignored.
                                For k = 1 To EdSet.NumEdits
                                    With g_objEdSet.Edits(k)
                                        If .EditName = dr("EditName") Then
                                            .EditOption = 0S
                                            ' The option is reset to 0 first. Suppress then
                                            ' replaces it outright; otherwise the skip and warning
                                            ' flags are OR-ed in, and if none of them are set the
                                            ' option stays 0.
                                            If CType(dr("Suppress"), Boolean) Then
                                                .EditOption = EE_SUPPRESS
                                            Else
                                                If dr("SkipFail") Or dr("SkipEmpty") Or dr("SuppressWarn") Then
                                                    If CBool(dr("SkipFail")) Then .EditOption = (.EditOption Or EE_SKIPFAIL)
                                                    If CBool(dr("SkipEmpty")) Then .EditOption = (.EditOption Or EE_SKIPEMPTY)
                                                    If CBool(dr("SuppressWarn")) Then .EditOption = (.EditOption Or EE_SUPPRESSWARN)
                                                End If
                                            End If

                                            ' The new option is sent to the engine right away. A
                                            ' nonzero code is fatal in the same way as for the
                                            ' default options above.
                                            i = CShort(EE_EditOptions(EdSet.Handle, .EditIndex, .EditOption))
                                            If i <> 0 Then
                                                Dim Msg As String = String.Format("Error ({0}) setting option for {1}", i, g_objEdSet.Edits(k).EditName)
                                                MessageBox.Show(Msg, "Load EDITS Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                Throw New Exception("Application found severe error in EditsEngine:LoadConfigEx" & vbCrLf & Msg)
                                            End If
                                            ' Only one edit per exception row is changed.
                                            Exit For
                                        End If
                                    End With
                                Next
                            Next
                        End With
                    End If

                    StatusStr1 = CStr(9)
                    objLogger.Write("Trace " & StatusStr1, False)

                    ' The caller receives g_objEdSet, the shared edit set that the other methods
                    ' also use.
                    objEditSet = g_objEdSet

                End With
                succeed = True

            Catch ex
                ' This dialog comes on top of any dialog already shown before the throw. The
                ' exception thrown here carries only a generic message, with the trace point and
                ' details kept in the log.
                MessageBox.Show(My.Resources.Resources.ContactSupportMsg, My.Resources.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                objLogger.Write("Application found severe error in EditsEngine:LoadConfigEx in EditsEngine:LoadConfigEx" & vbCrLf & "Trace " & StatusStr1 & vbCrLf & ex.Message, True)
                Throw New Exception("Application found severe error in EditsEngine:LoadConfigEx in EditsEngine:LoadConfigEx")
            End Try
            ' Only reached after the Try finishes, so the value is always True.
            Return succeed


        End Function

        ''' <summary>
        ''' Prepares the engine for one record. It sets field options for each layout row and copies
        ''' each field's slice of strDataRecord into the engine, date-style fields through
        ''' EE_UpdateField. g_rpDataSet and NAACCRLayout are read with the same row index, so both
        ''' tables must list the same fields in the same order. Any failure shows a dialog and
        ''' throws, so success is the only case that returns a value, an empty string.
        ''' </summary>
        Private Function EditsLoadAllFields(ByRef strDataRecord As String, ByVal NAACCRLayout As DataTable) As String
            Dim EditsStr As String
            Dim EditsReturnCode As Integer
            Dim strFieldName As String

            Dim ConvFieldNum As Integer
            Dim iFieldStart, iFieldLen As Integer
            Dim EditSetRecHandle As Long
            Dim iInputRec, i As Integer
            Dim j As Short
            Dim strSubStr As String
            Dim ex As Exception
            Try
                ' A nonzero return code is thrown rather than returned, so RunEditsBatch receives
                ' it as an exception.
                EditsReturnCode = EE_SetRecord(EditSetRecHandle, 32)
                If EditsReturnCode <> 0 Then
                    Throw New Exception("Error in call to EditsLoadAllFields:EE_SetRecord")
                End If
                ' The option value 8 mirrors the SuppressInit bit that LoadConfigEx adds to
                ' ExeOption.
                If g_objEdSet.SuppressInit Then
                    iInputRec = 8
                Else
                    iInputRec = 0
                End If
                ' Applies the chosen option to the whole record layout before any per-field
                ' options are set.
                EditsReturnCode = EE_RecordLayoutOptions(m_strRecordLayout, iInputRec)
                If EditsReturnCode <> 0 Then
                    Throw New Exception("Error in call to EditsLoadAllFields:EE_RecordLayoutOptions: " & m_strRecordLayout)
                End If

                ' Refreshes FieldEditHandle so the handle check below uses handles from the
                ' current layout.
                EditsListRL(NAACCRLayout)
                i = 0
                ' j is a Short, so a layout with more than 32767 rows would overflow the counter.
                For j = 0 To g_rpDataSet.Rows.Count - 1
                    Dim s As String, d As String, p As String
                    ' Hidden fields and grid rows with a valid stored handle get option i, which
                    ' stays 0. Only positive return codes are treated as errors in both branches.
                    If g_rpDataSet.Rows(j).Item("FieldInvisible") = True Or g_rpDataSet.Rows(j).Item("FieldGridRow") > 0 Then 'Only get handles for fields which we are not going to load
                        If NAACCRLayout.Rows(j).Item("FieldEditHandle") >= 0 Then 'This is a valid EDITS field, but we still want to skip it
                            EditsReturnCode = EE_FieldOptions(CInt(NAACCRLayout.Rows(j).Item("FieldEditHandle")), i)
                            If EditsReturnCode > 0 Then
                                Throw New Exception("Call to EditsLoadAllFields:EE_FieldOptions returned error: " & NAACCRLayout.Rows(j).Item("FieldDescription"))
                            End If
                        End If
                    Else
                        s = CStr(NAACCRLayout.Rows(j).Item("FieldDescription"))
                        d = "S"
                        p = ""
                        ' Visible fields are looked up by their description instead of the stored
                        ' handle. A negative result means the engine has no such field, and no
                        ' option is set.
                        ConvFieldNum = EE_FieldHandle(s, d, p)
                        If ConvFieldNum >= 0 Then
                            EditsReturnCode = EE_FieldOptions(ConvFieldNum, iInputRec)
                            If EditsReturnCode > 0 Then
                                Throw New Exception("Call to EditsLoadAllFields:EE_FieldOptions returned error: " & NAACCRLayout.Rows(j).Item("FieldDescription"))
                            End If
                        End If
                    End If


                    ' FieldStart is 1-based, hence the minus one. For example, start 5 and length
                    ' 3 take characters 5 to 7, which is Substring(4, 3). A record too short for a
                    ' field makes Substring throw into the Catch.
                    iFieldStart = CInt(g_rpDataSet.Rows(j).Item("FieldStart"))
                    iFieldLen = CInt(g_rpDataSet.Rows(j).Item("FieldLength"))
                    strSubStr = strDataRecord.Substring(iFieldStart - 1, iFieldLen)
                    ' Concatenating "" turns a DBNull justify value into an empty string, so such
                    ' rows take the plain copy path. Fields justified "D" that the engine knows by
                    ' name are passed through EE_UpdateField with "D6". All others are written as
                    ' raw text at their start position and length.
                    If g_rpDataSet.Rows(j).Item("FieldJustify") & "" = "D" Then
                        strFieldName = CStr(g_rpDataSet.Rows(j).Item("FieldDescription"))
                        d = "S" : p = ""

                        ConvFieldNum = EE_FieldHandle(strFieldName, d, p)
                        If ConvFieldNum <> -1 Then
                            EditsReturnCode = EE_UpdateField(ConvFieldNum, strSubStr, "D6")
                        Else
                            EditsReturnCode = EE_UpdateRecordEx(EditSetRecHandle, strSubStr, iFieldStart, iFieldLen)
                        End If
                    Else
                        EditsReturnCode = EE_UpdateRecordEx(EditSetRecHandle, strSubStr, iFieldStart, iFieldLen)
                    End If
                Next
                ' The empty string is the success signal that RunEditsBatch checks.
                EditsStr = String.Empty
            Catch ex
                ' The caller sees a generic exception and the detail goes to the log.
                ' RunEditsBatch catches this and turns it into its returned text.
                MessageBox.Show(My.Resources.Resources.ContactSupportMsg, My.Resources.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                objLogger.Write("Problem found in EditsEngine.EditsLoadAllFields" & vbCrLf & ex.Message, True)
                Throw New Exception("Error in call to EditsLoadAllFields")
            End Try
            Return EditsStr
        End Function
        ''' <summary>
        ''' Checks one record and returns an empty string on success, or text naming the failed
        ''' step. errs and the three counters are filled only on success. The steps are: load
        ''' fields, clear flags, set and fill the evaluation record, and run the batch. Then for
        ''' each engine message it reads the edit's name, message text and the field number, name
        ''' and value of each involved field, and builds an EditError. iTraceLevel records the last
        ''' step reached so that an exception's log entry and returned text show where it happened.
        ''' </summary>
        Public Function RunEditsBatch(ByRef NewDataRecord As String, ByRef errs As Collection, ByRef iErrCount As Integer, ByRef iWarnCount As Integer, ByRef iMSGCount As Integer, ByVal NAACCRLayout As DataTable) As String
            Dim EditsReturnCode As Short
            Dim strEdName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(51)
            Dim strErrMsg As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
            Dim strErrType As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(2)
            Dim strErrFieldInfo As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
            Dim strPreviousError As String

            Dim NumMsgs, EditHandle, EditIndex, NumFields As Integer, NumErrors, NumEdits As Integer
            Dim NumEditErrors, NumEditSkips As Integer
            Dim i, j, iField As Short, k As Integer, l As Integer
            Dim iTraceLevel As Integer = 1,
            EditSetRecHandle As Long

            Dim FieldNum As Short
            Dim err As EditError
            Dim ErrorFields As Collection
            Dim ErrorField As ErrorField
            ' Counters are reset before any step, so an early error return leaves them at 0.
            iErrCount = 0
            iWarnCount = 0
            iMSGCount = 0

            Dim strErr As String
            Dim BatchReturnCode As Integer

            Try
                ' Field-level loading runs before the whole-record copy below.
                strErr = EditsLoadAllFields(NewDataRecord, NAACCRLayout)
                iTraceLevel = 2

                If strErr <> "" Then Return strErr

                ' Clears the engine flags left from the previous run.
                BatchReturnCode = EE_ClearAllFlags()
                If BatchReturnCode <> 0 Then Return "Error in call to RunEditsBatch:EE_ClearAllFlags"

                iTraceLevel = 3

                ' Set the Evaluation Record
                BatchReturnCode = EE_SetRecord(EditSetRecHandle, 32)
                If BatchReturnCode <> 0 Then Return "Error in call to RunEditsBatch:EE_SetRecord"

                iTraceLevel = 4

                ' Copy the Data Record to the Edits Evaluation Record
                BatchReturnCode = EE_UpdateRecord(EditSetRecHandle, NewDataRecord)
                If BatchReturnCode <> 0 Then Return "Error in call to RunEditsBatch:EE_UpdateRecords"

                iTraceLevel = 5

                ' Handle and option mask come from LoadConfigEx and LoadEditSet, so those must
                ' have run first.
                BatchReturnCode = EE_RunBatch(EdSet.Handle, EdSet.ExeOption, NumErrors)
                If BatchReturnCode <> 0 Then
                    Return "Error in call to RunEditsBatch:EE_RunBatch"
                End If

                iTraceLevel = 6

                ' Check Error Messages
                BatchReturnCode = EE_GetMessageCount(NumMsgs)
                If BatchReturnCode <> 0 Then
                    Return "Error in call to RunEditsBatch:EE_GetMessageCount"
                End If

                iTraceLevel = 7

                ' A fresh collection is used each run, so a collection handed out by an earlier
                ' run is not changed by this one.
                m_colErrors = Nothing ' To reset the collection
                m_colErrors = New Microsoft.VisualBasic.Collection
                ' Retrieve Errors....
                If NumMsgs <> 0 Then
                    ' Messages are numbered from 1. A count above 32767 would overflow the Short
                    ' cast.
                    For i = 1 To CShort(NumMsgs)
                        ' Maps message i to the edit that raised it. The message text, counts and
                        ' field details below are all looked up by that edit.
                        EditsReturnCode = EE_GetEditSetHandle(i, EditHandle, EditIndex)

                        If EditsReturnCode <> 0 Then
                            Return "Error in call to RunEditsBatch:EE_GetEditSetHandle"
                        End If
                        ' Get the description of the Edit associated with the error message.
                        EditsReturnCode = EE_GetEditName(EditHandle, EditIndex, strEdName.Value)
                        If EditsReturnCode <> 0 Then
                            Return "Error in call to RunEditsBatch:EE_GetEditName"
                        End If
                        ' Retrieve the type and content of the edit message associated with the edit.
                        EditsReturnCode = EE_GetMessageText(strErrType.Value, i, strErrMsg.Value, 255)
                        If EditsReturnCode <> 0 Then
                            Return "Error in call to RunEditsBatch:EE_GetMessageText"
                        End If

                        iTraceLevel = 8

                        ' The fixed-length buffers keep their padding, so nulls are trimmed before
                        ' the values are copied into the EditError.
                        strErrType.Value = TrimNulls(strErrType.Value)
                        strEdName.Value = TrimNulls(strEdName.Value)
                        strErrMsg.Value = TrimNulls(strErrMsg.Value)

                        ' Get error counts...
                        EditsReturnCode = CShort(EE_GetEditCounts(EditHandle, EditIndex, NumFields, NumEditErrors, NumEditSkips, NumEdits))
                        If EditsReturnCode <> 0 Then
                            Return "Error in call to RunEditsBatch:EE_GetEditCounts"
                        End If

                        iTraceLevel = 9

                        ' Collects one line per involved field in the form number, null character,
                        ' name, " = ", value, CRLF. For example, field 12 named Age with value 45
                        ' adds "12", a null, then "Age = 45" and CRLF. The unpacking loop further
                        ' down depends on exactly this layout.
                        strPreviousError = ""
                        For j = 1 To CShort(NumFields)
                            EditsReturnCode = EE_GetEditInfo(EditHandle, EditIndex, "%C" & CStr(j), strErrFieldInfo.Value, 255)
                            If EditsReturnCode <> 0 Then
                                Return "Error in call to RunEditsBatch:EE_GetEditInfo"
                            End If

                            iTraceLevel = 10

                            ' The first character of the %C reply is dropped and the rest is read
                            ' with Val. For example, a reply whose text after that character is
                            ' 105 gives column 105, which StrtToFieldNum turns into a field
                            ' number; -1 means no field matches and the run ends with an error
                            ' text.
                            FieldNum = StrtToFieldNum(CShort(Val(TrimNulls(strErrFieldInfo.Value).Substring(1))))
                            If FieldNum = -1 Then
                                Return "Error in call to RunEditsBatch: could not find field at: " & CStr(CShort(Val(TrimNulls(strErrFieldInfo.Value).Substring(1))))
                            End If

                            iTraceLevel = 11

                            ' The null character ends the field number, and the unpacking loop
                            ' uses it to find where the number stops.
                            strPreviousError &= CStr(FieldNum) & vbNullChar


                            ' %F and %V for the same j add this field's name and value after the
                            ' number.
                            EditsReturnCode = EE_GetEditInfo(EditHandle, EditIndex, "%F" & CStr(j), strErrFieldInfo.Value, 255)
                            If EditsReturnCode <> 0 Then
                                Return "Error in call to RunEditsBatch:EE_GetEditInfo"
                            End If
                            strPreviousError = String.Format("{0}{1} = ", strPreviousError, TrimNulls(strErrFieldInfo.Value))

                            iTraceLevel = 12

                            EditsReturnCode = EE_GetEditInfo(EditHandle, EditIndex, "%V" & CStr(j), strErrFieldInfo.Value, 255)

                            If EditsReturnCode <> 0 Then
                                Return "Error in call to RunEditsBatch:EE_GetEditInfo"
                            End If

                            strPreviousError &= TrimNulls(strErrFieldInfo.Value)

                            iTraceLevel = 13

                            strPreviousError &= vbCrLf

                        Next j
                        err = New EditError ' To group significant Edits information to be used in EditsError Form

                        iTraceLevel = 14

                        err.FieldCount = NumFields
                        err.ErrMsg = strErrMsg.Value
                        err.EditSetHnd = EditHandle
                        err.EditIndex = EditIndex
                        err.MsgType = strErrType.Value
                        err.EditName = strEdName.Value

                        iTraceLevel = 15

                        ' Engine types E, W and M become padded labels and are counted. Any other
                        ' type keeps its raw code and is not counted.
                        Select Case err.MsgType.Trim()
                            Case "E"
                                err.MsgType = "Error:   "
                                iErrCount += 1
                            Case "W"
                                err.MsgType = "Warning: "
                                iWarnCount += 1
                            Case "M"
                                err.MsgType = "Message: "
                                iMSGCount += 1
                            Case Else

                        End Select

                        iTraceLevel = 16

                        ' Unpacks strPreviousError one line at a time into ErrorField objects,
                        ' using the same count that built it.
                        ErrorFields = New Microsoft.VisualBasic.Collection
                        For iField = 1 To CShort(err.FieldCount)
                            ErrorField = New ErrorField
                            ' l is the null character after the number and k is the line's CRLF.
                            ' For "12", null, "Age = 45", CRLF: l = 2, k = 11, FieldNumber = 12,
                            ' and Description is Substring(3, 8) = "Age = 45". The remaining text
                            ' then starts at index 13. A field value containing a null or CRLF
                            ' would shift these positions.
                            l = strPreviousError.IndexOf(ControlChars.NullChar)

                            k = strPreviousError.IndexOf(vbCrLf)
                            ErrorField.FieldNumber = CInt(Val(strPreviousError.Substring(0, l)))
                            ErrorField.Description = strPreviousError.Substring(l + 1, k - l - 1)

                            strPreviousError = strPreviousError.Substring(k + vbCrLf.Length)
                            ErrorFields.Add(ErrorField)
                        Next

                        iTraceLevel = 17

                        err.Fields = ErrorFields
                        m_colErrors.Add(err)

                        iTraceLevel = 18
                    Next i
                End If

                ' Only a fully successful run reaches this, so errs is left unchanged after any
                ' error return.
                errs = m_colErrors

                RunEditsBatch = ""

            Catch ex As Exception
                objLogger.Write("Problem found in EditsEngine.RunEditsBatch" & vbCrLf & ex.Message, True)
                objLogger.Write(String.Format("{0}: RunEditsBatch: trace = {1}", ex.Message, iTraceLevel) & vbCrLf & ex.Message, True)
                ' Exceptions are not rethrown. The caller must check for non-empty returned text,
                ' which includes the trace level.
                Return String.Format("{0}: RunEditsBatch: trace = {1}", ex.Message, iTraceLevel)
            End Try
        End Function


        ''' <summary>
        ''' Frees and reloads the named edit set under the shared EdSet handle. It reads each edit's
        ''' name, field count, status, option and counts into a new Edit, then stores the resulting
        ''' collection in g_objEdSet.Edits and returns it. With no edits it returns Nothing and
        ''' leaves g_objEdSet.Edits as it was.
        ''' </summary>
        Public Function LoadEditSet(ByRef objEdSet As EditSet) As Collection
            'Calls:         A.EE_FreeEditSet    - Removes the edit set from the EDITS file.
            Dim EditsReturnCode As Short
            Dim i, ExceptionCount, EditOption, iErrCnt, iWarnCnt, iSkipCnt As Integer
            Dim iNumFields, iStatus As Integer
            Dim strName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(51)
            Dim NewEditsCol As New Microsoft.VisualBasic.Collection
            Dim NewEdit As Edit
            Dim TransReturn As Long


            Try

                ' Initialize EDIT object's properties
                EdSet.Handle = objEdSet.handle
                EdSet.EditSetName = objEdSet.EditSetName

                ' To refresh - Free Edit set because we run each time under different options
                TransReturn = EE_FreeEditSet(EdSet.Handle)
                ' The set is freed first and then loaded again, so options from an earlier run do
                ' not carry over.
                TransReturn = EE_LoadEditSet(EdSet.Handle, EdSet.EditSetName, ExceptionCount, 1)
                ' i is reused here to receive the last run option before the loop takes it over.
                EditsReturnCode = CShort(EE_GetEditSetInfo(EdSet.Handle, EdSet.EditSetName, EdSet.NumEdits, i, EdSet.LocalNum))
                EdSet.LastRunOption = CShort(i)
                ' LoadConfigEx reads Count on the result, so returning Nothing here makes it fail.
                If EdSet.NumEdits < 1 Then
                    Return Nothing ' There are no edits in this edit set
                End If

                ' Engine edit indices are zero-based while the Collection is 1-based. The edit at
                ' index 0 becomes Edits(1) and keeps EditIndex 0 for later engine calls.
                For i = 0 To EdSet.NumEdits - 1
                    NewEdit = New Edit ' To group significant edit information to be added to the edits collection

                    With NewEdit
                        EditsReturnCode = CShort(EE_GetEditInfoEx(EdSet.Handle, i, _
                                                            strName.Value, iNumFields, iStatus, _
                                                            EditOption, iErrCnt, iWarnCnt, iSkipCnt))
                        .NumFields = iNumFields
                        .status = iStatus
                        .EditOption = EditOption
                        .Errors = iErrCnt
                        .Warnings = iWarnCnt
                        .Skips = iSkipCnt
                        .EditName = TrimNulls(strName.Value)
                        .EditIndex = i
                        ' Keeps the option as loaded, so later code can compare it with the
                        ' changed EditOption.
                        .EditOldOption = .EditOption

                    End With

                    ' Add a new edit to the collection of edits info for the classs edit set object
                    NewEditsCol.Add(NewEdit)
                Next i
                ' Replaces the shared edits collection that LoadConfigEx and its exception loop
                ' work on.
                g_objEdSet.Edits = NewEditsCol

                ' Update the class edit set object with the collection of edits
                Return NewEditsCol
                ' Return the collection of edits info

            Catch ex As Exception
                objLogger.Write("Problem found in EditsEngine.RunEditsBatch" & vbCrLf & ex.Message, True)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Calls EE_Exit to end the engine session opened in Initialize.
        ''' </summary>
        Public Sub Unload()
            EE_Exit()
        End Sub

    End Class
End Namespace
