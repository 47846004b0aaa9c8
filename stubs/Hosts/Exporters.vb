' Stand-ins for the renderers (DocumentProcessor90 and PdfExporter90). Nothing here draws a page:
' each exporter writes what it can (an electronic file's bytes, the pages' text) and, for an image
' or PDF, one line that names every option it was given and the pages it took.

Imports LFSO90Lib

Namespace DocumentProcessor90

    Public Enum Document_Format
        TIF_G4
        TIF_JPEG
        TIF_LZW
        BMP
        JPEG
        PNG
        Text
        Electronic
    End Enum

    Public Enum Image_Rotation_Amount
        Rotate0
        Rotate90
        Rotate180
        Rotate270
    End Enum

    Public Class DocumentExporter
        Private _document As LFDocument
        Private _sourcePages As LFDocumentPages
        Private ReadOnly _pageNumbers As New List(Of Integer)

        Public Property Annotate As Boolean
        Public Property IncludeStickyNotes As Boolean
        Public Property BlackoutRedactions As Boolean
        Public Property Scale As Integer
        Public Property Rotation As Image_Rotation_Amount
        Public Property Format As Document_Format

        ''' <summary>Exports every page of the document.</summary>
        Public Property SourceDocument As LFDocument
            Get
                Return _document
            End Get
            Set(value As LFDocument)
                _document = value
                _sourcePages = value.Pages
                _pageNumbers.AddRange(Enumerable.Range(1, value.PageCount))
            End Set
        End Property

        ''' <summary>Exports the pages that are marked now.</summary>
        Public Sub AddSourcePages(pages As LFDocumentPages)
            _sourcePages = pages
            _pageNumbers.AddRange(pages.Marked)
        End Sub

        Public Sub ExportToFile(path As String)
            Select Case Format
                Case Document_Format.Electronic
                    IO.File.WriteAllBytes(path, _document.ElectFile.Data)
                Case Document_Format.Text
                    IO.File.WriteAllText(path, String.Join(Environment.NewLine, _pageNumbers.Select(Function(p) _sourcePages.Texts(p - 1))))
                Case Else
                    ' Every format other than Electronic and Text, which includes the TIF, BMP,
                    ' JPEG and PNG image formats, gets a one-line text file here, where a real
                    ' renderer writes an image in that format.
                    IO.File.WriteAllText(path, String.Format("{0} {1} scale={2} annotations={3} stickynotes={4} blackout={5} pages={6}",
                        Format, Rotation, Scale, Annotate, IncludeStickyNotes, BlackoutRedactions, String.Join(",", _pageNumbers)))
            End Select
        End Sub
    End Class

End Namespace

Namespace PdfExporter90

    <Flags>
    Public Enum DocumentLayers
        DocumentPages = 1
        DocumentDrawing = 2
    End Enum

    Public Enum RedactionOptions
        CreateRedactionsAsBlackout
        CreateRedactionsAsWhiteout
    End Enum

    Public Class ExportOptions
        Friend Layers As DocumentLayers
        Friend Redactions As RedactionOptions

        Public Sub SetLayers(layers As Integer)
            Me.Layers = CType(layers, DocumentLayers)
        End Sub

        Public Sub SetRedactionOption(redactions As RedactionOptions)
            Me.Redactions = redactions
        End Sub
    End Class

    Public Class PdfExporter
        Private ReadOnly _options As ExportOptions

        Public Sub New(options As ExportOptions)
            _options = options
        End Sub

        Public Sub ExportPagesToFile(document As LFDocument, path As String)
            ' Unlike a real PDF export, no PDF is made here. The line holds only the layer flags,
            ' the redaction choice and the document's full PageCount, so a page selection never
            ' shows in it.
            IO.File.WriteAllText(path, String.Format("PDF layers={0} redactions={1} pages={2}", _options.Layers, _options.Redactions, document.PageCount))
        End Sub
    End Class

End Namespace
