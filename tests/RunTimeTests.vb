Imports System.IO
Imports System.Workflow.ComponentModel
Imports DocumentExport.DocumentExport
Imports Laserfiche.Custom.Activities
Imports LFSO90Lib
Imports LogicNP.CryptoLicensing

''' <summary>
''' Runs DocumentExportActivity as the server does: published options, a context with a repository,
''' a starting entry and token values, and the workflow log read back.
''' </summary>
Public Class RunTimeTests
    Implements IDisposable

    ''' <summary>
    ''' A random folder under the temp path that does not yet exist, so tests can check whether a
    ''' run creates it; Dispose deletes it with everything inside.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        ' Every run test starts licensed; only the unlicensed test lowers the status, and Dispose
        ' restores the shared default.
        CryptoLicense.TestStatus = LicenseStatus.Valid
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CryptoLicense.TestStatus = LicenseStatus.NotValidated
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' ID 7 and name Invoice match the Entry ID and Entry Name token values Run provides; each
    ''' string becomes one page's text, and none gives a document with no pages.
    ''' </summary>
    Private Shared Function Document(ParamArray pages As String()) As LFDocument
        Dim result As New LFDocument With {.ID = 7, .Name = "Invoice", .LastChanged = Date.Now}
        result.Pages.Texts.AddRange(pages)
        Return result
    End Function

    ''' <summary>
    ''' Path and filename choices are given as numbers and stored as the strings the designer saves;
    ''' both default to 0, and files go straight into the test folder.
    ''' </summary>
    Private Function Destination(Optional filename As String = "Invoice", Optional pathOptions As Integer = 0, Optional filenameOptions As Integer = 0) As DestinationOptions
        Return New DestinationOptions With {.Path = _folder, .Filename = filename, .PathOptions = CStr(pathOptions), .FilenameOptions = CStr(filenameOptions)}
    End Function

    Private Function Run(entry As LFEntry, destination As DestinationOptions, Optional export As ExportOptions = Nothing, Optional activity As DocumentExportActivity = Nothing) As List(Of String)
        ' Without an activity given, a plain DocumentExportActivity runs, and the Text format is
        ' used when no export options are passed.
        activity = If(activity, New DocumentExportActivity())
        activity.DestinationOptions = destination
        activity.ExportOptions = If(export, New ExportOptions With {.Format = "Text"})
        Dim repository As New LFDatabase()
        repository.AddEntry(entry)
        ' The activity names no entry, so Execute falls back to this starting entry, which the run
        ' finds in the repository by its ID.
        Dim context As New ActivityExecutionContext With {.Repository = repository, .StartingEntry = New EntryInformation82 With {.Id = entry.ID}}
        ' Token values are keyed by bare name; %(name) text whose name is not here stays as typed.
        context.Tokens("Entry Name") = "Invoice"
        context.Tokens("Entry ID") = "7"
        activity.Execute(context)
        Return context.Log
    End Function

    ''' <summary>
    ''' Reads a file under the test folder; it throws when the file is absent, so each use also
    ''' checks that the run wrote it.
    ''' </summary>
    Private Function Written(name As String) As String
        Return File.ReadAllText(Path.Combine(_folder, name))
    End Function

    <Fact>
    Public Sub UnlicensedActivityReportsItAndWritesNothing()
        ' Lowered after the constructor raised it; the run logs only the licence error and creates
        ' no folder, so the licence is checked before any file work.
        CryptoLicense.TestStatus = LicenseStatus.Invalid
        Assert.Equal({"Error: This activity is not licensed or the evaluation period is over."}, Run(Document("one"), Destination()))
        Assert.False(Directory.Exists(_folder))
    End Sub

    <Fact>
    Public Sub TokensInPathAndFilenameAreResolved()
        ' Tokens resolve in both fields: the filename becomes "Invoice 7" with the Text extension
        ' added, and the path gains an Invoice subfolder that the run creates.
        Dim log As List(Of String) = Run(Document("one"), New DestinationOptions With {.Path = _folder & "/%(Entry Name)", .Filename = "%(Entry Name) %(Entry ID)"})
        Assert.Empty(log)
        Assert.Equal("one", Written("Invoice/Invoice 7.txt"))
    End Sub

    <Fact>
    Public Sub StartingEntryThatIsNoDocumentIsRefused()
        ' A bare LFEntry, not an LFDocument, is refused with one error and no folder is created.
        Assert.Equal({"Error: Starting entry must be a document."}, Run(New LFEntry With {.ID = 3, .Name = "Folder"}, Destination()))
        Assert.False(Directory.Exists(_folder))
    End Sub

    <Theory>
    <InlineData(PathWithNoDestinationOptions.CreateIt, Nothing)>
    <InlineData(PathWithNoDestinationOptions.CreateItAndWarn, "Warning: Export destination path '{0}\' was created.")>
    <InlineData(PathWithNoDestinationOptions.ReportError, "Error: Export destination path '{0}\' does not exist.")>
    Public Sub MissingDestinationFolderFollowsItsChoice(choice As PathWithNoDestinationOptions, message As String)
        Dim log As List(Of String) = Run(Document("one"), Destination(pathOptions:=choice))
        ' {0} is the test folder; a row with no message expects an empty log.
        Assert.Equal(If(message Is Nothing, {}, {String.Format(message, _folder)}), log)
        ' Only ReportError leaves the file unwritten; both create choices make the folder and
        ' export into it.
        Assert.Equal(choice <> PathWithNoDestinationOptions.ReportError, File.Exists(Path.Combine(_folder, "Invoice.txt")))
    End Sub

    <Fact>
    Public Sub ExistingDestinationFolderIsUsedWhateverTheChoice()
        ' With the folder already present, even the ReportError choice writes the file and logs
        ' nothing.
        Directory.CreateDirectory(_folder)
        Assert.Empty(Run(Document("one"), Destination(pathOptions:=PathWithNoDestinationOptions.ReportError)))
        Assert.Equal("one", Written("Invoice.txt"))
    End Sub

    <Theory>
    <InlineData(FilenameAlreadyExistsOptions.Overwrite, "new", Nothing)>
    <InlineData(FilenameAlreadyExistsOptions.OverwriteWithWarning, "new", "Warning: File '{0}\Invoice.txt' exists and was overwritten.")>
    <InlineData(FilenameAlreadyExistsOptions.ReportError, "old", "Error: File '{0}\Invoice.txt' already exists.")>
    Public Sub ExistingFileFollowsItsChoice(choice As FilenameAlreadyExistsOptions, content As String, message As String)
        Directory.CreateDirectory(_folder)
        File.WriteAllText(Path.Combine(_folder, "Invoice.txt"), "old")
        Dim log As List(Of String) = Run(Document("new"), Destination(filenameOptions:=choice))
        ' Overwrite replaces silently, OverwriteWithWarning replaces and warns, and ReportError
        ' keeps the old text and logs an error naming the full path.
        Assert.Equal(If(message Is Nothing, {}, {String.Format(message, _folder)}), log)
        Assert.Equal(content, Written("Invoice.txt"))
    End Sub

    <Fact>
    Public Sub ExistingFileIsOverwrittenOnlyByANewerDocument()
        Directory.CreateDirectory(_folder)
        File.WriteAllText(Path.Combine(_folder, "Invoice.txt"), "old")
        Dim older As LFDocument = Document("older")
        ' A day either side of the file just written keeps the LastChanged comparison clear of
        ' clock precision: the older document leaves the file alone, the newer one replaces it,
        ' and neither logs anything.
        older.LastChanged = Date.Now.AddDays(-1)
        Assert.Empty(Run(older, Destination(filenameOptions:=FilenameAlreadyExistsOptions.OverwriteIfNewer)))
        Assert.Equal("old", Written("Invoice.txt"))
        Dim newer As LFDocument = Document("newer")
        newer.LastChanged = Date.Now.AddDays(1)
        Assert.Empty(Run(newer, Destination(filenameOptions:=FilenameAlreadyExistsOptions.OverwriteIfNewer)))
        Assert.Equal("newer", Written("Invoice.txt"))
    End Sub

    <Fact>
    Public Sub ExistingFileIsKeptAndTheExportTakesTheNextFreeNumber()
        Directory.CreateDirectory(_folder)
        File.WriteAllText(Path.Combine(_folder, "Invoice.txt"), "old")
        File.WriteAllText(Path.Combine(_folder, "Invoice (1).txt"), "old")
        ' Invoice.txt and Invoice (1).txt are taken, so Rename writes Invoice (2).txt and leaves
        ' both existing files as they were.
        Assert.Empty(Run(Document("new"), Destination(filenameOptions:=FilenameAlreadyExistsOptions.Rename)))
        Assert.Equal("old", Written("Invoice.txt"))
        Assert.Equal("new", Written("Invoice (2).txt"))
    End Sub

    <Fact>
    Public Sub FilenameLosesInvalidCharactersAndKeepsAnExtensionItAlreadyHas()
        ' The slash is dropped from "In/voice", giving Invoice.txt.
        Run(Document("one"), Destination("In/voice"))
        Assert.Equal("one", Written("Invoice.txt"))
        ' An existing .TXT extension is kept in upper case rather than getting a second one.
        Run(Document("two"), Destination("Report.TXT"))
        ' Sorted so the check does not depend on the order GetFiles returns names.
        Assert.Equal({"Invoice.txt", "Report.TXT"}, Directory.GetFiles(_folder).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
    End Sub

    <Theory>
    <InlineData(True, True, "PDF layers=DocumentPages, DocumentDrawing redactions=CreateRedactionsAsBlackout pages=2")>
    <InlineData(False, False, "PDF layers=DocumentPages redactions=CreateRedactionsAsWhiteout pages=2")>
    Public Sub PdfGetsLayersAndRedactionsFromTheOptions(annotations As Boolean, blackout As Boolean, expected As String)
        ' Annotations add the DocumentDrawing layer and BlackoutRedactions picks blackout over
        ' whiteout; both pages go into one PDF.
        Dim export As New ExportOptions With {.Format = "PDF (color/grayscale)", .IncludeAnnotations = annotations, .BlackoutRedactions = blackout}
        Assert.Empty(Run(Document("one", "two"), Destination(), export))
        Assert.Equal(expected, Written("Invoice.pdf"))
    End Sub

    <Theory>
    <InlineData("TIFF Group IV (B&W only)", "No rotation", "TIF_G4 Rotate0")>
    <InlineData("TIFF JPEG (color/grayscale)", "90 degrees", "TIF_JPEG Rotate90")>
    <InlineData("TIFF-LZW (color/grayscale)", "180 degrees", "TIF_LZW Rotate180")>
    <InlineData("TIFF-LZW (color/grayscale)", "270 degrees", "TIF_LZW Rotate270")>
    Public Sub TiffFormatsWriteAllPagesToOneFileWithTheImageOptions(format As String, rotation As String, expected As String)
        ' Each TIFF format name maps to its own TIF code and each rotation text to a Rotate value;
        ' all pages go into one file with the scale and markup options.
        Dim export As New ExportOptions With {.Format = format, .ImageRotation = rotation, .ImageScale = 2500, .IncludeAnnotations = True, .IncludeStickyNotes = True}
        Assert.Empty(Run(Document("one", "two"), Destination(), export))
        Assert.Equal(expected & " scale=2500 annotations=True stickynotes=True blackout=False pages=1,2", Written("Invoice.tif"))
    End Sub

    <Theory>
    <InlineData("BMP (color/grayscale)", ".bmp", "BMP")>
    <InlineData("JPEG (color/grayscale)", ".jpg", "JPEG")>
    <InlineData("PNG (color/grayscale)", ".png", "PNG")>
    Public Sub PageFormatsWriteOneFilePerPage(format As String, extension As String, name As String)
        ' No ImageScale is set and 10000 is written; each page gets its own file named "Invoice,
        ' Page n", but a one-page document uses the filename alone.
        Dim export As New ExportOptions With {.Format = format, .BlackoutRedactions = True}
        Assert.Empty(Run(Document("one", "two"), Destination(), export))
        Assert.Equal(name & " Rotate0 scale=10000 annotations=False stickynotes=False blackout=True pages=1", Written("Invoice, Page 1" & extension))
        Assert.Equal(name & " Rotate0 scale=10000 annotations=False stickynotes=False blackout=True pages=2", Written("Invoice, Page 2" & extension))
        Assert.Empty(Run(Document("one"), Destination("Single"), export))
        Assert.Equal(name & " Rotate0 scale=10000 annotations=False stickynotes=False blackout=True pages=1", Written("Single" & extension))
    End Sub

    <Fact>
    Public Sub ExistingPageFilesFollowTheChoice()
        Directory.CreateDirectory(_folder)
        File.WriteAllText(Path.Combine(_folder, "Invoice, Page 1.png"), "old")
        Dim export As New ExportOptions With {.Format = "PNG (color/grayscale)"}
        ' ReportError stops at the existing page 1 file with one error and leaves that file
        ' unchanged.
        Assert.Equal({String.Format("Error: File '{0}\Invoice, Page 1.png' already exists.", _folder)}, Run(Document("one", "two"), Destination(filenameOptions:=FilenameAlreadyExistsOptions.ReportError), export))
        Assert.Equal("old", Written("Invoice, Page 1.png"))
        ' Rename keeps the old page 1 file and writes both pages under names with " (1)" added.
        Assert.Empty(Run(Document("one", "two"), Destination(filenameOptions:=FilenameAlreadyExistsOptions.Rename), export))
        Assert.Equal("old", Written("Invoice, Page 1.png"))
        Assert.EndsWith("pages=1", Written("Invoice, Page 1 (1).png"))
        Assert.EndsWith("pages=2", Written("Invoice, Page 2 (1).png"))
    End Sub

    <Fact>
    Public Sub TextWritesThePagesText()
        Assert.Empty(Run(Document("one", "two"), Destination()))
        ' Page texts are joined by Environment.NewLine with none after the last.
        Assert.Equal("one" & Environment.NewLine & "two", Written("Invoice.txt"))
    End Sub

    <Fact>
    Public Sub ElectronicDocumentKeepsItsOwnExtensionAndIsAnErrorWithoutOne()
        Dim export As New ExportOptions With {.Format = "Electronic Document"}
        Dim withFile As LFDocument = Document()
        ' The electronic file's own extension, docx, names the export, and its bytes are copied
        ' unchanged.
        withFile.ElectFile = New LFElectFile("docx", {1, 2, 3})
        Assert.Empty(Run(withFile, Destination(), export))
        Assert.Equal({1, 2, 3}, File.ReadAllBytes(Path.Combine(_folder, "Invoice.docx")))
        ' A document without an electronic file logs this error and no file is written under its
        ' name.
        Assert.Equal({"Error: Document 'Invoice' does not have a electronic document associated with it."}, Run(Document("one"), Destination("Other"), export))
        Assert.False(File.Exists(Path.Combine(_folder, "Other.docx")))
    End Sub

    <Fact>
    Public Sub DocumentWithoutPagesGetsAnEmptyFileAndAnError()
        ' With no pages the run still writes a zero-byte file at the usual path and logs an error
        ' naming document ID 7 and that path.
        Assert.Equal({String.Format("Error: Document ID 7 has no pages.  A zero byte file was exported to '{0}\Invoice.txt' instead.", _folder)}, Run(Document(), Destination()))
        Assert.Equal(0, New FileInfo(Path.Combine(_folder, "Invoice.txt")).Length)
    End Sub

    ''' <summary>Stands in for the module to hand back results in an order of its own.</summary>
    Private Class ResultsActivity
        Inherits DocumentExportActivity

        ''' <summary>
        ''' Execute creates the module from TaskModuleType, so overriding it swaps in ResultsModule
        ''' while the activity's own result handling still runs.
        ''' </summary>
        Public Overrides ReadOnly Property TaskModuleType As Type
            Get
                Return GetType(ResultsModule)
            End Get
        End Property
    End Class

    Private Class ResultsModule
        Inherits CustomTaskModuleBase

        Protected Overrides Sub OnExecute(options As CustomTaskOptions, results As List(Of Object))
            ' The lists are set errors first, so the log order below comes from the activity, not
            ' from the order they were filled.
            results.Add(New ActivityResults With {.ErrorList = New List(Of String) From {"e"}, .WarningList = New List(Of String) From {"w1", "w2"}, .InformationList = New List(Of String) From {"i"}})
        End Sub
    End Class

    <Fact>
    Public Sub ResultsReachTheLogAsInformationThenWarningsThenErrors()
        ' Information comes first, then each warning in list order, then errors.
        Assert.Equal({"Information: i", "Warning: w1", "Warning: w2", "Error: e"}, Run(Document("one"), Destination(), activity:=New ResultsActivity()))
    End Sub
End Class
