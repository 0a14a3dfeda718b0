Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AbstractPlus.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property about() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("about", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter abstract IDs as whole numbers, for example 1 to 250. Leave the range empty to select every abstract..
        '''</summary>
        Friend ReadOnly Property AbsIDFormatInfo() As String
            Get
                Return ResourceManager.GetString("AbsIDFormatInfo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abstract number: .
        '''</summary>
        Friend ReadOnly Property AbstractNumber() As String
            Get
                Return ResourceManager.GetString("AbstractNumber", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  abstracts found.
        '''</summary>
        Friend ReadOnly Property AbstractsFound() As String
            Get
                Return ResourceManager.GetString("AbstractsFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to abstracts selected.
        '''</summary>
        Friend ReadOnly Property AbstractsSelected() As String
            Get
                Return ResourceManager.GetString("AbstractsSelected", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property accept() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("accept", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This field is already part of the project and cannot be added again..
        '''</summary>
        Friend ReadOnly Property AddProjectFieldError() As String
            Get
                Return ResourceManager.GetString("AddProjectFieldError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Change Administrator Password.
        '''</summary>
        Friend ReadOnly Property AdminPasswordChg() As String
            Get
                Return ResourceManager.GetString("AdminPasswordChg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The projects could not be loaded. .
        '''</summary>
        Friend ReadOnly Property AppProjectsErrorLoad() As String
            Get
                Return ResourceManager.GetString("AppProjectsErrorLoad", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The section headings could not be loaded. .
        '''</summary>
        Friend ReadOnly Property AppSectionsErrorLoad() As String
            Get
                Return ResourceManager.GetString("AppSectionsErrorLoad", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property arrow_down() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_down", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property arrow_left() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_left", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property arrow_right() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_right", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property arrow_up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_up", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The audit database could not be found. Select another file..
        '''</summary>
        Friend ReadOnly Property AuditDBNotFound() As String
            Get
                Return ResourceManager.GetString("AuditDBNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Change Auditor Password.
        '''</summary>
        Friend ReadOnly Property AuditorPasswordChg() As String
            Get
                Return ResourceManager.GetString("AuditorPasswordChg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AUDIT.
        '''</summary>
        Friend ReadOnly Property AuditSectionName() As String
            Get
                Return ResourceManager.GetString("AuditSectionName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CASEFIND.
        '''</summary>
        Friend ReadOnly Property AuditTypeCase() As String
            Get
                Return ResourceManager.GetString("AuditTypeCase", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to REABSTRACT.
        '''</summary>
        Friend ReadOnly Property AuditTypeReabstract() As String
            Get
                Return ResourceManager.GetString("AuditTypeReabstract", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to RECODE.
        '''</summary>
        Friend ReadOnly Property AuditTypeRecode() As String
            Get
                Return ResourceManager.GetString("AuditTypeRecode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The audit database could not be backed up. The audit database was closed without a backup..
        '''</summary>
        Friend ReadOnly Property BackupAuditDBError() As String
            Get
                Return ResourceManager.GetString("BackupAuditDBError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit Database Backup.
        '''</summary>
        Friend ReadOnly Property BackupAuditDBErrorTitle() As String
            Get
                Return ResourceManager.GetString("BackupAuditDBErrorTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Back Up Database.
        '''</summary>
        Friend ReadOnly Property BackupDatabaseTitle() As String
            Get
                Return ResourceManager.GetString("BackupDatabaseTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to back up the database before you exit?.
        '''</summary>
        Friend ReadOnly Property BackupDB() As String
            Get
                Return ResourceManager.GetString("BackupDB", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to abstracts are complete.
        '''</summary>
        Friend ReadOnly Property BatchReCheckAbsComplete() As String
            Get
                Return ResourceManager.GetString("BatchReCheckAbsComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to abstracts are incomplete or held.
        '''</summary>
        Friend ReadOnly Property BatchReCheckAbsHeldComplete() As String
            Get
                Return ResourceManager.GetString("BatchReCheckAbsHeldComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The batch recheck of EDITS is complete..
        '''</summary>
        Friend ReadOnly Property BatchReCheckComplete() As String
            Get
                Return ResourceManager.GetString("BatchReCheckComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to abstracts were checked in total.
        '''</summary>
        Friend ReadOnly Property BatchReCheckCompleteTotal() As String
            Get
                Return ResourceManager.GetString("BatchReCheckCompleteTotal", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EDITS will be run again on every abstract that has not been exported. This may take some time. Continue?.
        '''</summary>
        Friend ReadOnly Property BatchReCheckMsg() As String
            Get
                Return ResourceManager.GetString("BatchReCheckMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Batch Recheck EDITS.
        '''</summary>
        Friend ReadOnly Property BatchReCheckMsgTitle() As String
            Get
                Return ResourceManager.GetString("BatchReCheckMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Checking abstract .
        '''</summary>
        Friend ReadOnly Property BatchReCheckProcessMsg() As String
            Get
                Return ResourceManager.GetString("BatchReCheckProcessMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  of .
        '''</summary>
        Friend ReadOnly Property BatchReCheckProcessMsg2() As String
            Get
                Return ResourceManager.GetString("BatchReCheckProcessMsg2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property binocular() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("binocular", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property book_open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("book_open", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property building() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("building", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property calculator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calculator", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cancel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select at least one matching case first..
        '''</summary>
        Friend ReadOnly Property CaseFindingMatchCases() As String
            Get
                Return ResourceManager.GetString("CaseFindingMatchCases", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select at least one non-matching case first..
        '''</summary>
        Friend ReadOnly Property CaseFindingNonMatchCases() As String
            Get
                Return ResourceManager.GetString("CaseFindingNonMatchCases", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Case Finding.
        '''</summary>
        Friend ReadOnly Property CaseMsgTitle() As String
            Get
                Return ResourceManager.GetString("CaseMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Case Sources - .
        '''</summary>
        Friend ReadOnly Property CaseSourceTitle() As String
            Get
                Return ResourceManager.GetString("CaseSourceTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The database type has changed. The program must be restarted for the change to take effect..
        '''</summary>
        Friend ReadOnly Property ChangeDBType() As String
            Get
                Return ResourceManager.GetString("ChangeDBType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Type: Access.
        '''</summary>
        Friend ReadOnly Property ChangeDBTypeAccess() As String
            Get
                Return ResourceManager.GetString("ChangeDBTypeAccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Type: SQL Server.
        '''</summary>
        Friend ReadOnly Property ChangeDBTypeSQLServer() As String
            Get
                Return ResourceManager.GetString("ChangeDBTypeSQLServer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property chart_pie() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chart_pie", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save the abstract first, then make the change..
        '''</summary>
        Friend ReadOnly Property Chg1stSave() As String
            Get
                Return ResourceManager.GetString("Chg1stSave", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The classification values could not be loaded. .
        '''</summary>
        Friend ReadOnly Property ClassificationErrorLoad() As String
            Get
                Return ResourceManager.GetString("ClassificationErrorLoad", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to All fields in the selected list will be removed. Do you want to continue?.
        '''</summary>
        Friend ReadOnly Property ClearFieldsWarning() As String
            Get
                Return ResourceManager.GetString("ClearFieldsWarning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Clear Fields.
        '''</summary>
        Friend ReadOnly Property ClearFieldsWarningTitle() As String
            Get
                Return ResourceManager.GetString("ClearFieldsWarningTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auditor Comment.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderAuditorComment() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderAuditorComment", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Classification.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderClassification() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderClassification", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Code.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderCode() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderCode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Count Discrepancy.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderCountDiscrepancy() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderCountDiscrepancy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Discrepancy.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderDiscrepancy() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderDiscrepancy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Label.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderLabelField() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderLabelField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recode.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderReCode() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderReCode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reconcile Comment.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderReconcileComment() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderReconcileComment", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Type.
        '''</summary>
        Friend ReadOnly Property ColumnHeaderType() As String
            Get
                Return ResourceManager.GetString("ColumnHeaderType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Date Range:.
        '''</summary>
        Friend ReadOnly Property CompleteReportDateRange() As String
            Get
                Return ResourceManager.GetString("CompleteReportDateRange", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to All Dates.
        '''</summary>
        Friend ReadOnly Property CompletionReportAll() As String
            Get
                Return ResourceManager.GetString("CompletionReportAll", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Note: If this error persists, contact support. .
        '''</summary>
        Friend ReadOnly Property ContactSupportMsg() As String
            Get
                Return ResourceManager.GetString("ContactSupportMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Contact Customer Support.
        '''</summary>
        Friend ReadOnly Property ContactSupportTitle() As String
            Get
                Return ResourceManager.GetString("ContactSupportTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The display type was copied to the audit display types..
        '''</summary>
        Friend ReadOnly Property CopyAbsDT2AuditDT() As String
            Get
                Return ResourceManager.GetString("CopyAbsDT2AuditDT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy Display Type.
        '''</summary>
        Friend ReadOnly Property CopyAbsDT2AuditDTTitle() As String
            Get
                Return ResourceManager.GetString("CopyAbsDT2AuditDTTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to make a copy of the current abstract?.
        '''</summary>
        Friend ReadOnly Property CopyAbstract() As String
            Get
                Return ResourceManager.GetString("CopyAbstract", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to copy the display type.
        '''</summary>
        Friend ReadOnly Property CopyDisplayType() As String
            Get
                Return ResourceManager.GetString("CopyDisplayType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy Display Type.
        '''</summary>
        Friend ReadOnly Property CopyDisplayTypeTitle() As String
            Get
                Return ResourceManager.GetString("CopyDisplayTypeTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy the diagnosis values to the current fields?.
        '''</summary>
        Friend ReadOnly Property CopyDxToCurr() As String
            Get
                Return ResourceManager.GetString("CopyDxToCurr", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy the diagnosis values to the follow-up fields?.
        '''</summary>
        Friend ReadOnly Property CopyDxToFUP() As String
            Get
                Return ResourceManager.GetString("CopyDxToFUP", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The county list could not be loaded. Enter a State first..
        '''</summary>
        Friend ReadOnly Property CountyLookupErr() As String
            Get
                Return ResourceManager.GetString("CountyLookupErr", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cross", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Behavior is required before the lookup can be used..
        '''</summary>
        Friend ReadOnly Property CSBehavReq() As String
            Get
                Return ResourceManager.GetString("CSBehavReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Date of Diagnosis is required before the lookup can be used..
        '''</summary>
        Friend ReadOnly Property CSDxDateReq() As String
            Get
                Return ResourceManager.GetString("CSDxDateReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Histology is required before the lookup can be used..
        '''</summary>
        Friend ReadOnly Property CSHistReq() As String
            Get
                Return ResourceManager.GetString("CSHistReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The value entered is not in the list of valid codes:.
        '''</summary>
        Friend ReadOnly Property CSLookupMsg() As String
            Get
                Return ResourceManager.GetString("CSLookupMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The value must have this many characters:.
        '''</summary>
        Friend ReadOnly Property CSLookupMsgError() As String
            Get
                Return ResourceManager.GetString("CSLookupMsgError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Collaborative Stage Lookup.
        '''</summary>
        Friend ReadOnly Property CSLookupMsgTitle() As String
            Get
                Return ResourceManager.GetString("CSLookupMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Primary Site and Histology must be entered before the lookup can be used..
        '''</summary>
        Friend ReadOnly Property CSLookupSite_HistErrorMsg() As String
            Get
                Return ResourceManager.GetString("CSLookupSite_HistErrorMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Site and Histology Required.
        '''</summary>
        Friend ReadOnly Property CSLookupSite_HistErrorMsgTitle() As String
            Get
                Return ResourceManager.GetString("CSLookupSite_HistErrorMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Primary Site is required before the lookup can be used..
        '''</summary>
        Friend ReadOnly Property CSPSiteReq() As String
            Get
                Return ResourceManager.GetString("CSPSiteReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property database_edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_edit", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property database_go() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_go", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property database_refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_refresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property database_save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_save", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Master.
        '''</summary>
        Friend ReadOnly Property DatabaseNameMaster() As String
            Get
                Return ResourceManager.GetString("DatabaseNameMaster", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A.
        '''</summary>
        Friend ReadOnly Property DBTypeAccess() As String
            Get
                Return ResourceManager.GetString("DBTypeAccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to S.
        '''</summary>
        Friend ReadOnly Property DBTypeSQLServer() As String
            Get
                Return ResourceManager.GetString("DBTypeSQLServer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Password1!.
        '''</summary>
        Friend ReadOnly Property DefaultUserPswd() As String
            Get
                Return ResourceManager.GetString("DefaultUserPswd", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The selected abstracts were deleted..
        '''</summary>
        Friend ReadOnly Property DeleteAbsComplete() As String
            Get
                Return ResourceManager.GetString("DeleteAbsComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No abstracts are selected for deletion..
        '''</summary>
        Friend ReadOnly Property DeleteAbsNoneSelected() As String
            Get
                Return ResourceManager.GetString("DeleteAbsNoneSelected", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The selected abstracts will be deleted permanently. A backup copy of the database is made first. Continue?.
        '''</summary>
        Friend ReadOnly Property DeleteAbsQues() As String
            Get
                Return ResourceManager.GetString("DeleteAbsQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete Abstracts.
        '''</summary>
        Friend ReadOnly Property DeleteAbstractsTitle() As String
            Get
                Return ResourceManager.GetString("DeleteAbstractsTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You cannot delete the user who is logged in..
        '''</summary>
        Friend ReadOnly Property DeleteCurUserErr() As String
            Get
                Return ResourceManager.GetString("DeleteCurUserErr", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to At least one display type must remain..
        '''</summary>
        Friend ReadOnly Property DeleteDisplayMustHaveOne() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayMustHaveOne", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete Display Type.
        '''</summary>
        Friend ReadOnly Property DeleteDisplayMustHaveOneTitle() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayMustHaveOneTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a display type to delete..
        '''</summary>
        Friend ReadOnly Property DeleteDisplayMustSelectOn() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayMustSelectOn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select an audit display type to delete..
        '''</summary>
        Friend ReadOnly Property DeleteDisplayMustSelectOnAudit() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayMustSelectOnAudit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The default display type cannot be deleted..
        '''</summary>
        Friend ReadOnly Property DeleteDisplayType() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This display type is in use by these audit databases and cannot be deleted:.
        '''</summary>
        Friend ReadOnly Property DeleteDisplayTypeAudit() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayTypeAudit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete the display type.
        '''</summary>
        Friend ReadOnly Property DeleteDisplayTypeQues() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayTypeQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete Display Type.
        '''</summary>
        Friend ReadOnly Property DeleteDisplayTypeQuesTitle() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayTypeQuesTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This project is in use and cannot be deleted.
        '''</summary>
        Friend ReadOnly Property DeleteProjectError() As String
            Get
                Return ResourceManager.GetString("DeleteProjectError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete the project.
        '''</summary>
        Friend ReadOnly Property DeleteProjectQues() As String
            Get
                Return ResourceManager.GetString("DeleteProjectQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This section is in use and cannot be deleted.
        '''</summary>
        Friend ReadOnly Property DeleteSectionError() As String
            Get
                Return ResourceManager.GetString("DeleteSectionError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete the section .
        '''</summary>
        Friend ReadOnly Property DeleteSectionQues() As String
            Get
                Return ResourceManager.GetString("DeleteSectionQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete this user?.
        '''</summary>
        Friend ReadOnly Property DeleteUser() As String
            Get
                Return ResourceManager.GetString("DeleteUser", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text files (*.txt)|*.txt|CSV files (*.csv)|*.csv|All files (*.*)|*.*.
        '''</summary>
        Friend ReadOnly Property DelimitedFilter() As String
            Get
                Return ResourceManager.GetString("DelimitedFilter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The discrepancy types could not be loaded. .
        '''</summary>
        Friend ReadOnly Property DiscrepancyTypeErrorLoad() As String
            Get
                Return ResourceManager.GetString("DiscrepancyTypeErrorLoad", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property disk() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("disk", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Critical fields.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditCritical() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditCritical", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Critical fields that are missing:.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditCriticalMissing() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditCriticalMissing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit description: .
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditDesc() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Show the description of this edit.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditDescLabel() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditDescLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error    .
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditError() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EDITS errors for the field ".
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditField() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ".
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditField2() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditField2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fields involved in this edit:.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditFieldHeaderMsg() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditFieldHeaderMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fields involved:.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditFields() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditFields", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EDITS errors for this abstract              .
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditHeader() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Message  .
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditMessage() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Name:.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditName() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Set:.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditSetName() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditSetName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total:.
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditTotal() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditTotal", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Warning  .
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsEditWarning() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsEditWarning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No EDITS errors were found..
        '''</summary>
        Friend ReadOnly Property DisplayEditErrorsNoErrors() As String
            Get
                Return ResourceManager.GetString("DisplayEditErrorsNoErrors", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every field must belong to a section. Add a section before saving..
        '''</summary>
        Friend ReadOnly Property DisplayMissingSection() As String
            Get
                Return ResourceManager.GetString("DisplayMissingSection", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to does not have the record length of a doctor code file..
        '''</summary>
        Friend ReadOnly Property DocFileSizeWrong() As String
            Get
                Return ResourceManager.GetString("DocFileSizeWrong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Doctor ID: .
        '''</summary>
        Friend ReadOnly Property DocIDLabel() As String
            Get
                Return ResourceManager.GetString("DocIDLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Doctor Codes.
        '''</summary>
        Friend ReadOnly Property DocSaveTitle() As String
            Get
                Return ResourceManager.GetString("DocSaveTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property doctor_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("doctor_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property doctor_assistant_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("doctor_assistant_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property door() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("door", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property door_out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("door_out", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to These doctor IDs are used more than once:.
        '''</summary>
        Friend ReadOnly Property DuplicateDoctorID() As String
            Get
                Return ResourceManager.GetString("DuplicateDoctorID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to These hospital codes are used more than once:.
        '''</summary>
        Friend ReadOnly Property DuplicateHosptial() As String
            Get
                Return ResourceManager.GetString("DuplicateHosptial", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Date of Diagnosis is required to calculate Collaborative Stage..
        '''</summary>
        Friend ReadOnly Property DXDateMissingCSCal() As String
            Get
                Return ResourceManager.GetString("DXDateMissingCSCal", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Collaborative Stage Calculation.
        '''</summary>
        Friend ReadOnly Property DXDateMissingCSCalTitle() As String
            Get
                Return ResourceManager.GetString("DXDateMissingCSCalTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Custom Report.
        '''</summary>
        Friend ReadOnly Property EditCustomReport() As String
            Get
                Return ResourceManager.GetString("EditCustomReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Reports.
        '''</summary>
        Friend ReadOnly Property EditDefaultReports() As String
            Get
                Return ResourceManager.GetString("EditDefaultReports", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Set: .
        '''</summary>
        Friend ReadOnly Property EditSetTitle() As String
            Get
                Return ResourceManager.GetString("EditSetTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The user ID must have at least 5 characters..
        '''</summary>
        Friend ReadOnly Property EditUsersIDSize() As String
            Get
                Return ResourceManager.GetString("EditUsersIDSize", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The user ID cannot contain spaces..
        '''</summary>
        Friend ReadOnly Property EditUsersIDSpaces() As String
            Get
                Return ResourceManager.GetString("EditUsersIDSpaces", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the user&apos;s initials..
        '''</summary>
        Friend ReadOnly Property EditUsersInitalsMissing() As String
            Get
                Return ResourceManager.GetString("EditUsersInitalsMissing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Initials must have at least 3 characters..
        '''</summary>
        Friend ReadOnly Property EditUsersInitalsSize() As String
            Get
                Return ResourceManager.GetString("EditUsersInitalsSize", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Initials cannot contain spaces..
        '''</summary>
        Friend ReadOnly Property EditUsersInitalsSpaces() As String
            Get
                Return ResourceManager.GetString("EditUsersInitalsSpaces", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Users - Add User.
        '''</summary>
        Friend ReadOnly Property EditUsersInstructionLabel1() As String
            Get
                Return ResourceManager.GetString("EditUsersInstructionLabel1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Users.
        '''</summary>
        Friend ReadOnly Property EditUsersInstructionLabel2() As String
            Get
                Return ResourceManager.GetString("EditUsersInstructionLabel2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a user ID..
        '''</summary>
        Friend ReadOnly Property EditUsersMissingID() As String
            Get
                Return ResourceManager.GetString("EditUsersMissingID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit Users.
        '''</summary>
        Friend ReadOnly Property EditUsersMsgTitle() As String
            Get
                Return ResourceManager.GetString("EditUsersMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The user name must have at least 5 characters..
        '''</summary>
        Friend ReadOnly Property EditUsersNameSize() As String
            Get
                Return ResourceManager.GetString("EditUsersNameSize", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EDITS Errors (.
        '''</summary>
        Friend ReadOnly Property ErrorCount() As String
            Get
                Return ResourceManager.GetString("ErrorCount", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error Loading.
        '''</summary>
        Friend ReadOnly Property ErrorLoading() As String
            Get
                Return ResourceManager.GetString("ErrorLoading", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error.
        '''</summary>
        Friend ReadOnly Property ErrorTitle() As String
            Get
                Return ResourceManager.GetString("ErrorTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to An error occurred:.
        '''</summary>
        Friend ReadOnly Property Exception() As String
            Get
                Return ResourceManager.GetString("Exception", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to exit the program?.
        '''</summary>
        Friend ReadOnly Property ExitProgram() As String
            Get
                Return ResourceManager.GetString("ExitProgram", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Exit.
        '''</summary>
        Friend ReadOnly Property ExitProgramLabel() As String
            Get
                Return ResourceManager.GetString("ExitProgramLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Export() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Export", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Full Abstract (A).
        '''</summary>
        Friend ReadOnly Property ExportFormatA() As String
            Get
                Return ResourceManager.GetString("ExportFormatA", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Confidential (C).
        '''</summary>
        Friend ReadOnly Property ExportFormatC() As String
            Get
                Return ResourceManager.GetString("ExportFormatC", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fixed Width (F).
        '''</summary>
        Friend ReadOnly Property ExportFormatF() As String
            Get
                Return ResourceManager.GetString("ExportFormatF", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select at least one export type..
        '''</summary>
        Friend ReadOnly Property ExportOptions() As String
            Get
                Return ResourceManager.GetString("ExportOptions", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Export Options.
        '''</summary>
        Friend ReadOnly Property ExportOptionsTitle() As String
            Get
                Return ResourceManager.GetString("ExportOptionsTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to NAACCR Abstracts.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem1() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstract Audit.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem10() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem10", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recode Audit.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem11() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem11", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Other.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem12() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem12", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Case Finding.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem2() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Casefinding Audit.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem3() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hospital Codes.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem4() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem4", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Doctor Codes.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem5() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem5", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display Types.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem6() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem6", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delimited Cases.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem7() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem7", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fixed Width Cases.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem8() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem8", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to XML Abstracts.
        '''</summary>
        Friend ReadOnly Property ExportTypeListItem9() As String
            Get
                Return ResourceManager.GetString("ExportTypeListItem9", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the name of the field in the extract file:.
        '''</summary>
        Friend ReadOnly Property ExtractFieldsInputBoxMsg() As String
            Get
                Return ResourceManager.GetString("ExtractFieldsInputBoxMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Extract Field Name.
        '''</summary>
        Friend ReadOnly Property ExtractFieldsInputBoxMsgTitle() As String
            Get
                Return ResourceManager.GetString("ExtractFieldsInputBoxMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a name for the extract..
        '''</summary>
        Friend ReadOnly Property ExtractFieldsName() As String
            Get
                Return ResourceManager.GetString("ExtractFieldsName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Extract Fields.
        '''</summary>
        Friend ReadOnly Property ExtractFieldsNameTitle() As String
            Get
                Return ResourceManager.GetString("ExtractFieldsNameTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Code: .
        '''</summary>
        Friend ReadOnly Property FacIDLabel() As String
            Get
                Return ResourceManager.GetString("FacIDLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  Name: .
        '''</summary>
        Friend ReadOnly Property FacNameLabel() As String
            Get
                Return ResourceManager.GetString("FacNameLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Hospital Codes.
        '''</summary>
        Friend ReadOnly Property FacSaveTitle() As String
            Get
                Return ResourceManager.GetString("FacSaveTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select only one field to see its properties..
        '''</summary>
        Friend ReadOnly Property FieldPropMultiError() As String
            Get
                Return ResourceManager.GetString("FieldPropMultiError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_explore() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_explore", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Microsoft Sans Serif.
        '''</summary>
        Friend ReadOnly Property FontName() As String
            Get
                Return ResourceManager.GetString("FontName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Code Lookup - .
        '''</summary>
        Friend ReadOnly Property GridLookUpCode() As String
            Get
                Return ResourceManager.GetString("GridLookUpCode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to County Lookup.
        '''</summary>
        Friend ReadOnly Property GridLookUpCountyTitle() As String
            Get
                Return ResourceManager.GetString("GridLookUpCountyTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to For hematopoietic and lymphoid neoplasms, use the SEER Hematopoietic Database to find the histology code..
        '''</summary>
        Friend ReadOnly Property GridLookupHistHemeMsg() As String
            Get
                Return ResourceManager.GetString("GridLookupHistHemeMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Click the button to open the SEER Hematopoietic Database..
        '''</summary>
        Friend ReadOnly Property GridLookupHistHemeMsg2() As String
            Get
                Return ResourceManager.GetString("GridLookupHistHemeMsg2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a value for .
        '''</summary>
        Friend ReadOnly Property GridLookUpSelect() As String
            Get
                Return ResourceManager.GetString("GridLookUpSelect", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property group() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("group", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property help2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Help32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help32x32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The histology code is not valid for this primary site..
        '''</summary>
        Friend ReadOnly Property HistologyMsg() As String
            Get
                Return ResourceManager.GetString("HistologyMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Histology.
        '''</summary>
        Friend ReadOnly Property HistologyMsgTitle() As String
            Get
                Return ResourceManager.GetString("HistologyMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to does not have the record length of a hospital code file..
        '''</summary>
        Friend ReadOnly Property HospFileSizeWrong() As String
            Get
                Return ResourceManager.GetString("HospFileSizeWrong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Import() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Import", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The import is complete. A log of the import was written to the.
        '''</summary>
        Friend ReadOnly Property ImportConvertMsg() As String
            Get
                Return ResourceManager.GetString("ImportConvertMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Import Summary.
        '''</summary>
        Friend ReadOnly Property ImportConvertMsgTitle() As String
            Get
                Return ResourceManager.GetString("ImportConvertMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Import Doctor Codes.
        '''</summary>
        Friend ReadOnly Property ImportDocMsgTitle() As String
            Get
                Return ResourceManager.GetString("ImportDocMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Import Hospital Codes.
        '''</summary>
        Friend ReadOnly Property ImportFacMsgTitle() As String
            Get
                Return ResourceManager.GetString("ImportFacMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file cannot be imported. Its NAACCR version is.
        '''</summary>
        Friend ReadOnly Property ImportFileError() As String
            Get
                Return ResourceManager.GetString("ImportFileError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file could not be opened:.
        '''</summary>
        Friend ReadOnly Property ImportFileOpenError() As String
            Get
                Return ResourceManager.GetString("ImportFileOpenError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a file to import..
        '''</summary>
        Friend ReadOnly Property ImportFileSelect() As String
            Get
                Return ResourceManager.GetString("ImportFileSelect", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select the File to Import.
        '''</summary>
        Friend ReadOnly Property ImportFileSelectMsg() As String
            Get
                Return ResourceManager.GetString("ImportFileSelectMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Import.
        '''</summary>
        Friend ReadOnly Property ImportMsgTitle() As String
            Get
                Return ResourceManager.GetString("ImportMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Import Abstracts.
        '''</summary>
        Friend ReadOnly Property ImportTitle() As String
            Get
                Return ResourceManager.GetString("ImportTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit Incomplete.
        '''</summary>
        Friend ReadOnly Property IncompleteAuditTitle() As String
            Get
                Return ResourceManager.GetString("IncompleteAuditTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select an edit first..
        '''</summary>
        Friend ReadOnly Property IndvEDITMessage() As String
            Get
                Return ResourceManager.GetString("IndvEDITMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Individual EDITS.
        '''</summary>
        Friend ReadOnly Property IndvEDITMessageTitle() As String
            Get
                Return ResourceManager.GetString("IndvEDITMessageTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid Character.
        '''</summary>
        Friend ReadOnly Property InvalidCharacterTitle() As String
            Get
                Return ResourceManager.GetString("InvalidCharacterTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a valid date as YYYY/MM/DD (year, month and day)..
        '''</summary>
        Friend ReadOnly Property InvalidDate() As String
            Get
                Return ResourceManager.GetString("InvalidDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid Date.
        '''</summary>
        Friend ReadOnly Property InvalidDateTitle() As String
            Get
                Return ResourceManager.GetString("InvalidDateTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The Date of Diagnosis is not a valid date..
        '''</summary>
        Friend ReadOnly Property InvalidDXDate() As String
            Get
                Return ResourceManager.GetString("InvalidDXDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The Date of Diagnosis is not valid. The lookup uses the current table..
        '''</summary>
        Friend ReadOnly Property InvalidDXDateCSLookup() As String
            Get
                Return ResourceManager.GetString("InvalidDXDateCSLookup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid Date of Diagnosis.
        '''</summary>
        Friend ReadOnly Property InvalidDXDateTitle() As String
            Get
                Return ResourceManager.GetString("InvalidDXDateTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid Password.
        '''</summary>
        Friend ReadOnly Property InvalidPassword() As String
            Get
                Return ResourceManager.GetString("InvalidPassword", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The user ID or password is not correct..
        '''</summary>
        Friend ReadOnly Property InvalidUserID() As String
            Get
                Return ResourceManager.GetString("InvalidUserID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The value entered is not valid for this field..
        '''</summary>
        Friend ReadOnly Property InvalidValue() As String
            Get
                Return ResourceManager.GetString("InvalidValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid Value.
        '''</summary>
        Friend ReadOnly Property InvalidValueTitle() As String
            Get
                Return ResourceManager.GetString("InvalidValueTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to English.
        '''</summary>
        Friend ReadOnly Property LanguageEnglishType() As String
            Get
                Return ResourceManager.GetString("LanguageEnglishType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to (None).
        '''</summary>
        Friend ReadOnly Property ListItemNone() As String
            Get
                Return ResourceManager.GetString("ListItemNone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Loading abstract....
        '''</summary>
        Friend ReadOnly Property LoadAbs() As String
            Get
                Return ResourceManager.GetString("LoadAbs", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select the folder where the SEER Hematopoietic Database is installed..
        '''</summary>
        Friend ReadOnly Property LocateHemeDBFolderBrowse() As String
            Get
                Return ResourceManager.GetString("LocateHemeDBFolderBrowse", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hematopoietic Database Folder.
        '''</summary>
        Friend ReadOnly Property LocateHemeDBGrp() As String
            Get
                Return ResourceManager.GetString("LocateHemeDBGrp", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SEER Hematopoietic Database download page.
        '''</summary>
        Friend ReadOnly Property LocateHemeDBLink() As String
            Get
                Return ResourceManager.GetString("LocateHemeDBLink", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to If the database is not installed, download it from the SEER web site:.
        '''</summary>
        Friend ReadOnly Property LocateHemeDBLinkMsg() As String
            Get
                Return ResourceManager.GetString("LocateHemeDBLinkMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The SEER Hematopoietic Database could not be found. Select the folder where it is installed..
        '''</summary>
        Friend ReadOnly Property LocateHemeDBMainMsg() As String
            Get
                Return ResourceManager.GetString("LocateHemeDBMainMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property lock_edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lock_edit", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Change Password.
        '''</summary>
        Friend ReadOnly Property LoginChgUserPswdTitle() As String
            Get
                Return ResourceManager.GetString("LoginChgUserPswdTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Forgot Password.
        '''</summary>
        Friend ReadOnly Property LoginForgotUserPswdTitle() As String
            Get
                Return ResourceManager.GetString("LoginForgotUserPswdTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Login.
        '''</summary>
        Friend ReadOnly Property LoginMsgTitle() As String
            Get
                Return ResourceManager.GetString("LoginMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Old Password:.
        '''</summary>
        Friend ReadOnly Property LoginOldPswdLabel() As String
            Get
                Return ResourceManager.GetString("LoginOldPswdLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Your user ID does not meet the current rules. Enter a new user ID:.
        '''</summary>
        Friend ReadOnly Property LoginUpdateUserIDMsg() As String
            Get
                Return ResourceManager.GetString("LoginUpdateUserIDMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Update User ID.
        '''</summary>
        Friend ReadOnly Property LoginUpdateUserIDMsgTitle() As String
            Get
                Return ResourceManager.GetString("LoginUpdateUserIDMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property magnifier() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("magnifier", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DefaultMessage.
        '''</summary>
        Friend ReadOnly Property MessageDefaultField() As String
            Get
                Return ResourceManager.GetString("MessageDefaultField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Message.
        '''</summary>
        Friend ReadOnly Property MessageField() As String
            Get
                Return ResourceManager.GetString("MessageField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a classification for every discrepancy before saving..
        '''</summary>
        Friend ReadOnly Property MissingClassificationValues() As String
            Get
                Return ResourceManager.GetString("MissingClassificationValues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Missing critical field.
        '''</summary>
        Friend ReadOnly Property MissingCriticalFieldTitle() As String
            Get
                Return ResourceManager.GetString("MissingCriticalFieldTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Primary Site, Histology and Date of Diagnosis are required for the lookup..
        '''</summary>
        Friend ReadOnly Property MissingCSLookupRequiredValues() As String
            Get
                Return ResourceManager.GetString("MissingCSLookupRequiredValues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Primary Site, Histology, Behavior and Date of Diagnosis are required to calculate Collaborative Stage..
        '''</summary>
        Friend ReadOnly Property MissingCSRequiredValues() As String
            Get
                Return ResourceManager.GetString("MissingCSRequiredValues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a name for the copy of the display type..
        '''</summary>
        Friend ReadOnly Property MissingDisplayNameCopy() As String
            Get
                Return ResourceManager.GetString("MissingDisplayNameCopy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a name for the new display type..
        '''</summary>
        Friend ReadOnly Property MissingDisplayNameNew() As String
            Get
                Return ResourceManager.GetString("MissingDisplayNameNew", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display Type Name.
        '''</summary>
        Friend ReadOnly Property MissingDisplayNameNewTitle() As String
            Get
                Return ResourceManager.GetString("MissingDisplayNameNewTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select the display type to copy..
        '''</summary>
        Friend ReadOnly Property MissingDisplayTypeCopy() As String
            Get
                Return ResourceManager.GetString("MissingDisplayTypeCopy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a name for the new section..
        '''</summary>
        Friend ReadOnly Property MissingNewSectionName() As String
            Get
                Return ResourceManager.GetString("MissingNewSectionName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a password..
        '''</summary>
        Friend ReadOnly Property MissingPassword() As String
            Get
                Return ResourceManager.GetString("MissingPassword", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Missing Password.
        '''</summary>
        Friend ReadOnly Property MissingPasswordTitle() As String
            Get
                Return ResourceManager.GetString("MissingPasswordTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter your user ID to reset the password..
        '''</summary>
        Friend ReadOnly Property MissingPswdResetUserID() As String
            Get
                Return ResourceManager.GetString("MissingPswdResetUserID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Missing User ID.
        '''</summary>
        Friend ReadOnly Property MissingPswdResetUserIDTitle() As String
            Get
                Return ResourceManager.GetString("MissingPswdResetUserIDTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to security questions must be answered..
        '''</summary>
        Friend ReadOnly Property MissingReqNumQues() As String
            Get
                Return ResourceManager.GetString("MissingReqNumQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Primary Site and Histology must be entered first..
        '''</summary>
        Friend ReadOnly Property MissingSiteAndHistology() As String
            Get
                Return ResourceManager.GetString("MissingSiteAndHistology", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The lookup table for this field is missing:.
        '''</summary>
        Friend ReadOnly Property MissingTable() As String
            Get
                Return ResourceManager.GetString("MissingTable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Contact support to have the table restored..
        '''</summary>
        Friend ReadOnly Property MissingTable2() As String
            Get
                Return ResourceManager.GetString("MissingTable2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Missing Lookup Table.
        '''</summary>
        Friend ReadOnly Property MissingTableTitle() As String
            Get
                Return ResourceManager.GetString("MissingTableTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a user ID..
        '''</summary>
        Friend ReadOnly Property MissingUserID() As String
            Get
                Return ResourceManager.GetString("MissingUserID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a user name..
        '''</summary>
        Friend ReadOnly Property MissingUserName() As String
            Get
                Return ResourceManager.GetString("MissingUserName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property monitor_edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("monitor_edit", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Monthly.
        '''</summary>
        Friend ReadOnly Property MonthlyStatusReportLabel() As String
            Get
                Return ResourceManager.GetString("MonthlyStatusReportLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Completion Status Report.
        '''</summary>
        Friend ReadOnly Property MonthlyStatusReportTitle() As String
            Get
                Return ResourceManager.GetString("MonthlyStatusReportTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The new password and the confirmation do not match..
        '''</summary>
        Friend ReadOnly Property NewPswdNoMatch() As String
            Get
                Return ResourceManager.GetString("NewPswdNoMatch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No abstracts were found for the dates entered..
        '''</summary>
        Friend ReadOnly Property NoAbstracts() As String
            Get
                Return ResourceManager.GetString("NoAbstracts", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No abstracts found.
        '''</summary>
        Friend ReadOnly Property NoAbstractsFound() As String
            Get
                Return ResourceManager.GetString("NoAbstractsFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No abstracts selected.
        '''</summary>
        Friend ReadOnly Property NoAbstractsSelected() As String
            Get
                Return ResourceManager.GetString("NoAbstractsSelected", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No message is defined for this field..
        '''</summary>
        Friend ReadOnly Property NoFieldMsg() As String
            Get
                Return ResourceManager.GetString("NoFieldMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No security questions have been set up. Ask the administrator to reset your password..
        '''</summary>
        Friend ReadOnly Property NoSecurityQues() As String
            Get
                Return ResourceManager.GetString("NoSecurityQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No security questions are defined. Ask the administrator to add them under Preferences..
        '''</summary>
        Friend ReadOnly Property NoSecurityQuesDefined() As String
            Get
                Return ResourceManager.GetString("NoSecurityQuesDefined", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property NoSecurityQuesTitle() As String
            Get
                Return ResourceManager.GetString("NoSecurityQuesTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property note_go() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("note_go", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no abstracts that have not been exported..
        '''</summary>
        Friend ReadOnly Property NoUnExportedAbs() As String
            Get
                Return ResourceManager.GetString("NoUnExportedAbs", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Only numbers are allowed..
        '''</summary>
        Friend ReadOnly Property NumbersOnly() As String
            Get
                Return ResourceManager.GetString("NumbersOnly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The old password is not correct..
        '''</summary>
        Friend ReadOnly Property OldPswdWrong() As String
            Get
                Return ResourceManager.GetString("OldPswdWrong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 1 abstract found.
        '''</summary>
        Friend ReadOnly Property OneAbstractFound() As String
            Get
                Return ResourceManager.GetString("OneAbstractFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 1 abstract selected.
        '''</summary>
        Friend ReadOnly Property OneAbstractSelected() As String
            Get
                Return ResourceManager.GetString("OneAbstractSelected", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open an audit database first..
        '''</summary>
        Friend ReadOnly Property OpenAuditDBMsg() As String
            Get
                Return ResourceManager.GetString("OpenAuditDBMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open Audit Database.
        '''</summary>
        Friend ReadOnly Property OpenAuditDBTitle() As String
            Get
                Return ResourceManager.GetString("OpenAuditDBTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open Database.
        '''</summary>
        Friend ReadOnly Property OpenDBExceptionTitle() As String
            Get
                Return ResourceManager.GetString("OpenDBExceptionTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property page_copy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_copy", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property page_edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_edit", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property page_go() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_go", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property page_paste() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_paste", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property page_white_text() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_white_text", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Change Password.
        '''</summary>
        Friend ReadOnly Property PasswordChangeTitle() As String
            Get
                Return ResourceManager.GetString("PasswordChangeTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Answer your security questions, then enter a new password..
        '''</summary>
        Friend ReadOnly Property PasswordResetInstructions() As String
            Get
                Return ResourceManager.GetString("PasswordResetInstructions", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abstract #.
        '''</summary>
        Friend ReadOnly Property PatientTitle() As String
            Get
                Return ResourceManager.GetString("PatientTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Print Abstract.
        '''</summary>
        Friend ReadOnly Property PrintAbstractTitle() As String
            Get
                Return ResourceManager.GetString("PrintAbstractTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property printer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("printer", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Print Export Log.
        '''</summary>
        Friend ReadOnly Property PrintExportLogTitle() As String
            Get
                Return ResourceManager.GetString("PrintExportLogTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select an export log entry to print..
        '''</summary>
        Friend ReadOnly Property PrintLogError() As String
            Get
                Return ResourceManager.GetString("PrintLogError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No records were found for this report..
        '''</summary>
        Friend ReadOnly Property PrintMsg() As String
            Get
                Return ResourceManager.GetString("PrintMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit Report.
        '''</summary>
        Friend ReadOnly Property PrintMsgAuditTitle() As String
            Get
                Return ResourceManager.GetString("PrintMsgAuditTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Data Quality Report.
        '''</summary>
        Friend ReadOnly Property PrintMsgDataQTitle() As String
            Get
                Return ResourceManager.GetString("PrintMsgDataQTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Tumor Report.
        '''</summary>
        Friend ReadOnly Property PrintMsgTumorTitle() As String
            Get
                Return ResourceManager.GetString("PrintMsgTumorTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AbstractPlus.
        '''</summary>
        Friend ReadOnly Property ProgramTitle() As String
            Get
                Return ResourceManager.GetString("ProgramTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the new name of the project..
        '''</summary>
        Friend ReadOnly Property ProjectNameReqEdit() As String
            Get
                Return ResourceManager.GetString("ProjectNameReqEdit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a name for the new project..
        '''</summary>
        Friend ReadOnly Property ProjectNameReqNew() As String
            Get
                Return ResourceManager.GetString("ProjectNameReqNew", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Projects.
        '''</summary>
        Friend ReadOnly Property ProjectsMsgTitle() As String
            Get
                Return ResourceManager.GetString("ProjectsMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Properties() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Properties", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Properties.
        '''</summary>
        Friend ReadOnly Property PropertiesTitle() As String
            Get
                Return ResourceManager.GetString("PropertiesTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open an abstract to print it..
        '''</summary>
        Friend ReadOnly Property PrtCurError() As String
            Get
                Return ResourceManager.GetString("PrtCurError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Your password has expired. Enter a new password..
        '''</summary>
        Friend ReadOnly Property PswdExpired() As String
            Get
                Return ResourceManager.GetString("PswdExpired", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The password does not meet the password policy..
        '''</summary>
        Friend ReadOnly Property PswdFormatError() As String
            Get
                Return ResourceManager.GetString("PswdFormatError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The new password cannot be one you used before..
        '''</summary>
        Friend ReadOnly Property PswdPreviousError() As String
            Get
                Return ResourceManager.GetString("PswdPreviousError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The password is not correct..
        '''</summary>
        Friend ReadOnly Property PswdWrong() As String
            Get
                Return ResourceManager.GetString("PswdWrong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The question was removed..
        '''</summary>
        Friend ReadOnly Property QuestionRemoved() As String
            Get
                Return ResourceManager.GetString("QuestionRemoved", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Remove Question.
        '''</summary>
        Friend ReadOnly Property QuestionRemovedTitle() As String
            Get
                Return ResourceManager.GetString("QuestionRemovedTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property QuestionsCountTitle() As String
            Get
                Return ResourceManager.GetString("QuestionsCountTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The number of questions a user answers cannot be larger than the number of questions defined..
        '''</summary>
        Friend ReadOnly Property QuestionsMissCount() As String
            Get
                Return ResourceManager.GetString("QuestionsMissCount", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Users who answered this question must answer the security questions again..
        '''</summary>
        Friend ReadOnly Property QuestionWarning1() As String
            Get
                Return ResourceManager.GetString("QuestionWarning1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property QuestionWarningTitle() As String
            Get
                Return ResourceManager.GetString("QuestionWarningTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The reabstracting audit is not complete. Finish every abstract before closing..
        '''</summary>
        Friend ReadOnly Property ReabsAuditIncomplete() As String
            Get
                Return ResourceManager.GetString("ReabsAuditIncomplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The recoding audit is not complete. Finish every abstract before closing..
        '''</summary>
        Friend ReadOnly Property RecodeAuditIncomplete() As String
            Get
                Return ResourceManager.GetString("RecodeAuditIncomplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property report() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("report", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property report2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("report2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property report_minus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("report_minus", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property report_user() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("report_user", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AccessionRegister.mrt.
        '''</summary>
        Friend ReadOnly Property ReportAccession() As String
            Get
                Return ResourceManager.GetString("ReportAccession", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CaseFinding.mrt.
        '''</summary>
        Friend ReadOnly Property ReportCasefinding() As String
            Get
                Return ResourceManager.GetString("ReportCasefinding", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Case Finding Audit (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportCaseFindingHeader() As String
            Get
                Return ResourceManager.GetString("ReportCaseFindingHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CaseFindingGraph.mrt.
        '''</summary>
        Friend ReadOnly Property ReportCasefindingPostGraph() As String
            Get
                Return ResourceManager.GetString("ReportCasefindingPostGraph", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Case Finding Audit (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportCaseFindingPostTitle() As String
            Get
                Return ResourceManager.GetString("ReportCaseFindingPostTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Case Finding Audit.
        '''</summary>
        Friend ReadOnly Property ReportCaseFindingTitle() As String
            Get
                Return ResourceManager.GetString("ReportCaseFindingTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CompletionStatus.mrt.
        '''</summary>
        Friend ReadOnly Property ReportCompletionStatus() As String
            Get
                Return ResourceManager.GetString("ReportCompletionStatus", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataQuality.mrt.
        '''</summary>
        Friend ReadOnly Property ReportDataQuality() As String
            Get
                Return ResourceManager.GetString("ReportDataQuality", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataQualityGraph.mrt.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityGraph() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityGraph", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataQualityPatient.mrt.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatient() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatient", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Discrepancies by patient and data item.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatientHeader2() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatientHeader2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Count of discrepancies by classification.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatientHeader3() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatientHeader3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting Audit by Patient (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatientReabPostTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatientReabPostTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting Audit by Patient (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatientReabPreTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatientReabPreTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit by Patient (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatientRecodePostTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatientRecodePostTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit by Patient (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityPatientRecodePreTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityPatientRecodePreTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting audit results after reconciliation.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityReabPostHeader() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityReabPostHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting Audit Results (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityReabPostTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityReabPostTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting audit results before reconciliation.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityReabPreHeader() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityReabPreHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting Audit Results (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityReabPreTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityReabPreTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit Results by Registry (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityRecodeCCRPostTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityRecodeCCRPostTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding audit results by registry before reconciliation.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityRecodeCCRPreHeader() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityRecodeCCRPreHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit Results by Registry (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityRecodeCCRPreTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityRecodeCCRPreTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit Results (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityRecodePostTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityRecodePostTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding audit results before reconciliation.
        '''</summary>
        Friend ReadOnly Property ReportDataQualityRecodePreHeader() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityRecodePreHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit Results (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportDataQualityRecodePreTitle() As String
            Get
                Return ResourceManager.GetString("ReportDataQualityRecodePreTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DisplayFields.mrt.
        '''</summary>
        Friend ReadOnly Property ReportDisplayFields() As String
            Get
                Return ResourceManager.GetString("ReportDisplayFields", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ExportPreview.mrt.
        '''</summary>
        Friend ReadOnly Property ReportExportPreviewReport() As String
            Get
                Return ResourceManager.GetString("ReportExportPreviewReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ExportTransmittal.mrt.
        '''</summary>
        Friend ReadOnly Property ReportExportTransmitReport() As String
            Get
                Return ResourceManager.GetString("ReportExportTransmitReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Report files (*.mrt)|*.mrt|All files (*.*)|*.*.
        '''</summary>
        Friend ReadOnly Property ReportFilter() As String
            Get
                Return ResourceManager.GetString("ReportFilter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PatientIndex.mrt.
        '''</summary>
        Friend ReadOnly Property ReportPatient() As String
            Get
                Return ResourceManager.GetString("ReportPatient", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PatientListing.mrt.
        '''</summary>
        Friend ReadOnly Property ReportPatientListing() As String
            Get
                Return ResourceManager.GetString("ReportPatientListing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Patients selected for the reabstracting audit.
        '''</summary>
        Friend ReadOnly Property ReportPatientListingReabHeader() As String
            Get
                Return ResourceManager.GetString("ReportPatientListingReabHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Listed by abstract number.
        '''</summary>
        Friend ReadOnly Property ReportPatientListingReabHeader2() As String
            Get
                Return ResourceManager.GetString("ReportPatientListingReabHeader2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reabstracting Audit Patient Listing.
        '''</summary>
        Friend ReadOnly Property ReportPatientListingReabTitle() As String
            Get
                Return ResourceManager.GetString("ReportPatientListingReabTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Patients selected for the recoding audit.
        '''</summary>
        Friend ReadOnly Property ReportPatientListingRecodeHeader() As String
            Get
                Return ResourceManager.GetString("ReportPatientListingRecodeHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Listed by abstract number.
        '''</summary>
        Friend ReadOnly Property ReportPatientListingRecodeHeader2() As String
            Get
                Return ResourceManager.GetString("ReportPatientListingRecodeHeader2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recoding Audit Patient Listing.
        '''</summary>
        Friend ReadOnly Property ReportPatientListingRecodeTitle() As String
            Get
                Return ResourceManager.GetString("ReportPatientListingRecodeTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataQualityPatientPost.mrt.
        '''</summary>
        Friend ReadOnly Property ReportPostDataQualityPatient() As String
            Get
                Return ResourceManager.GetString("ReportPostDataQualityPatient", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PrintAbstract.mrt.
        '''</summary>
        Friend ReadOnly Property ReportPrintAbstractReport() As String
            Get
                Return ResourceManager.GetString("ReportPrintAbstractReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EDITS run with the edit set .
        '''</summary>
        Friend ReadOnly Property ReportPrintAbstractReportFooter1() As String
            Get
                Return ResourceManager.GetString("ReportPrintAbstractReportFooter1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ..
        '''</summary>
        Friend ReadOnly Property ReportPrintAbstractReportFooter2() As String
            Get
                Return ResourceManager.GetString("ReportPrintAbstractReportFooter2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SelectedCases.mrt.
        '''</summary>
        Friend ReadOnly Property ReportSelectedCases() As String
            Get
                Return ResourceManager.GetString("ReportSelectedCases", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to StatusCount.mrt.
        '''</summary>
        Friend ReadOnly Property ReportStatusReport() As String
            Get
                Return ResourceManager.GetString("ReportStatusReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Tumors by Patient (after reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportTumorDetailReportPost() As String
            Get
                Return ResourceManager.GetString("ReportTumorDetailReportPost", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Tumors by Patient (before reconciliation).
        '''</summary>
        Friend ReadOnly Property ReportTumorDetailReportPre() As String
            Get
                Return ResourceManager.GetString("ReportTumorDetailReportPre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TumorsPost.mrt.
        '''</summary>
        Friend ReadOnly Property ReportTumorsPost() As String
            Get
                Return ResourceManager.GetString("ReportTumorsPost", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TumorsPre.mrt.
        '''</summary>
        Friend ReadOnly Property ReportTumorsPre() As String
            Get
                Return ResourceManager.GetString("ReportTumorsPre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ReportWithGraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReportWithGraph", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to security questions must be answered..
        '''</summary>
        Friend ReadOnly Property ReqNumQues() As String
            Get
                Return ResourceManager.GetString("ReqNumQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The Date of Diagnosis changed. Reset the site-specific factors to their default values?.
        '''</summary>
        Friend ReadOnly Property ResetCSSSFMsgDate() As String
            Get
                Return ResourceManager.GetString("ResetCSSSFMsgDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Site-Specific Factors.
        '''</summary>
        Friend ReadOnly Property ResetCSSSFMsgDateTitle() As String
            Get
                Return ResourceManager.GetString("ResetCSSSFMsgDateTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a user first..
        '''</summary>
        Friend ReadOnly Property ResetUserSelect1st() As String
            Get
                Return ResourceManager.GetString("ResetUserSelect1st", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to clear all Collaborative Stage fields?.
        '''</summary>
        Friend ReadOnly Property RgtClkMenuClearCSFieldsMsg() As String
            Get
                Return ResourceManager.GetString("RgtClkMenuClearCSFieldsMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Clear CS Fields.
        '''</summary>
        Friend ReadOnly Property RgtClkMenuClearCSFieldsMsgTitle() As String
            Get
                Return ResourceManager.GetString("RgtClkMenuClearCSFieldsMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Report: .
        '''</summary>
        Friend ReadOnly Property RunCustomAuditReportLabel() As String
            Get
                Return ResourceManager.GetString("RunCustomAuditReportLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run Custom Report.
        '''</summary>
        Friend ReadOnly Property RunCustomReport() As String
            Get
                Return ResourceManager.GetString("RunCustomReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save the new abstract before running EDITS..
        '''</summary>
        Friend ReadOnly Property RunEditsNewAbsError() As String
            Get
                Return ResourceManager.GetString("RunEditsNewAbsError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property save_as() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("save_as", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The abstract could not be saved..
        '''</summary>
        Friend ReadOnly Property SaveAbstractFailed() As String
            Get
                Return ResourceManager.GetString("SaveAbstractFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Abstract.
        '''</summary>
        Friend ReadOnly Property SaveAbstractTitle() As String
            Get
                Return ResourceManager.GetString("SaveAbstractTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Audit Abstract.
        '''</summary>
        Friend ReadOnly Property SaveAuditAbstractTitle() As String
            Get
                Return ResourceManager.GetString("SaveAuditAbstractTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to save your changes?.
        '''</summary>
        Friend ReadOnly Property SaveChanges() As String
            Get
                Return ResourceManager.GetString("SaveChanges", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Changes.
        '''</summary>
        Friend ReadOnly Property SaveChangesTitle() As String
            Get
                Return ResourceManager.GetString("SaveChangesTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Display Type.
        '''</summary>
        Friend ReadOnly Property SaveDisplayTitle() As String
            Get
                Return ResourceManager.GetString("SaveDisplayTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The codes were not saved..
        '''</summary>
        Friend ReadOnly Property SaveImportRecords() As String
            Get
                Return ResourceManager.GetString("SaveImportRecords", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Saving abstract....
        '''</summary>
        Friend ReadOnly Property SavingAbstract() As String
            Get
                Return ResourceManager.GetString("SavingAbstract", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Section Heading.
        '''</summary>
        Friend ReadOnly Property SectionHeading() As String
            Get
                Return ResourceManager.GetString("SectionHeading", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the new name of the section..
        '''</summary>
        Friend ReadOnly Property SectionNameReq() As String
            Get
                Return ResourceManager.GetString("SectionNameReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This section is not in the current display type..
        '''</summary>
        Friend ReadOnly Property SectionNotAvailable() As String
            Get
                Return ResourceManager.GetString("SectionNotAvailable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Section headings have no properties. Select a field..
        '''</summary>
        Friend ReadOnly Property SectionPropError() As String
            Get
                Return ResourceManager.GetString("SectionPropError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Section Headings.
        '''</summary>
        Friend ReadOnly Property SectionsMsgTitle() As String
            Get
                Return ResourceManager.GetString("SectionsMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property security() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("security", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to One or more answers are not correct..
        '''</summary>
        Friend ReadOnly Property SecurityQuesAnswersFailed() As String
            Get
                Return ResourceManager.GetString("SecurityQuesAnswersFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The answers were wrong three times. Ask the administrator to reset your password..
        '''</summary>
        Friend ReadOnly Property SecurityQuesAnswersFailed3X() As String
            Get
                Return ResourceManager.GetString("SecurityQuesAnswersFailed3X", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Password Reset Failed.
        '''</summary>
        Friend ReadOnly Property SecurityQuesAnswersFailed3XTitle() As String
            Get
                Return ResourceManager.GetString("SecurityQuesAnswersFailed3XTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property SecurityQuesAnswersFailedTitle() As String
            Get
                Return ResourceManager.GetString("SecurityQuesAnswersFailedTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The answer is not correct..
        '''</summary>
        Friend ReadOnly Property SecurityQuesAnswerWrong() As String
            Get
                Return ResourceManager.GetString("SecurityQuesAnswerWrong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Choose .
        '''</summary>
        Friend ReadOnly Property SecurityQuesInstructions1() As String
            Get
                Return ResourceManager.GetString("SecurityQuesInstructions1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  of the questions and answer them. At least .
        '''</summary>
        Friend ReadOnly Property SecurityQuesInstructions2() As String
            Get
                Return ResourceManager.GetString("SecurityQuesInstructions2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  will be asked when you reset your password..
        '''</summary>
        Friend ReadOnly Property SecurityQuesInstructions3() As String
            Get
                Return ResourceManager.GetString("SecurityQuesInstructions3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Change the answers to your security questions..
        '''</summary>
        Friend ReadOnly Property SecurityQuesInstructionsLabel() As String
            Get
                Return ResourceManager.GetString("SecurityQuesInstructionsLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property SecurityQuesLabel() As String
            Get
                Return ResourceManager.GetString("SecurityQuesLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to (Select a question).
        '''</summary>
        Friend ReadOnly Property SecurityQuesListItem() As String
            Get
                Return ResourceManager.GetString("SecurityQuesListItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reset Password.
        '''</summary>
        Friend ReadOnly Property SecurityQuesResetLabel() As String
            Get
                Return ResourceManager.GetString("SecurityQuesResetLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property SecurityQuesTitle() As String
            Get
                Return ResourceManager.GetString("SecurityQuesTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Update Security Questions.
        '''</summary>
        Friend ReadOnly Property SecurityQuesUpdateLabel() As String
            Get
                Return ResourceManager.GetString("SecurityQuesUpdateLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Your answers were not saved. Close anyway?.
        '''</summary>
        Friend ReadOnly Property SecurityQuesWarning() As String
            Get
                Return ResourceManager.GetString("SecurityQuesWarning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Security Questions.
        '''</summary>
        Friend ReadOnly Property SecurityQuesWarningTitle() As String
            Get
                Return ResourceManager.GetString("SecurityQuesWarningTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to HematoDB.mdb.
        '''</summary>
        Friend ReadOnly Property SEERHemeDBFileName() As String
            Get
                Return ResourceManager.GetString("SEERHemeDBFileName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to https://seer.cancer.gov/seertools/hemelymph/.
        '''</summary>
        Friend ReadOnly Property SEERHemeDBLink() As String
            Get
                Return ResourceManager.GetString("SEERHemeDBLink", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The SEER Hematopoietic Database is not installed on this computer..
        '''</summary>
        Friend ReadOnly Property SEERHemeInstallMsg() As String
            Get
                Return ResourceManager.GetString("SEERHemeInstallMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SEER Hematopoietic Database.
        '''</summary>
        Friend ReadOnly Property SEERHemeInstallTitle() As String
            Get
                Return ResourceManager.GetString("SEERHemeInstallTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SEERHistDB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SEERHistDB", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select at least one case for the report..
        '''</summary>
        Friend ReadOnly Property SelectCasesReportMsg() As String
            Get
                Return ResourceManager.GetString("SelectCasesReportMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Selected Cases Report.
        '''</summary>
        Friend ReadOnly Property SelectCasesReportTitle() As String
            Get
                Return ResourceManager.GetString("SelectCasesReportTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a data item first..
        '''</summary>
        Friend ReadOnly Property SelectDataItem() As String
            Get
                Return ResourceManager.GetString("SelectDataItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select the folder for the .
        '''</summary>
        Friend ReadOnly Property SelectDirectory() As String
            Get
                Return ResourceManager.GetString("SelectDirectory", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a question to remove..
        '''</summary>
        Friend ReadOnly Property SelectQuestionForRemoval() As String
            Get
                Return ResourceManager.GetString("SelectQuestionForRemoval", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Remove Question.
        '''</summary>
        Friend ReadOnly Property SelectQuestionForRemovalTitle() As String
            Get
                Return ResourceManager.GetString("SelectQuestionForRemovalTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Shield_Check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shield_Check", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Shield_Windows() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shield_Windows", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the histology before looking up.
        '''</summary>
        Friend ReadOnly Property SiteSpecificLookupMsgForMissingHistology() As String
            Get
                Return ResourceManager.GetString("SiteSpecificLookupMsgForMissingHistology", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the primary site before looking up.
        '''</summary>
        Friend ReadOnly Property SiteSpecificLookupMsgForMissingPSite() As String
            Get
                Return ResourceManager.GetString("SiteSpecificLookupMsgForMissingPSite", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SOCSEC.
        '''</summary>
        Friend ReadOnly Property SocialField() As String
            Get
                Return ResourceManager.GetString("SocialField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SQL Server.
        '''</summary>
        Friend ReadOnly Property SQLServerTitle() As String
            Get
                Return ResourceManager.GetString("SQLServerTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Held.
        '''</summary>
        Friend ReadOnly Property StatusHeld() As String
            Get
                Return ResourceManager.GetString("StatusHeld", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abstract saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelAbstractSaved() As String
            Get
                Return ResourceManager.GetString("StatusLabelAbstractSaved", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Administrator login failed.
        '''</summary>
        Friend ReadOnly Property StatusLabelAdminLoginFail() As String
            Get
                Return ResourceManager.GetString("StatusLabelAdminLoginFail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Administrator logged in.
        '''</summary>
        Friend ReadOnly Property StatusLabelAdminLoginSuccess() As String
            Get
                Return ResourceManager.GetString("StatusLabelAdminLoginSuccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Administrator password not changed.
        '''</summary>
        Friend ReadOnly Property StatusLabelAdminPasswordFail() As String
            Get
                Return ResourceManager.GetString("StatusLabelAdminPasswordFail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Administrator password changed.
        '''</summary>
        Friend ReadOnly Property StatusLabelAdminPasswordSuccess() As String
            Get
                Return ResourceManager.GetString("StatusLabelAdminPasswordSuccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auditor login failed.
        '''</summary>
        Friend ReadOnly Property StatusLabelAuditorLoginFail() As String
            Get
                Return ResourceManager.GetString("StatusLabelAuditorLoginFail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auditor logged in.
        '''</summary>
        Friend ReadOnly Property StatusLabelAuditorLoginSuccess() As String
            Get
                Return ResourceManager.GetString("StatusLabelAuditorLoginSuccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auditor password not changed.
        '''</summary>
        Friend ReadOnly Property StatusLabelAuditorPasswordFail() As String
            Get
                Return ResourceManager.GetString("StatusLabelAuditorPasswordFail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auditor password changed.
        '''</summary>
        Friend ReadOnly Property StatusLabelAuditorPasswordSuccess() As String
            Get
                Return ResourceManager.GetString("StatusLabelAuditorPasswordSuccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Batch recheck of EDITS....
        '''</summary>
        Friend ReadOnly Property StatusLabelBatchReCheck() As String
            Get
                Return ResourceManager.GetString("StatusLabelBatchReCheck", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  .
        '''</summary>
        Friend ReadOnly Property StatusLabelBlank() As String
            Get
                Return ResourceManager.GetString("StatusLabelBlank", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit database closed.
        '''</summary>
        Friend ReadOnly Property StatusLabelCloseAuditComplete() As String
            Get
                Return ResourceManager.GetString("StatusLabelCloseAuditComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Closing the audit database....
        '''</summary>
        Friend ReadOnly Property StatusLabelClosingAudit() As String
            Get
                Return ResourceManager.GetString("StatusLabelClosingAudit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copying abstract....
        '''</summary>
        Friend ReadOnly Property StatusLabelCopy() As String
            Get
                Return ResourceManager.GetString("StatusLabelCopy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abstract copied.
        '''</summary>
        Friend ReadOnly Property StatusLabelCopyDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelCopyDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copying display type....
        '''</summary>
        Friend ReadOnly Property StatusLabelCopyingDisplay() As String
            Get
                Return ResourceManager.GetString("StatusLabelCopyingDisplay", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Deleting display type....
        '''</summary>
        Friend ReadOnly Property StatusLabelDeletingDisplay() As String
            Get
                Return ResourceManager.GetString("StatusLabelDeletingDisplay", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display type copied.
        '''</summary>
        Friend ReadOnly Property StatusLabelDisplayCopied() As String
            Get
                Return ResourceManager.GetString("StatusLabelDisplayCopied", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display type deleted.
        '''</summary>
        Friend ReadOnly Property StatusLabelDisplayDeleted() As String
            Get
                Return ResourceManager.GetString("StatusLabelDisplayDeleted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display type not saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelDisplayNotSaved() As String
            Get
                Return ResourceManager.GetString("StatusLabelDisplayNotSaved", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display type saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelDisplaySaved() As String
            Get
                Return ResourceManager.GetString("StatusLabelDisplaySaved", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Opening the report designer....
        '''</summary>
        Friend ReadOnly Property StatusLabelEditReport() As String
            Get
                Return ResourceManager.GetString("StatusLabelEditReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Report designer closed.
        '''</summary>
        Friend ReadOnly Property StatusLabelEditReportDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelEditReportDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Running EDITS....
        '''</summary>
        Friend ReadOnly Property StatusLabelEDITS() As String
            Get
                Return ResourceManager.GetString("StatusLabelEDITS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EDITS completed.
        '''</summary>
        Friend ReadOnly Property StatusLabelEDITSDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelEDITSDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Exiting....
        '''</summary>
        Friend ReadOnly Property StatusLabelExiting() As String
            Get
                Return ResourceManager.GetString("StatusLabelExiting", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Exporting audit records....
        '''</summary>
        Friend ReadOnly Property StatusLabelExportAudit() As String
            Get
                Return ResourceManager.GetString("StatusLabelExportAudit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Export Audit.
        '''</summary>
        Friend ReadOnly Property StatusLabelExportAudit2() As String
            Get
                Return ResourceManager.GetString("StatusLabelExportAudit2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Export completed.
        '''</summary>
        Friend ReadOnly Property StatusLabelExportAuditDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelExportAuditDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Export Cases.
        '''</summary>
        Friend ReadOnly Property StatusLabelExportCases() As String
            Get
                Return ResourceManager.GetString("StatusLabelExportCases", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Exporting cases....
        '''</summary>
        Friend ReadOnly Property StatusLabelExportCases2() As String
            Get
                Return ResourceManager.GetString("StatusLabelExportCases2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Generating the report....
        '''</summary>
        Friend ReadOnly Property StatusLabelGeneratingPrint() As String
            Get
                Return ResourceManager.GetString("StatusLabelGeneratingPrint", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Getting the audit records for the report....
        '''</summary>
        Friend ReadOnly Property StatusLabelGetAuditRecReport() As String
            Get
                Return ResourceManager.GetString("StatusLabelGetAuditRecReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit report ready.
        '''</summary>
        Friend ReadOnly Property StatusLabelGetAuditRecReportDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelGetAuditRecReportDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Importing abstracts....
        '''</summary>
        Friend ReadOnly Property StatusLabelImportAbs() As String
            Get
                Return ResourceManager.GetString("StatusLabelImportAbs", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Importing doctor codes....
        '''</summary>
        Friend ReadOnly Property StatusLabelImportDoc() As String
            Get
                Return ResourceManager.GetString("StatusLabelImportDoc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Import completed.
        '''</summary>
        Friend ReadOnly Property StatusLabelImportDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelImportDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Importing hospital codes....
        '''</summary>
        Friend ReadOnly Property StatusLabelImportFac() As String
            Get
                Return ResourceManager.GetString("StatusLabelImportFac", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Opening the audit database....
        '''</summary>
        Friend ReadOnly Property StatusLabelOpenDB() As String
            Get
                Return ResourceManager.GetString("StatusLabelOpenDB", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit database opened.
        '''</summary>
        Friend ReadOnly Property StatusLabelOpenDBDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelOpenDBDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Preferences saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelPopertiesSaved() As String
            Get
                Return ResourceManager.GetString("StatusLabelPopertiesSaved", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Preparing to print....
        '''</summary>
        Friend ReadOnly Property StatusLabelPreparePrint() As String
            Get
                Return ResourceManager.GetString("StatusLabelPreparePrint", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Report generated.
        '''</summary>
        Friend ReadOnly Property StatusLabelPrintGenerated() As String
            Get
                Return ResourceManager.GetString("StatusLabelPrintGenerated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Finding the abstracts to print....
        '''</summary>
        Friend ReadOnly Property StatusLabelPrintIdentifying() As String
            Get
                Return ResourceManager.GetString("StatusLabelPrintIdentifying", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ready.
        '''</summary>
        Friend ReadOnly Property StatusLabelReady() As String
            Get
                Return ResourceManager.GetString("StatusLabelReady", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Running EDITS....
        '''</summary>
        Friend ReadOnly Property StatusLabelRunningEdits() As String
            Get
                Return ResourceManager.GetString("StatusLabelRunningEdits", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Saving discrepancy codes....
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveCodes() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveCodes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Discrepancy codes saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveCodesDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveCodesDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No changes to save.
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveCodesNone() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveCodesNone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Saving doctor codes....
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveDoctor() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveDoctor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Doctor codes saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveDoctorDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveDoctorDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Saving hospital codes....
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveFac() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveFac", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hospital codes saved.
        '''</summary>
        Friend ReadOnly Property StatusLabelSaveFacDone() As String
            Get
                Return ResourceManager.GetString("StatusLabelSaveFacDone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Saving preferences....
        '''</summary>
        Friend ReadOnly Property StatusLabelSavePoperties() As String
            Get
                Return ResourceManager.GetString("StatusLabelSavePoperties", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Saving display type....
        '''</summary>
        Friend ReadOnly Property StatusLabelSavingDisplay() As String
            Get
                Return ResourceManager.GetString("StatusLabelSavingDisplay", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Searching....
        '''</summary>
        Friend ReadOnly Property StatusLabelSearching() As String
            Get
                Return ResourceManager.GetString("StatusLabelSearching", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No.
        '''</summary>
        Friend ReadOnly Property StatusNo() As String
            Get
                Return ResourceManager.GetString("StatusNo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Yes.
        '''</summary>
        Friend ReadOnly Property StatusYes() As String
            Get
                Return ResourceManager.GetString("StatusYes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Yes-held.
        '''</summary>
        Friend ReadOnly Property StatusYesHeld() As String
            Get
                Return ResourceManager.GetString("StatusYesHeld", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Summary.
        '''</summary>
        Friend ReadOnly Property SummaryStatusReportLabel() As String
            Get
                Return ResourceManager.GetString("SummaryStatusReportLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Status Count Report.
        '''</summary>
        Friend ReadOnly Property SummaryStatusReportTitle() As String
            Get
                Return ResourceManager.GetString("SummaryStatusReportTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Surgery Code Lookup.
        '''</summary>
        Friend ReadOnly Property SurgeryCodeLookup() As String
            Get
                Return ResourceManager.GetString("SurgeryCodeLookup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property table_pencil() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_pencil", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property table_row_delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_row_delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property table_row_insert() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_row_insert", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property table_save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_save", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The password does not match the regular expression..
        '''</summary>
        Friend ReadOnly Property TestRegExpressionError() As String
            Get
                Return ResourceManager.GetString("TestRegExpressionError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Test Failed.
        '''</summary>
        Friend ReadOnly Property TestRegExpressionErrorTitle() As String
            Get
                Return ResourceManager.GetString("TestRegExpressionErrorTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The password matches the regular expression..
        '''</summary>
        Friend ReadOnly Property TestRegExpressionPass() As String
            Get
                Return ResourceManager.GetString("TestRegExpressionPass", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Test Passed.
        '''</summary>
        Friend ReadOnly Property TestRegExpressionPassTitle() As String
            Get
                Return ResourceManager.GetString("TestRegExpressionPassTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text files (*.txt)|*.txt|All files (*.*)|*.*.
        '''</summary>
        Friend ReadOnly Property TextFilter() As String
            Get
                Return ResourceManager.GetString("TextFilter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The number of questions cannot be larger than.
        '''</summary>
        Friend ReadOnly Property TooManyQuestions() As String
            Get
                Return ResourceManager.GetString("TooManyQuestions", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open an abstract before copying it..
        '''</summary>
        Friend ReadOnly Property UnableCopyAbstract() As String
            Get
                Return ResourceManager.GetString("UnableCopyAbstract", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy Abstract.
        '''</summary>
        Friend ReadOnly Property UnableCopyAbstractTitle() As String
            Get
                Return ResourceManager.GetString("UnableCopyAbstractTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The default reports cannot be changed. Save a copy under Reports\Custom and edit that..
        '''</summary>
        Friend ReadOnly Property UnableToCustomize() As String
            Get
                Return ResourceManager.GetString("UnableToCustomize", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A display type with this name already exists..
        '''</summary>
        Friend ReadOnly Property UniqueDisplayName() As String
            Get
                Return ResourceManager.GetString("UniqueDisplayName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Display Type Name.
        '''</summary>
        Friend ReadOnly Property UniqueDisplayNameTitle() As String
            Get
                Return ResourceManager.GetString("UniqueDisplayNameTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A project with this name already exists:.
        '''</summary>
        Friend ReadOnly Property UniqueProjectName() As String
            Get
                Return ResourceManager.GetString("UniqueProjectName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A section with this name already exists:.
        '''</summary>
        Friend ReadOnly Property UniqueSectionName() As String
            Get
                Return ResourceManager.GetString("UniqueSectionName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unknown record type:.
        '''</summary>
        Friend ReadOnly Property UnkRecType() As String
            Get
                Return ResourceManager.GetString("UnkRecType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unsaved abstract.
        '''</summary>
        Friend ReadOnly Property UnsavedAbstract() As String
            Get
                Return ResourceManager.GetString("UnsavedAbstract", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You are using the default password. Enter a new password..
        '''</summary>
        Friend ReadOnly Property UpdatePswd() As String
            Get
                Return ResourceManager.GetString("UpdatePswd", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property user_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("user_add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property user_delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("user_delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property user_go() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("user_go", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The user ID can contain only letters and numbers..
        '''</summary>
        Friend ReadOnly Property UserIDFormatError() As String
            Get
                Return ResourceManager.GetString("UserIDFormatError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The user ID must be 5 to 10 characters long..
        '''</summary>
        Friend ReadOnly Property UserIDSizeError() As String
            Get
                Return ResourceManager.GetString("UserIDSizeError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reset this user&apos;s password to the default password?.
        '''</summary>
        Friend ReadOnly Property UserPswdResetQues() As String
            Get
                Return ResourceManager.GetString("UserPswdResetQues", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The Collaborative Stage library version.
        '''</summary>
        Friend ReadOnly Property VerCheckCSVerDLLMSG() As String
            Get
                Return ResourceManager.GetString("VerCheckCSVerDLLMSG", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to does not match the version the database expects:.
        '''</summary>
        Friend ReadOnly Property VerCheckCSVerDLLMSG2() As String
            Get
                Return ResourceManager.GetString("VerCheckCSVerDLLMSG2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The EDITS library version.
        '''</summary>
        Friend ReadOnly Property VerCheckEDITSVerDLL() As String
            Get
                Return ResourceManager.GetString("VerCheckEDITSVerDLL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to does not match the version the database expects:.
        '''</summary>
        Friend ReadOnly Property VerCheckEDITSVerDLL2() As String
            Get
                Return ResourceManager.GetString("VerCheckEDITSVerDLL2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Version Check.
        '''</summary>
        Friend ReadOnly Property VerCheckVersionDLLTitle() As String
            Get
                Return ResourceManager.GetString("VerCheckVersionDLLTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property wand1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wand1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property wand_arrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wand_arrow", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property wand_pencil() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wand_pencil", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Wizard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Wizard", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to YYYY.
        '''</summary>
        Friend ReadOnly Property YearFormat() As String
            Get
                Return ResourceManager.GetString("YearFormat", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
