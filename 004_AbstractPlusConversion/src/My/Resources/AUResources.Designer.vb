Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class AUResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AbstractPlus.Conversion.AUResources", GetType(AUResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property AddDisplayFieldsExceptionMsg() As String
            Get
                Return ResourceManager.GetString("AddDisplayFieldsExceptionMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AddUserTitle() As String
            Get
                Return ResourceManager.GetString("AddUserTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AuditDBPermissionsFailed() As String
            Get
                Return ResourceManager.GetString("AuditDBPermissionsFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AuditDBPermissionsFailedTitle() As String
            Get
                Return ResourceManager.GetString("AuditDBPermissionsFailedTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContactSupportMsg() As String
            Get
                Return ResourceManager.GetString("ContactSupportMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContactSupportMsg1() As String
            Get
                Return ResourceManager.GetString("ContactSupportMsg1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContactSupportTitle() As String
            Get
                Return ResourceManager.GetString("ContactSupportTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContactSupportTitle1() As String
            Get
                Return ResourceManager.GetString("ContactSupportTitle1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CopyFailedMsg() As String
            Get
                Return ResourceManager.GetString("CopyFailedMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CopyFailedTitle() As String
            Get
                Return ResourceManager.GetString("CopyFailedTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CreateAuditTable() As String
            Get
                Return ResourceManager.GetString("CreateAuditTable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CreateAuditTableFailed() As String
            Get
                Return ResourceManager.GetString("CreateAuditTableFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBPassword() As String
            Get
                Return ResourceManager.GetString("DBPassword", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBTypeAccess() As String
            Get
                Return ResourceManager.GetString("DBTypeAccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBTypeSQLServer() As String
            Get
                Return ResourceManager.GetString("DBTypeSQLServer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DupUserID() As String
            Get
                Return ResourceManager.GetString("DupUserID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportConvertMsg() As String
            Get
                Return ResourceManager.GetString("ImportConvertMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportConvertMsgTitle() As String
            Get
                Return ResourceManager.GetString("ImportConvertMsgTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LabelField() As String
            Get
                Return ResourceManager.GetString("LabelField", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LanguageEnglishType() As String
            Get
                Return ResourceManager.GetString("LanguageEnglishType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MessageField() As String
            Get
                Return ResourceManager.GetString("MessageField", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveRecordFailureMsg() As String
            Get
                Return ResourceManager.GetString("SaveRecordFailureMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveRecordFailureMsg1() As String
            Get
                Return ResourceManager.GetString("SaveRecordFailureMsg1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveRecordFailureTitle() As String
            Get
                Return ResourceManager.GetString("SaveRecordFailureTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TypeUnknown() As String
            Get
                Return ResourceManager.GetString("TypeUnknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnknownType() As String
            Get
                Return ResourceManager.GetString("UnknownType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UpdateDBOptionsMsg() As String
            Get
                Return ResourceManager.GetString("UpdateDBOptionsMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UpdateDBOptionsTitle() As String
            Get
                Return ResourceManager.GetString("UpdateDBOptionsTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YearFormat() As String
            Get
                Return ResourceManager.GetString("YearFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YearFormatTitle() As String
            Get
                Return ResourceManager.GetString("YearFormatTitle", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
