''' <summary>
''' The format to export in and how pages are drawn. Format and ImageRotation hold the texts that
''' the Export Options panel lists; ImageScale is 500 per step of its scale track bar.
''' </summary>
<Serializable>
Public Class ExportOptions
    Public Property Format As String = "PDF (color/grayscale)"
    Public Property IncludeAnnotations As Boolean
    Public Property IncludeStickyNotes As Boolean
    Public Property BlackoutRedactions As Boolean
    Public Property ImageRotation As String = "No rotation"
    Public Property ImageScale As Integer = 10000

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As ExportOptions = TryCast(obj, ExportOptions)
        Return other IsNot Nothing AndAlso Format = other.Format AndAlso IncludeAnnotations = other.IncludeAnnotations AndAlso
            IncludeStickyNotes = other.IncludeStickyNotes AndAlso BlackoutRedactions = other.BlackoutRedactions AndAlso
            ImageRotation = other.ImageRotation AndAlso ImageScale = other.ImageScale
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return String.Join("|", Format, IncludeAnnotations, IncludeStickyNotes, BlackoutRedactions, ImageRotation, ImageScale).GetHashCode()
    End Function
End Class
