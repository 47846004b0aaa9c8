' Stand-in for the repository's object library (LFSO90Lib): an in-memory repository of folders and
' documents. A document holds its pages' text and, if it has one, an electronic file.

Namespace LFSO90Lib

    Public Enum Entry_Type
        ENTRY_TYPE_FOLDER
        ENTRY_TYPE_DOCUMENT
    End Enum

    Public Interface ILFDatabase
        Function GetEntryByID(id As Integer) As LFEntry
    End Interface

    Public Class LFDatabase
        Implements ILFDatabase

        Private ReadOnly _entries As New Dictionary(Of Integer, LFEntry)

        Public Sub AddEntry(entry As LFEntry)
            _entries.Add(entry.ID, entry)
        End Sub

        Public Function GetEntryByID(id As Integer) As LFEntry Implements ILFDatabase.GetEntryByID
            If Not _entries.ContainsKey(id) Then Throw New ArgumentException("Entry " & id & " does not exist.")
            Return _entries(id)
        End Function
    End Class

    ''' <summary>A folder, or the base of a document.</summary>
    Public Class LFEntry
        Implements IDisposable

        Public Property ID As Integer
        Public Property Name As String

        Public ReadOnly Property EntryType As Entry_Type
            Get
                Return If(TypeOf Me Is LFDocument, Entry_Type.ENTRY_TYPE_DOCUMENT, Entry_Type.ENTRY_TYPE_FOLDER)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class LFDocument
        Inherits LFEntry

        Public Property Pages As New LFDocumentPages
        Public Property LastChanged As DateTime
        Public Property ElectFile As ILFElectFile

        Public ReadOnly Property PageCount As Integer
            Get
                Return Pages.Count
            End Get
        End Property

        Public ReadOnly Property ElectFileSize As Long
            Get
                Return If(ElectFile Is Nothing, 0, ElectFile.Data.Length)
            End Get
        End Property
    End Class

    Public Interface ILFElectFile
        ReadOnly Property Extension As String
        ReadOnly Property Data As Byte()
    End Interface

    Public Class LFElectFile
        Implements ILFElectFile

        Public Sub New(extension As String, data As Byte())
            Me.Extension = extension
            Me.Data = data
        End Sub

        Public ReadOnly Property Extension As String Implements ILFElectFile.Extension
        Public ReadOnly Property Data As Byte() Implements ILFElectFile.Data
    End Class

    ''' <summary>The pages of a document, each holding its text. Pages are marked by 1-based index.</summary>
    Public Class LFDocumentPages
        Public ReadOnly Property Texts As New List(Of String)
        Friend ReadOnly Marked As New SortedSet(Of Integer)

        Public ReadOnly Property Count As Integer
            Get
                Return Texts.Count
            End Get
        End Property

        Public Sub UnmarkAllPages()
            Marked.Clear()
        End Sub

        Public Sub MarkPageByIndex(index As Integer)
            If index < 1 OrElse index > Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
            Marked.Add(index)
        End Sub
    End Class

End Namespace
