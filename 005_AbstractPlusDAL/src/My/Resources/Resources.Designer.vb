Option Strict On
Option Explicit On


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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AbstractPlus.DAL.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to There was an exception occurred while trying to display list items on the form. .
        '''</summary>
        Friend ReadOnly Property AddDisplayFieldsErrorMsg() As String
            Get
                Return ResourceManager.GetString("AddDisplayFieldsErrorMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error .
        '''</summary>
        Friend ReadOnly Property AddDisplayFieldsErrorMsgTitle() As String
            Get
                Return ResourceManager.GetString("AddDisplayFieldsErrorMsgTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There was an exception occurred while trying to add fields to be displayed..
        '''</summary>
        Friend ReadOnly Property AddDisplayFieldsExceptionMsg() As String
            Get
                Return ResourceManager.GetString("AddDisplayFieldsExceptionMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add User.
        '''</summary>
        Friend ReadOnly Property AddUserTitle() As String
            Get
                Return ResourceManager.GetString("AddUserTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Audit of DB permissions failed. Do you want to continue? .
        '''</summary>
        Friend ReadOnly Property AuditDBPermissionsFailed() As String
            Get
                Return ResourceManager.GetString("AuditDBPermissionsFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DB Access Check.
        '''</summary>
        Friend ReadOnly Property AuditDBPermissionsFailedTitle() As String
            Get
                Return ResourceManager.GetString("AuditDBPermissionsFailedTitle", resourceCulture)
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
        '''  Looks up a localized string similar to Copying files failed. Update cannot proceed..
        '''</summary>
        Friend ReadOnly Property CopyFailedMsg() As String
            Get
                Return ResourceManager.GetString("CopyFailedMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy Failed.
        '''</summary>
        Friend ReadOnly Property CopyFailedTitle() As String
            Get
                Return ResourceManager.GetString("CopyFailedTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to INSERT INTO auditLog (tableAffected, rowName, fieldChanged, valueBefore, valueAfter, updatedBy, updatedDate, transactionID, auditType) VALUES (&apos;{0}&apos;, &apos;{1}&apos;, &apos;{2}&apos;, &apos;{3}&apos;, &apos;{4}&apos;, &apos;{5}&apos;, &apos;{6}&apos;, {7}, &apos;{8}&apos;).
        '''</summary>
        Friend ReadOnly Property CreateAuditTable() As String
            Get
                Return ResourceManager.GetString("CreateAuditTable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Failed to create audit table. 
        '''</summary>
        Friend ReadOnly Property CreateAuditTableFailed() As String
            Get
                Return ResourceManager.GetString("CreateAuditTableFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Password.
        '''</summary>
        Friend ReadOnly Property DBPassword() As String
            Get
                Return ResourceManager.GetString("DBPassword", resourceCulture)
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
        '''  Looks up a localized string similar to A user with this ID already exists..
        '''</summary>
        Friend ReadOnly Property DupUserID() As String
            Get
                Return ResourceManager.GetString("DupUserID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Label.
        '''</summary>
        Friend ReadOnly Property LabelField() As String
            Get
                Return ResourceManager.GetString("LabelField", resourceCulture)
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
        '''  Looks up a localized string similar to Message.
        '''</summary>
        Friend ReadOnly Property MessageField() As String
            Get
                Return ResourceManager.GetString("MessageField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Note: Your input will be lost. Exiting Add mode.
        '''</summary>
        Friend ReadOnly Property SaveRecordFailureMsg() As String
            Get
                Return ResourceManager.GetString("SaveRecordFailureMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Failed.
        '''</summary>
        Friend ReadOnly Property SaveRecordFailureTitle() As String
            Get
                Return ResourceManager.GetString("SaveRecordFailureTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Type Unknown.
        '''</summary>
        Friend ReadOnly Property TypeUnknown() As String
            Get
                Return ResourceManager.GetString("TypeUnknown", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unknown Type.
        '''</summary>
        Friend ReadOnly Property UnknownType() As String
            Get
                Return ResourceManager.GetString("UnknownType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Updating db options failed.
        '''</summary>
        Friend ReadOnly Property UpdateDBOptionsMsg() As String
            Get
                Return ResourceManager.GetString("UpdateDBOptionsMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Update DB Options Failed.
        '''</summary>
        Friend ReadOnly Property UpdateDBOptionsTitle() As String
            Get
                Return ResourceManager.GetString("UpdateDBOptionsTitle", resourceCulture)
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

        '''<summary>
        '''  Looks up a localized string similar to Year Format.
        '''</summary>
        Friend ReadOnly Property YearFormatTitle() As String
            Get
                Return ResourceManager.GetString("YearFormatTitle", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
