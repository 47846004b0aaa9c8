''' <summary>
''' Where the activity exports to, and what it does when the folder is missing or the file exists.
''' PathOptions and FilenameOptions hold an enum member's number as text, as CStr gives it.
''' </summary>
<Serializable>
Public Class DestinationOptions
    Public Property Path As String = ""
    Public Property Filename As String = ""
    Public Property PathOptions As String = CStr(PathWithNoDestinationOptions.CreateIt)
    Public Property FilenameOptions As String = CStr(FilenameAlreadyExistsOptions.Overwrite)

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As DestinationOptions = TryCast(obj, DestinationOptions)
        Return other IsNot Nothing AndAlso Path = other.Path AndAlso Filename = other.Filename AndAlso
            PathOptions = other.PathOptions AndAlso FilenameOptions = other.FilenameOptions
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return String.Join("|", Path, Filename, PathOptions, FilenameOptions).GetHashCode()
    End Function
End Class

''' <summary>The panel's choices if the destination path does not exist.</summary>
Public Enum PathWithNoDestinationOptions
    CreateIt = 0
    CreateItAndWarn = 1
    ReportError = 2
End Enum

''' <summary>The panel's choices if the destination file exists; numbered as FilenameOptions.</summary>
Public Enum FilenameAlreadyExistsOptions
    Overwrite = 0
    OverwriteWithWarning = 1
    OverwriteIfNewer = 2
    Rename = 3
    ReportError = 4
End Enum

''' <summary>The module's names for the same choices, by the same numbers.</summary>
Public Enum FilenameOptions
    OverwriteIfExists = 0
    OverwriteIfModified = 1
    OverwriteIfNewer = 2
    AppendNumbers = 3
    [Error] = 4
End Enum
