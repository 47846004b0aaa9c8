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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DocumentExport.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to Cannot export document &apos;{{Document Name}}&apos; to {{export destination path and filename}}.  Error Message: {{error message}}.
        '''</summary>
        Friend ReadOnly Property DocumentExportErrorMessageFormat() As String
            Get
                Return ResourceManager.GetString("DocumentExportErrorMessageFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The directory &apos;{{path}}&apos; does not exist. The activity could not export the document.
        '''</summary>
        Friend ReadOnly Property DocumentExportFailureErrorMessageDirectoryDoesNotExistFormat() As String
            Get
                Return ResourceManager.GetString("DocumentExportFailureErrorMessageDirectoryDoesNotExistFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The activity failed to export the document to &apos;{{destination}}&apos;. Make sure the Windows user that Laserfiche Server is running as has write access to &apos;{{path}}&apos;..
        '''</summary>
        Friend ReadOnly Property DocumentExportFailureErrorMessageUnauthorizedAccessFormat() As String
            Get
                Return ResourceManager.GetString("DocumentExportFailureErrorMessageUnauthorizedAccessFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Can not export the document &apos;{{document name}}&apos;. The export settings contain an invalid Quality Level and could not be converted into an integer..
        '''</summary>
        Friend ReadOnly Property DocumentExportFailureErrorMessageUnqaulityIsNotInteger() As String
            Get
                Return ResourceManager.GetString("DocumentExportFailureErrorMessageUnqaulityIsNotInteger", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The activity could not export the PDF to &apos;{{PDF file path}}&apos;. The specified path already exists. The activity was configured to not overwrite existing files..
        '''</summary>
        Friend ReadOnly Property ExistingFileWithTheDocumentNameExistsFormat() As String
            Get
                Return ResourceManager.GetString("ExistingFileWithTheDocumentNameExistsFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Token &apos;{0}&apos; cannot be resolved in &apos;{1}&apos;..
        '''</summary>
        Friend ReadOnly Property ValidationError_TokenIsInvalid() As String
            Get
                Return ResourceManager.GetString("ValidationError_TokenIsInvalid", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
