' Shared helpers for the abstracting screens. They open the hematopoietic database file, build
' empty DataTable layouts for entry, value and audit printouts, and fill list controls with
' display types and section headings. They also flag blank critical fields, import fixed-length
' abstract files one record at a time, check an XML abstract file's version and record count
' before import, load the NAACCR dictionaries, and put back saved hospital records. The
' module-level objDT and lRecLen are used by the fixed-length import; other methods write shared
' globals such as dtDerivedField, dtDisplay and g_sMissingCritical, which other code then reads.
Imports System.Drawing.Printing
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.Digestive_Biliary
Imports AbstractPlus.Logger
Imports AbstractPlus.Neoadjuvant
Imports Stimulsoft.Report
Imports System.Xml
Imports System.IO
Imports AbstractPlus.XMLAbstract
Imports System.IO.Compression
Imports AbstractPlus.Utility

Partial Module General
    ''' <summary>
    ''' Dictionary table for the record being imported. The same rows are reused for every record,
    ''' and each record overwrites their FieldValue column before it is saved.
    ''' </summary>
    Dim objDT As DataTable
    ''' <summary>
    ''' Read once, when the module is first used; the import buffer is sized from this value.
    ''' </summary>
    Private lRecLen As Integer = objApp.RecordLength

    ''' <summary>
    ''' Opens the database file with the program the shell associates with its extension, since
    ''' Process.Start is given the data file itself. If the file is not there, the user is asked to
    ''' locate it, and one more check is made.
    ''' </summary>
    Public Sub Load_SEER_Heme_DB()

        Dim dbFullName As String
        Try
            dbFullName = String.Format("{0}\{1}", objAppConfig.HematopoieticDataBasePath, My.Resources.SEERHemeDBFileName)
            Dim iFoundNameLength As Integer
            ' Dir$ returns an empty string when no file matches, so a length of zero means the
            ' file is missing.
            iFoundNameLength = Dir$(dbFullName).Length
            'check to see if file failed to copy for some reason
            If iFoundNameLength > 0 Then
                Process.Start(dbFullName)
            Else
                LocateHemeDB.ShowDialog()
                ' The path is read again from the configuration after the dialog closes, so a
                ' location stored there during the dialog is used. If the file is still missing,
                ' only an information message is shown and nothing is opened.
                dbFullName = String.Format("{0}\{1}", objAppConfig.HematopoieticDataBasePath, My.Resources.SEERHemeDBFileName)
                iFoundNameLength = Dir$(dbFullName).Length
                If iFoundNameLength > 0 Then
                    Process.Start(dbFullName)
                Else
                    MessageBox.Show(My.Resources.SEERHemeInstallMsg, My.Resources.SEERHemeInstallTitle,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Log.Write("Problem occurred in General.Load_SEER_Heme_DB", ex.Message, True)
            Throw ex
        End Try


    End Sub
    ''' <summary>
    ''' Returns an empty schema with no rows. Every column is a String column because no type is
    ''' given. The columns are added in a different order from their declarations (name, minor,
    ''' major, percents, section, field order, section order), which matters to any code that reads
    ''' them by position.
    ''' </summary>
    Public Function BuildAuditPrintDataQualityCountTable() As DataTable
        Dim objTable As New DataTable("AuditDataQualityPrt")
        Dim dColFieldName As New DataColumn("FieldName")
        Dim dColFieldOrder As New DataColumn("FieldOrder")
        Dim dColFieldSection As New DataColumn("Section")
        Dim dColFieldSectionOrder As New DataColumn("SectionOrder")
        Dim dColMajor As New DataColumn("MajorCount")
        Dim dColMinor As New DataColumn("MinorCount")
        Dim dColPerCents As New DataColumn("Percents")

        Try
            objTable.TableName = "AuditDataQualityPrt"

            'add this column with data value to print label
            With objTable
                .Columns.Add(dColFieldName)
                .Columns.Add(dColMinor)
                .Columns.Add(dColMajor)
                .Columns.Add(dColPerCents)
                .Columns.Add(dColFieldSection)
                .Columns.Add(dColFieldOrder)
                .Columns.Add(dColFieldSectionOrder)
            End With

            Return objTable

        Catch ex As Exception
            Log.Write("Problem occurred in General.BuildAuditPrintDataQualityCountTable", ex.Message, True)
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Rebuilds the shared dtDerivedField from the master database. It expands each comma-separated
    ''' Derived_Fields list into one row per field, tagged with that row's Derived_Type.
    ''' </summary>
    Public Sub LoadDeriveField()
        Dim dt As New DataTable
        Try

            dtDerivedField.Rows.Clear()
            ' Columns are cleared as well as rows, so calling this again does not fail when the
            ' same column names are added a second time.
            dtDerivedField.Columns.Clear()
            dtDerivedField.Columns.Add("DerivedType")
            dtDerivedField.Columns.Add("DerivedFields")
            dt = objDatamanager.GetDerivedField(dbConnection.Master)

            For Each dr As DataRow In dt.Rows
                Dim sFieldsName = CType(dr("Derived_Fields"), String)
                Dim sFieldType As String = CType(dr("Derived_Type"), String)
                ' RemoveEmptyEntries drops blank items but nothing is trimmed. For example, type
                ' "T" with "F1,,F2, F3" gives the rows (T,F1), (T,F2) and (T, F3), the last one
                ' keeping its leading space. A DBNull in either column makes the CType conversion
                ' throw, and that exception is logged and rethrown.
                Dim sFields As String() = sFieldsName.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To UBound(sFields)
                    dtDerivedField.Rows.Add(New Object() {sFieldType, sFields(i)})
                Next
            Next


        Catch ex As Exception
            Log.Write("Problem occurred in General.LoadDeriveField", ex.Message, True)
            Throw ex

        Finally

        End Try


    End Sub


    ''' <summary>
    ''' For SEER, load tere types that applies to selected site on the Display type combo box
    ''' </summary>
    ''' <param name="cbo"></param>
    ''' <remarks></remarks>
    Public Sub PopulateDisplayTypes(ByRef cbo As ComboBox,
                                    ByVal lDisplayType As Long,
                                    ByVal cn As OleDbConnection,
                                    Optional ByVal bIncludeAll As Boolean = False,
                                    Optional ByVal iDisplayID As Integer = 0)
        Dim oItem As ListItem
        Dim dr As DataRow
        Dim lRegistryId As Long

        Try

            ' Replaces the shared dtDisplay with the display types for the given type. When
            ' lDisplayType is 2 and a display ID above zero is given, only the row with that ID is
            ' added. For example, type 2 with ID 5 yields at most one item, and none if no row has
            ' ID 5. Otherwise every row is added. Each ListItem shows displayname and carries
            ' displayid as its value.
            dtDisplay = objDisplayHandler.GetDisplayTypes(lDisplayType, bIncludeAll)
            With cbo
                .Items.Clear()
                For Each dr In dtDisplay.Rows
                    If lDisplayType = 2& And iDisplayID > 0 Then
                        If dr("displayid") = iDisplayID Then
                            oItem = New ListItem
                            oItem.Text = dr("displayname")
                            oItem.Value = dr("displayid")
                            .Items.Add(oItem)
                        End If
                    Else
                        oItem = New ListItem
                        oItem.Text = dr("displayname")
                        oItem.Value = dr("displayid")
                        .Items.Add(oItem)

                    End If
                Next
                ' No item is left selected, so the caller must choose one or wait for the user to
                ' pick.
                .SelectedIndex = -1
                .Refresh()
            End With
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in General.PopulateDisplayTypes", ex.Message, True)
            Throw ex

        End Try


    End Sub
    ''' <summary>
    ''' ListBox counterpart of the ComboBox overload, with the same filtering and the same handling
    ''' of the shared dtDisplay.
    ''' </summary>
    Public Sub PopulateDisplayTypes(ByRef lst As ListBox,
                                    ByVal lDisplayType As Long,
                                    ByVal cn As OleDbConnection,
                                    Optional ByVal bIncludeAll As Boolean = False,
                                     Optional ByVal iDisplayID As Integer = 0)
        Dim oItem As ListItem
        Dim dr As DataRow
        Dim lRegistryId As Long

        Try
            dtDisplay = objDisplayHandler.GetDisplayTypes(lDisplayType, bIncludeAll)
            With lst
                .Items.Clear()
                For Each dr In dtDisplay.Rows
                    'when SEER Heme and when call by abstraction, only need the display that entry self is saved with
                    If lDisplayType = 2& And iDisplayID > 0 Then
                        If dr("displayid") = iDisplayID Then
                            oItem = New ListItem
                            oItem.Text = dr("displayname")
                            oItem.Value = dr("displayid")
                            .Items.Add(oItem)
                        End If
                    Else
                        oItem = New ListItem
                        oItem.Text = dr("displayname")
                        oItem.Value = dr("displayid")
                        .Items.Add(oItem)

                    End If
                Next
                .SelectedIndex = -1
                .Refresh()
            End With

        Catch ex As Exception
            Log.Write("Problem occurred in PopulateDisplayTypes", ex.Message, True)
            Throw ex

        End Try


    End Sub

    ''' <summary>
    ''' Fills the list with the distinct section names for a display, using each name as both the
    ''' text and the value of its item. Sections come from the first table of the returned DataSet.
    ''' </summary>
    Public Sub PopulateSectionHeadings(ByRef lst As ListBox, ByVal iDisplayID As Integer)
        Dim oItem As ListItem
        Dim dr As DataRow
        Dim dt As DataTable
        Dim lRegistryId As Long

        Try
            Dim dbConn As OleDbConnection
            If g_bAudit = True Or g_bCaseFind = True Then
                dbConn = GlobalVariables.dbConnection.Audit
            Else
                dbConn = GlobalVariables.dbConnection.Custom
            End If
            dt = objLookupHandler.GetDistinctSections(iDisplayID).Tables(0)
            With lst
                .Items.Clear()
                For Each dr In dt.Rows
                    oItem = New ListItem
                    oItem.Text = dr("sectionname")
                    oItem.Value = dr("sectionname")
                    .Items.Add(oItem)
                Next
                .SelectedIndex = -1
                .Refresh()
            End With
        Catch ex As Exception
            Log.Write("Problem occurred in General.PopulateSectionHeadings", ex.Message, True)
            Throw ex
        End Try


    End Sub

    'COGCCR-537 - Close the forms after importing
    Public Sub CloseOpenForms()
        ' Each form is closed only if it is visible. DoEvents lets the pending close messages be
        ' handled before the caller goes on.
        If GridLookup.Visible Then
            GridLookup.Close()
        End If
        If DocQuery.Visible Then
            DocQuery.Close()
        End If
        If CSLookup.Visible Then
            CSLookup.Close()
        End If
        If DisplayEditErrors.Visible Then
            DisplayEditErrors.Close()
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' check for missing data in criticl fields when savinf entry screen. Only providing warning
    ''' </summary>
    ''' <param name="objAbstracts"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckCriticalFields(ByVal objAbstracts As DataTable) As Boolean
        ' Gathers the descriptions of critical fields left blank into g_sMissingCritical and
        ' returns True in every case, so callers must read the array to learn the result.
        Dim dr As DataRow
        Dim lRequired As Long

        'always blank out arrays by redim to clear out from the last case
        ReDim g_sMissingCritical(0)
        Dim iCount As Integer

        For Each dr In objAbstracts.Rows
            'check to see if field is critical and value is empty from the save table
            If dr("FieldCritical") & String.Empty = "1" And String.IsNullOrEmpty(dr("FieldValue").ToString) Then
                'set flag to indicate a problem was found, next case
                iCount = iCount + 1
                ' Slot 0 is never filled, so entries start at index 1 and UBound equals the number
                ' of missing fields. For example, two blank critical fields give an array of
                ' length 3, with descriptions at indices 1 and 2. A DBNull FieldValue becomes an
                ' empty string through ToString, so it counts as missing.
                ReDim Preserve g_sMissingCritical(iCount)
                g_sMissingCritical(iCount) = dr("FieldDescription")
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' DatatTable to hold field values for save
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BuildValueTable() As DataTable
        ' Two-column layout of String columns, Label and Value.
        Dim objTable As New DataTable("Values")
        Dim dColFile As New DataColumn("Label")
        Dim dColValue As New DataColumn("Value")

        objTable.TableName = "Values"

        'add this column with data value to print label
        objTable.Columns.Add(dColFile)
        objTable.Columns.Add(dColValue)

        Return objTable

    End Function

    ''' <summary>
    ''' Empty print layout with eight String columns, in the order rows are expected to supply them.
    ''' </summary>
    Public Function BuildPrintEntryTable() As DataTable
        Dim objTable As New DataTable("PrtFile")
        Dim dColAbsRefId As New DataColumn("AbsRefID")
        Dim dColLabel As New DataColumn("Label")
        Dim dColName As New DataColumn("Name")
        Dim dColnum As New DataColumn("num")
        Dim dColRepHosp As New DataColumn("RepHosp")
        Dim dColSection As New DataColumn("Section")
        Dim dColValue As New DataColumn("Value")
        Dim dColSeq As New DataColumn("seq")


        objTable.TableName = "PrtFile"

        'add this column with data value to print label
        objTable.Columns.Add(dColAbsRefId)
        objTable.Columns.Add(dColLabel)
        objTable.Columns.Add(dColName)
        objTable.Columns.Add(dColnum)
        objTable.Columns.Add(dColRepHosp)
        objTable.Columns.Add(dColSection)
        objTable.Columns.Add(dColValue)
        objTable.Columns.Add(dColSeq)

        Return objTable

    End Function

    ''' <summary>
    ''' Starts with the same eight columns as BuildPrintEntryTable, in the same order. It then adds
    ''' ten audit columns: flag, error, comments, classification, discrepancy, type, SSN, MRN and
    ''' auditor.
    ''' </summary>
    Public Function BuildAuditPrintEntryTable() As DataTable
        Dim objTable As New DataTable("AuditPrtFile")
        Dim dColAbsRefId As New DataColumn("AbsRefID")
        Dim dColLabel As New DataColumn("Label")
        Dim dColName As New DataColumn("Name")
        Dim dColnum As New DataColumn("num")
        Dim dColRepHosp As New DataColumn("RepHosp")
        Dim dColSection As New DataColumn("Section")
        Dim dColValue As New DataColumn("Value")
        Dim dColSeq As New DataColumn("seq")
        Dim dColFlag As New DataColumn("Audit")
        Dim dColError As New DataColumn("Error")
        Dim dColComment As New DataColumn("AuditComment")
        Dim dColClass As New DataColumn("Classification")
        Dim dColDisc As New DataColumn("Discrepancy")
        Dim dColType As New DataColumn("Type")
        Dim dColReconcile As New DataColumn("ReconcileComment")
        Dim dColSSN As New DataColumn("SSN")
        Dim dColMRN As New DataColumn("MRN")
        Dim dColAuditor As New DataColumn("Auditor")

        objTable.TableName = "AuditPrtFile"

        'add this column with data value to print label
        objTable.Columns.Add(dColAbsRefId)
        objTable.Columns.Add(dColLabel)
        objTable.Columns.Add(dColName)
        objTable.Columns.Add(dColnum)
        objTable.Columns.Add(dColRepHosp)
        objTable.Columns.Add(dColSection)
        objTable.Columns.Add(dColValue)
        objTable.Columns.Add(dColSeq)
        objTable.Columns.Add(dColFlag)
        objTable.Columns.Add(dColError)
        objTable.Columns.Add(dColComment)
        objTable.Columns.Add(dColClass)
        objTable.Columns.Add(dColDisc)
        objTable.Columns.Add(dColType)
        objTable.Columns.Add(dColReconcile)
        objTable.Columns.Add(dColSSN)
        objTable.Columns.Add(dColMRN)
        objTable.Columns.Add(dColAuditor)

        Return objTable


    End Function

    ''' <summary>
    ''' Reads a fixed-length abstract file record by record. For each record it cuts out every field
    ''' by its dictionary start and length, writes the values into objDT, and saves the record
    ''' through the audit or the regular import path. Labels and the progress bar are updated as it
    ''' goes. Any exception ends the import, which is logged and shown to the user but not rethrown,
    ''' and the status bar and cursor are restored in both cases.
    ''' </summary>
    Public Sub ImportAbstracts(ByRef bAuditImport As Boolean,
                               ByRef txtFilename As String,
                               ByRef lblAbstractNo As Label,
                               ByRef lblTotalImported As Label,
                               ByRef lblTotal As Label,
                               Optional ByRef iStat As Integer = 0,
                               Optional ByRef bOffLoad As Boolean = False,
                               Optional ByVal sLogFileName As String = Nothing)


        Dim fsInput As FileStream
        Dim infile As StreamReader = Nothing
        ' The buffer holds exactly one record of lRecLen characters. Records are taken back to
        ' back with nothing skipped between them, so any line break after each record must be
        ' counted inside that length.
        Dim cBuffer() As Char = Space(lRecLen)
        Dim lRecordCount As Integer
        Dim lTotalRead As Long
        Dim sAbstract, sValue As String
        Dim drAbstract As DataRow
        Dim lAbsRecno As Integer
        Dim lTotalImported As Integer
        Dim lLabelValue As Integer
        Dim sExceptionLine = String.Empty


        Try
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .ProgressBar.Value = 0
                .ProgressBar.Visible = True
                .tsStatus.Text = My.Resources.StatusLabelImportAbs
                lblAbstractNo.Text = 0
                lblTotalImported.Text = 0
                ' Lets the reset labels and progress bar repaint before the dictionary is loaded
                ' and the file is read.
                Application.DoEvents()

                'get the empty dictionary
                objDT = objNAACCRDict.GetDictionary(objApp.DictionaryTable, g_lDisplayID, GlobalVariables.dbConnection.Custom, g_UserInfo.Initials, False)

                'now open the file, get the record length and put the data in the dict table
                infile = File.OpenText(txtFilename)

                'do until all abstracts are read
                While infile.Peek() > 0
                    'now read the right amount to get abstract #1.
                    'this will need to loop until the total file is read
                    'Get record length from app table.

                    'read in N characters
                    ' A tail shorter than a record (such as a last line break) ends the read; a
                    ' last record without its line break is still read.
                    If infile.ReadBlock(cBuffer, 0, lRecLen) < objApp.RecordLength Then
                        Exit While
                    End If
                    ' A full block was read, so every character of the buffer belongs to this
                    ' record.
                    sAbstract = New String(cBuffer)

                    'Pick up the data from the file and put in the dict table
                    For Each drAbstract In objDT.Rows
                        ' Set before each field so the catch block can report the last field
                        ' reached.
                        sExceptionLine = "Start position for Field Name: " + drAbstract("FieldName").ToString + " is empty"
                        ' A field with no start position is logged and skipped, and its row keeps
                        ' whatever FieldValue it held from the previous record.
                        If drAbstract("FieldStart").ToString.Trim.Length = 0 Then
                            Logger.Log.Write(sExceptionLine, True, False)
                            Continue For
                        End If


                        ' FieldStart is 1-based. For example, start 10 and length 3 give
                        ' Substring(9, 3), which is characters 10 to 12, trimmed. A field that
                        ' runs past the end of the record throws, and that stops the whole import.
                        sValue = sAbstract.Substring(CType(drAbstract("FieldStart"), Integer) - 1, CType(drAbstract("FieldLength"), Integer)).Trim

                        'added to filter special characters from init record file -- 01/21/2010
                        If Not IsDBNull(drAbstract("FieldPromptType")) AndAlso drAbstract("FieldPromptType") = "X" Then

                            sValue = ReplaceSpecialCharWithSpace(sValue)

                        End If

                        ' The record number used by the audit save comes from AbsRefID. A blank or
                        ' non-numeric value becomes 0, and "0042" becomes 42.
                        If drAbstract("FieldName") = "AbsRefID" Then
                            If String.IsNullOrEmpty(sValue) Then
                                lAbsRecno = 0
                            ElseIf Not IsNumeric(sValue) Then
                                lAbsRecno = 0
                            Else
                                lAbsRecno = sValue
                            End If
                        End If

                        drAbstract.Item("FieldValue") = sValue.ToString

                    Next

                    'write this abstract to the save table with status from menu pick import
                    Dim saveResult As Boolean
                    If bAuditImport Then
                        ' In the audit path, only the dictionary table and the record number are
                        ' passed to the save.
                        saveResult = objDBManager.SaveImportedAuditAbstract(objDT, lAbsRecno)

                        If saveResult = True Then
                            lTotalImported = lTotalImported + 1
                            lblTotalImported.Text = lTotalImported

                        End If
                    Else
                        ' In the regular path, the status chosen for the import and the off-load
                        ' flag are passed on. The counter below counts only records whose save
                        ' returned True, while lLabelValue counts every record read.
                        saveResult = objDBManager.SaveImportedAbstract(objDT, iStat, -1, bOffLoad)

                        If saveResult Then
                            lTotalImported = lTotalImported + 1
                            lblTotalImported.Text = lTotalImported
                        End If
                    End If

                    lLabelValue = lLabelValue + 1
                    lblAbstractNo.Text = lLabelValue
                    ' The percentage is taken before lRecordCount is raised, so it shows the
                    ' records finished before this one. For example, with a total of 200 and 50
                    ' records done, (50 / 200) * 100 \ 1 gives 25.
                    AbstractPlus.AbstractPlusMDI.ProgressBar.Value = (lRecordCount / CDbl(lblTotal.Text)) * 100 \ 1
                    lRecordCount = lRecordCount + 1
                    Application.DoEvents()

                End While

                ' Only regular imports are written to the import log. The log gets the expected
                ' total from lblTotal and the number of records actually saved.
                If Not bAuditImport Then
                    'update the import log table with output messages
                    ' The file the user chose is logged (sLogFileName where the records were
                    ' read from a file converted out of it).
                    objDBManager.AddImportLog(CType(lblTotal.Text, Integer), lTotalImported, g_UserInfo.Initials, If(sLogFileName, txtFilename))
                End If

            End With

        Catch ex As Exception
            'Log error and display error message
            Log.Write("Problem occurred in ImportAbstracts " & vbCrLf & sExceptionLine & vbCrLf & ex.Message, True, False)
            ' Shown instead of rethrowing, so the caller carries on after a failed import, with
            ' the records saved so far kept.
            MessageBox.Show(String.Format("{0} {1}", My.Resources.ImportFileOpenError, ex.Message), My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If Not infile Is Nothing Then
                'close the file
                infile.Close()

            End If

        End Try

        ' Runs after both success and failure, because the Catch block does not rethrow.
        With AbstractPlus.AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelImportDone
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default

        End With
    End Sub
    ''' <summary>
    ''' Inspects an XML abstract file before import. It validates the file, reads its record type,
    ''' NAACCR version and tumor count into the labels, and sets bPreVersion by comparing the
    ''' version with the current and previous versions the application supports. It returns False
    ''' when the version is unsupported, the dictionaries fail to load, or any exception occurs, and
    ''' True otherwise.
    ''' </summary>
    Public Function GetXMLAbstractDetail(ByRef txtImportFile As String,
                                          ByRef lblCrLf As Label, ByRef lblTotalImported As Label, ByRef lblTotal As Label,
                                          ByRef lblVersion As Label, ByRef lblNAACCR As Label, ByRef lblRegistryType As String,
                                          ByRef bPreVersion As Boolean) As Boolean

        Dim fsInput As FileStream
        Dim infile As StreamReader = Nothing
        Dim lTotal As Long
        Dim sVersion As String = String.Empty
        Dim sNAACCR As String = String.Empty
        Dim iTotalTumorAbstract As Integer
        Dim bValidateXML As Boolean

        Dim _XMLAbstract = New AbstractPlus.Common.AbstractFile

        Try

            Dim sError As String = ""
            ' The schema is looked for under the process's current working directory, which can
            ' differ from the application's folder.
            Dim sXmlSchemaPath = System.IO.Path.Combine(System.Environment.CurrentDirectory, "Data_Dictionary", "naaccr-data-schema.xsd")
            bValidateXML = XMLFile.IsValidXMLAbstract(txtImportFile, sXmlSchemaPath, sError)

            'validate the XML file for record version and record type to continue to convert XML into a Flat AbstrctPlus format for import
            IsValidXMLAbstract(txtImportFile, _XMLAbstract)

            sNAACCR = _XMLAbstract.RecordType
            sVersion = _XMLAbstract.NAACCRVersion
            iTotalTumorAbstract = _XMLAbstract.TotalTumorAbstract

            'display data (options to cancel in the import screen)
            lblVersion.text = sVersion
            lblNAACCR.text = sNAACCR
            lblTotal.text = iTotalTumorAbstract

            ' The current version must match exactly, while the previous-version check below trims
            ' the file's version first.
            If objApp.RecordVersion = sVersion Then
                bPreVersion = False

                'We are importing one the current version
                Dim _v210Dictionary As XMLExchangePlus.NAACCRDictionary = New XMLExchangePlus.NAACCRDictionary
                Dim _baseDictionary As XMLExchangePlus.NAACCRDictionary = New XMLExchangePlus.NAACCRDictionary
                Dim _northConverter As nconv21.NorthCon21 = New nconv21.NorthCon21
                'Load both V210 dictionary and lower version dictionay into memory
                If NAACCRDictionary.InitializeDictionary(_v210Dictionary, _baseDictionary, _northConverter) = False Then
                    MessageBox.Show("Failed to initilize Dictionaries")
                    Return False
                End If

                LoadDictionary(_baseDictionary)
                Dim variabel As Long
                Dim _xmlToFlat = New XMLExchangePlus.XmlToFlatConverter(_baseDictionary, txtImportFile)
                ' For the current version, the count comes from the flat converter and replaces
                ' the tumor count read from the file's header. For the previous version, the
                ' header count is kept.
                iTotalTumorAbstract = _xmlToFlat.GetRecordsCount(txtImportFile)
                variabel = iTotalTumorAbstract

            ElseIf (objApp.PrevNAACCRVersion = sVersion.Trim) Then
                'importing a previous version
                bPreVersion = True

            Else
                'Not support prior version
                bPreVersion = False
                ' Any version that is neither the current nor the previous one is rejected here,
                ' and the method returns False.
                MessageBox.Show("Cannot import this version of Abstracts:" & System.Environment.NewLine & "Abstracts with NAACCR V180 in XML format is not supported.", My.Resources.ImportTitle,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                Return False
            End If

            lblVersion.text = sVersion
            lblNAACCR.text = sNAACCR
            ' Reset so the import screen starts from zero saved records.
            lblTotalImported.text = 0

            lblTotal.text = iTotalTumorAbstract

            If Not infile Is Nothing Then
                'close the file
                infile.Close()

            End If

            Return True

        Catch ex As Exception
            Log.Write("AbstractPlus\General.ImportXMLFile", ex.Message, True)
            MessageBox.Show(String.Format("{0} {1}", My.Resources.ImportFileOpenError, ex.Message), My.Resources.ImportTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)

            Return False


        Finally

        End Try

    End Function

    ''' <summary>
    ''' Loads the current base dictionary together with the user dictionary file and the
    ''' RegistryPlus dictionary file. It then marks every entry in _dictionaryItems as Selected and
    ''' returns True, and any exception is rethrown to the caller.
    ''' </summary>
    Public Function LoadDictionary(ByRef dictionaryV210 As XMLExchangePlus.NAACCRDictionary) As Boolean

        Try
            Dim dictionaryBase As XMLExchangePlus.NAACCRDictionary = dictionaryV210
            Dim dictionaryFiles(1) As String

            dictionaryFiles(0) = NAACCRDictionary.UserDictCurrentFilename
            dictionaryFiles(1) = NAACCRDictionary.RegistryPlusDictionaryFilename
            ' The extra files are passed as an array whose order follows the assignments above:
            ' user dictionary first, then the RegistryPlus dictionary.
            dictionaryBase.LoadDictionary(NAACCRDictionary.BaseDictCurrentFilename, True, dictionaryFiles)

            'set dictionary items to be able to save.
            For Each naaccrItem As KeyValuePair(Of String, XMLExchangePlus.NAACCRItem) In dictionaryBase._dictionaryItems
                naaccrItem.Value.Selected = True
            Next

            Return True


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Puts back the facilities read by ReadHospitalRecords before a purge, when the save or
    ''' replacing import that followed it failed partway.
    ''' </summary>
    Public Sub RestoreHospitalRecords(ByVal dtStored As DataTable)
        ' Every current hospital record is deleted before the stored rows are saved again. There
        ' is no catch here, so a failure partway leaves only the rows saved so far, and the
        ' exception goes to the caller.
        objDBManager.DeleteHospitalRecords()
        ' Code and hospital name are read by position, columns 0 and 1, and the rest by name, so
        ' dtStored must keep that column order. For example, a name O'Neil is passed on as
        ' O''Neil.
        For Each dr As DataRow In dtStored.Rows
            ' SaveFacilityRecord takes the names with their quotes doubled, as the screens pass them.
            objDBManager.SaveFacilityRecord(New Entities.Hospitals With {.Code = dr(0).ToString, .HospitalName = dr(1).ToString.Replace("'", "''"), .ContactName = dr("ContactName").ToString.Replace("'", "''"), .Phone = dr("Phone").ToString, .NPICode = dr("NPICode").ToString})
        Next
    End Sub

End Module
