' Exports the workflow's starting repository document to a file in a chosen folder and format. The
' activity object holds destination and export option objects. SetTaskOptions resolves % tokens in
' the path and filename, then serializes both objects into the task options. The nested module's
' OnExecute deserializes them, checks the license and entry type, prepares the folder, and
' dispatches by format text to a whole-document, per-page, PDF or electronic-file export. The
' helpers report problems by adding strings to one shared ActivityResults object, which
' ProcessResults replays as tracked information, warnings and errors.
Option Strict Off
Imports Laserfiche.Custom.Activities
Imports Laserfiche.Workflow.Activity.Base
Imports Laserfiche.Workflow.Designer.Base
Imports System.IO
Imports System.Reflection
Imports DocumentProcessor90
Imports PdfExporter90
Imports LFSO90Lib
Imports LogicNP.CryptoLicensing

Namespace DocumentExport
	''' <summary>
	''' The activity holds the configured options, and TaskModuleType tells the base class which
	''' module to run. That module receives the options only in serialized form, through
	''' SetTaskOptions.
	''' </summary>
	Public Class DocumentExportActivity
        Inherits CustomSingleEntryTaskActivity

#Region "Fields and Properties"


		''' <summary>
		''' Both fields start with fresh instances, so a new activity already has option objects for
		''' SetTaskOptions to read. The setters below store whatever they are given, including
		''' Nothing, without a check.
		''' </summary>
		Private _destinationOptions As New DestinationOptions
		Private _exportOptions As New ExportOptions
		Private _licenseDialog As Object = Nothing

		''' <summary>
		''' SetTaskOptions stores the serialized options under these keys and OnExecute reads them
		''' back under the same keys. Both sides must use the same constant or the module receives
		''' no data for that option set.
		''' </summary>
		Protected Const DestinationOptionsPropertyName As String = "DestinationOptions"
		Protected Const ExportOptionsPropertyName As String = "ExportOptions"
		Protected Const LicenseDialogPropertyName As String = "LicenseDialog"

		''' <summary>
		''' The shared constructor runs once, before the first instance or shared member of this
		''' class is used. It registers the resolve handler for the whole AppDomain, not just for
		''' this type.
		''' </summary>
		Shared Sub New()
			AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
		End Sub

		''' <summary>
		''' The runtime calls this when an assembly cannot be bound. For a requested name containing
		''' the licensing library's name, it searches this assembly's embedded resources for one
		''' ending in that DLL name, reads it into a byte array and loads it from memory. For any
		''' other name, or when no resource matches, it returns Nothing, so the bind fails or falls
		''' to other handlers.
		''' </summary>
		Public Shared Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
			If args.Name.Contains("LogicNP.CryptoLicensing") Then
				Dim resourceName As String
				' Manifest resource names carry a namespace and folder prefix, which is why the
				' match uses EndsWith rather than equality.
				For Each resourceName In Assembly.GetExecutingAssembly().GetManifestResourceNames()
					If resourceName.EndsWith("LogicNP.CryptoLicensing.dll") Then
						Dim resourceStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
						Dim assemblyData As Byte() = New Byte(CInt(resourceStream.Length)) {}
						resourceStream.Read(assemblyData, 0, assemblyData.Length)
						' Returning the loaded assembly satisfies the pending bind request for the
						' licensing types.
						Return Assembly.Load(assemblyData)
					End If
				Next
			End If
			Return Nothing
		End Function

		Public Property DestinationOptions() As DestinationOptions
			Get
				Return Me._destinationOptions
			End Get
			Set(ByVal value As DestinationOptions)
				Me._destinationOptions = value
			End Set
		End Property

		Public Property ExportOptions() As ExportOptions
			Get
				Return Me._exportOptions
			End Get
			Set(ByVal value As ExportOptions)
				Me._exportOptions = value
			End Set
		End Property

		Public Property LicenseDialog() As Object
			Get
				Return Me._licenseDialog
			End Get
			Set(ByVal value As Object)
				Me._licenseDialog = value
			End Set
		End Property

		''' <summary>
		''' The base class uses this type to create the module whose OnExecute does the export.
		''' </summary>
		Public Overrides ReadOnly Property TaskModuleType() As System.Type
			Get
				Return GetType(DocumentExportActivityModule)
			End Get
		End Property

		Protected Overrides ReadOnly Property IsLongRunning() As Boolean
			Get
				Return MyBase.IsLongRunning
			End Get
		End Property

        ''' <summary>
        ''' This runs after the module finishes. It takes the ActivityResults that OnExecute adds on
        ''' every path reaching its end, and tracks each collected message in a fixed order:
        ''' information, then warnings, then errors. The Success flag is not read here.
        ''' </summary>
        Protected Overrides Sub ProcessResults(executionContext As System.Workflow.ComponentModel.ActivityExecutionContext, results As CustomTaskResults)
            Dim activityResults As ActivityResults = results.GetFirstResult(Of ActivityResults)()
            For Each information As String In activityResults.InformationList
                TrackInformation(information)
            Next

            For Each warning As String In activityResults.WarningList
                TrackWarning(warning)
            Next

            For Each e As String In activityResults.ErrorList
                TrackError(e)
            Next
        End Sub

        ''' <summary>
        ''' This runs before the module executes, and Path and Filename must not be Nothing or
        ''' Contains throws. Only text containing % goes to the token resolver, so plain values skip
        ''' that call. The resolved text is written back into this activity's own DestinationOptions
        ''' before serializing, so afterwards the properties hold resolved values, not the tokens.
        ''' </summary>
        Protected Overrides Sub SetTaskOptions(executionContext As System.Workflow.ComponentModel.ActivityExecutionContext, options As CustomTaskOptions)
            ' Resolve tokens in path and filename
			If (Me.DestinationOptions.Path.Contains("%")) Then
				Me.DestinationOptions.Path = Me.ResolveTokensInText(executionContext, Me.DestinationOptions.Path)
			End If

            If (Me.DestinationOptions.Filename.Contains("%")) Then
				Me.DestinationOptions.Filename = Me.ResolveTokensInText(executionContext, Me.DestinationOptions.Filename)
            End If

            ' The module deserializes new objects from these strings and works on its own copies.
            ' Changes it makes never reach this activity's properties, such as the trailing
            ' backslash, stripped characters or AppendNumbers renames.
            options.SetProperty(DestinationOptionsPropertyName, ObjectSerializer.Serialize(Me.DestinationOptions))
            options.SetProperty(ExportOptionsPropertyName, ObjectSerializer.Serialize(Me.ExportOptions))
        End Sub

#End Region

#Region "Inner Classes"

        ''' <summary>
        ''' The module has no fields of its own. Each helper receives the options and the shared
        ''' ActivityResults as parameters, and helpers may change the DestinationOptions object
        ''' passed to them.
        ''' </summary>
        Public Class DocumentExportActivityModule
            Inherits CustomTaskModuleBase

#Region "Methods"


            ''' <summary>
            ''' Opens a repository connection from the supplied authentication and rebuilds both
            ''' option objects. It then throws if the license status is not Valid or the starting
            ''' entry is not a document. The Catch below turns any exception into an error message,
            ''' and Success is computed from whether any error was collected, including errors the
            ''' helpers added without throwing.
            ''' </summary>
            Protected Overrides Sub OnExecute(options As CustomTaskOptions, results As List(Of Object))
                Dim license As CryptoLicense = Nothing
                Dim docX As LFDocument = Nothing
                Dim activityResults As New ActivityResults
                ' The Finally block disposes the document and license before Using disposes the
                ' connection wrapper, so the document is released while the connection is still
                ' open.
                Using connection As ConnectionWrapper = Me.OpenConnection90(options.AuthenticationInformation)
                    Try
                        Dim repository As ILFDatabase = connection.Database
                        Dim destinationOptions As DestinationOptions = ObjectSerializer.Deserialize(Of DestinationOptions)(options.GetProperty(DocumentExportActivity.DestinationOptionsPropertyName))
                        Dim exportOptions As ExportOptions = ObjectSerializer.Deserialize(Of ExportOptions)(options.GetProperty(DocumentExportActivity.ExportOptionsPropertyName))

                        license = ActivityLicense.CreateLicense
                        If license.Status <> LicenseStatus.Valid Then
                            Throw New Exception("This activity is not licensed or the evaluation period is over.")
                        End If

                        ' The entry is fetched once here to test its type and again below to keep
                        ' it. Any entry whose type is not a document stops the run with an error.
                        If repository.GetEntryByID(options.PrimaryEntry.Id).EntryType <> Entry_Type.ENTRY_TYPE_DOCUMENT Then
                            Throw New Exception("Starting entry must be a document.")
                        End If

                        ' docX is assigned only after the type check passes. If an earlier step
                        ' throws, the Finally sees Nothing and skips disposing it.
                        docX = repository.GetEntryByID(options.PrimaryEntry.Id)
                        ' Every later path is built by plain concatenation of Path and Filename,
                        ' so the separator must be present. For example, 'C:\Out' becomes
                        ' 'C:\Out\', and Filename 'Invoice' with PDF then gives
                        ' 'C:\Out\Invoice.pdf'.
                        If Not (destinationOptions.Path.EndsWith("\")) Then
                            destinationOptions.Path &= "\"
                        End If
                        ' Create export destination if option is selected
                        If (Not ValidatePath(destinationOptions, activityResults)) Then
                            ' ValidatePath returns False both when PathOptions is ReportError and when
                            ' creating the folder throws. Either case is reported as a missing
                            ' path.
                            Throw New Exception("Export destination path '" & destinationOptions.Path & "' does not exist.")
                        Else
                            ' Replace invalid characters
                            Dim invalidChars As Char() = Path.GetInvalidFileNameChars()
                            ' Invalid file-name characters are removed, not replaced, so 'A/B: 2'
                            ' becomes 'AB 2'. This runs on Filename only, so Path keeps its
                            ' separators.
                            For Each c As Char In invalidChars
                                destinationOptions.Filename = destinationOptions.Filename.Replace(c, "")
                            Next
                            ' The format is matched against exact display text. A value matching
                            ' none of these cases writes nothing and adds no error, so Success
                            ' stays True.
                            Select Case exportOptions.Format
                                Case "PDF (color/grayscale)"
                                    ' A PDF with no pages always becomes a zero-byte file, because
                                    ' ExportPDF has no writeEmptyFile switch.
                                    Me.ExportPDF(docX, destinationOptions, ".pdf", exportOptions, activityResults)

                                Case "TIFF Group IV (B&W only)"
                                    ' The TIFF variants and Text each write the whole document
                                    ' into one file. Passing True makes a page-less document
                                    ' produce a zero-byte placeholder instead.
                                    Me.ExportDocument(docX, destinationOptions, ".tif", Document_Format.TIF_G4, exportOptions, True, activityResults)

                                Case "TIFF JPEG (color/grayscale)"
                                    Me.ExportDocument(docX, destinationOptions, ".tif", Document_Format.TIF_JPEG, exportOptions, True, activityResults)

                                Case "TIFF-LZW (color/grayscale)"
                                    Me.ExportDocument(docX, destinationOptions, ".tif", Document_Format.TIF_LZW, exportOptions, True, activityResults)

                                Case "BMP (color/grayscale)"
                                    ' BMP, JPEG and PNG go through ExportPages, which writes a
                                    ' separate file for each page.
                                    Me.ExportPages(docX, destinationOptions, ".bmp", Document_Format.BMP, exportOptions, True, activityResults)

                                Case "JPEG (color/grayscale)"
                                    Me.ExportPages(docX, destinationOptions, ".jpg", Document_Format.JPEG, exportOptions, True, activityResults)

                                Case "PNG (color/grayscale)"
                                    Me.ExportPages(docX, destinationOptions, ".png", Document_Format.PNG, exportOptions, True, activityResults)

                                Case "Text"
                                    Me.ExportDocument(docX, destinationOptions, ".txt", Document_Format.Text, exportOptions, True, activityResults)

                                Case "Electronic Document"
                                    ' Check if document has an empty electronic document
                                    If docX.ElectFileSize = 0 Then
                                        ' An electronic file of size zero is reported as an error
                                        ' and nothing is written for this document.
                                        activityResults.ErrorList.Add("Document '" & docX.Name & "' does not have a electronic document associated with it.")
                                    Else
                                        ' The extension comes from the stored electronic file.
                                        ' Passing False means a document with no image pages still
                                        ' goes through the exporter instead of becoming an empty
                                        ' file.
                                        Me.ExportDocument(docX, destinationOptions, "." & CType(docX.ElectFile, ILFElectFile).Extension, Document_Format.Electronic, exportOptions, False, activityResults)
                                    End If

                            End Select
                        End If

                    Catch ex As Exception
                        ' Catch and log any exceptions in the export process. This allows the task to continue
                        ' processing all documents even though individual exports may fail.
                        activityResults.ErrorList.Add(ex.Message)
                    Finally
                        ' This runs whether or not the export succeeded. license is still Nothing
                        ' if deserialization or the connection step threw before it was created.
                        If license IsNot Nothing Then
                            license.Dispose()
                        End If
                        If docX IsNot Nothing Then
                            docX.Dispose()
                        End If
                    End Try
                End Using
                ' Success depends only on the error count. Warnings such as a created folder or an
                ' overwritten file do not fail the run, but the zero-byte export for a page-less
                ' document does, because it is recorded as an error.
                activityResults.Success = activityResults.ErrorList.Count = 0

                results.Add(activityResults)
            End Sub


            ''' <summary>
            ''' Decides whether the export may write to Path &amp; Filename &amp; extension, and
            ''' applies the FilenameOptions choice only when that file already exists. A missing
            ''' file passes. AppendNumbers may change destinationOptions.Filename, so callers must
            ''' build their full path from the object after this call returns. Each case compares
            ''' against CStr of an enum member, which is its numeric value as text, so the stored
            ''' option must hold that number to match. A value matching no case leaves pass True.
            ''' </summary>
            Private Function CheckFileOptions(ByVal docX As LFDocument, ByVal destinationOptions As DestinationOptions, ByVal extension As String, ByRef activityResults As ActivityResults) As Boolean
                Dim pass As Boolean = True
                ' The extension is added only when it is not already there, compared
                ' case-insensitively. Filename 'report.PDF' with '.pdf' stays as is, while
                ' 'report' becomes 'report.pdf'.
                Dim fullPath As String = destinationOptions.Path & destinationOptions.Filename
                ' Check if the file extension was already appened to the Filename token
                If Not fullPath.EndsWith(extension, True, System.Globalization.CultureInfo.CurrentCulture) Then
                    fullPath &= extension
                End If
                ' Check select filename options
                If File.Exists(fullPath) Then
                    Select Case destinationOptions.FilenameOptions
                        Case CStr(FilenameOptions.OverwriteIfExists)
                            ' Overwrite file
                            pass = True
                        ' This branch is reached only when the file exists, so the inner test
                        ' passes. This option therefore overwrites like OverwriteIfExists, and
                        ' also adds a warning.
                        Case CStr(FilenameOptions.OverwriteIfModified)
                            If File.Exists(fullPath) Then
                                pass = True
                                activityResults.WarningList.Add("File '" & fullPath & "' exists and was overwritten.")
                            End If
                        Case CStr(FilenameOptions.OverwriteIfNewer)
                            ' Check export document last modified date property against existing document last modified date
                            Dim destinationFileDateModified As DateTime = File.GetLastWriteTime(fullPath)
                            ' The existing file is kept when the document last changed before the
                            ' file's last write time. Equal times overwrite.
                            If docX.LastChanged < destinationFileDateModified Then
                                pass = False
                            Else
                                pass = True
                            End If
                        Case CStr(FilenameOptions.AppendNumbers)
                            ' Append number to the next available filename
                            Dim numberedFilename As String = ""
                            ' The loop tries 'name (1)', 'name (2)' and so on, up to 10000,
                            ' stopping at the first name whose file with the extension is absent.
                            ' For example, if 'Scan.tif' and 'Scan (1).tif' exist, Filename
                            ' becomes 'Scan (2)'.
                            For index As Integer = 1 To 10000
                                numberedFilename = destinationOptions.Filename & " (" & index.ToString() & ")"
                                If (Not File.Exists(destinationOptions.Path & numberedFilename & extension)) Then
                                    Exit For
                                End If
                            Next

                            If String.IsNullOrEmpty(numberedFilename) Then
                                pass = False
                                activityResults.ErrorList.Add("Unable to rename file '" & destinationOptions.Path & destinationOptions.Filename & ".")
                            Else
                                pass = True
                                destinationOptions.Filename = numberedFilename
                            End If
                        Case CStr(FilenameOptions.Error)
                            ' The Error option blocks the write and records an error, which makes
                            ' the whole run report failure.
                            pass = False
                            activityResults.ErrorList.Add("File '" & destinationOptions.Path & destinationOptions.Filename & extension & "' already exists.")
                    End Select
                End If

                Return pass
            End Function

            ''' <summary>
            ''' Writes the whole document to one file through DocumentExporter. A page-less document
            ''' with writeEmptyFile True goes to ExportEmptyDocument. Otherwise the method checks
            ''' file options, copies the annotation, sticky-note, redaction and scale settings, maps
            ''' the rotation text and exports. Exceptions are caught and recorded with a prefix, so
            ''' a failure here does not stop OnExecute.
            ''' </summary>
            Private Sub ExportDocument(ByVal docX As LFDocument, ByVal destinationOptions As DestinationOptions, ByVal extension As String, ByVal format As Document_Format, ByVal exportOptions As ExportOptions, ByVal writeEmptyFile As Boolean, ByRef activityResults As ActivityResults)
                If docX.PageCount = 0 And writeEmptyFile Then
                    ExportEmptyDocument(docX, destinationOptions, extension, activityResults)
                Else
                    Try
                        ' Check file overwrite options
                        If (Me.CheckFileOptions(docX, destinationOptions, extension, activityResults)) Then
                            ' Save the document
                            Dim exporter As New DocumentExporter
                            Dim fullPath As String = destinationOptions.Path & destinationOptions.Filename
                            If Not fullPath.EndsWith(extension, True, System.Globalization.CultureInfo.CurrentCulture) Then
                                fullPath &= extension
                            End If
                            exporter.Annotate = exportOptions.IncludeAnnotations
                            exporter.IncludeStickyNotes = exportOptions.IncludeStickyNotes
                            exporter.BlackoutRedactions = exportOptions.BlackoutRedactions
                            exporter.Scale = exportOptions.ImageScale

                            ' Rotation is stored as display text. Anything other than the three
                            ' listed angles, including Nothing, exports unrotated.
                            Select Case exportOptions.ImageRotation
                                Case "No rotation"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate0
                                Case "90 degrees"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate90
                                Case "180 degrees"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate180
                                Case "270 degrees"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate270
                                Case Else
                                    exporter.Rotation = Image_Rotation_Amount.Rotate0
                            End Select

                            exporter.Format = format
                            exporter.SourceDocument = docX
                            exporter.ExportToFile(fullPath)
                            exporter = Nothing
                        End If
                    Catch ex As Exception
                        activityResults.ErrorList.Add("Error in ExportDocument function. " + ex.Message)
                    End Try
                End If
            End Sub

            ''' <summary>
            ''' Creates an empty file in place of a document with no pages, under the same file
            ''' options as a real export. A successful write is still recorded as an error, so the
            ''' run reports failure even though a file exists.
            ''' </summary>
            Private Sub ExportEmptyDocument(ByVal docX As LFDocument, ByVal destinationOptions As DestinationOptions, ByVal extension As String, ByRef activityResults As ActivityResults)
                Try
                    ' Check file overwrite options
                    If (Me.CheckFileOptions(docX, destinationOptions, extension, activityResults)) Then
                        ' Save the document
                        Dim fullPath As String = destinationOptions.Path & destinationOptions.Filename
                        Dim fstream As System.IO.FileStream
                        Dim text As String = "" ' This zero-byte file will have no content
                        ' The encoding is built with its byte-order-mark flag set, but GetBytes
                        ' never emits the mark. Empty text therefore yields zero bytes and the
                        ' Write below is skipped.
                        Dim encoding As New System.Text.UTF8Encoding(True)
                        Dim info As Byte() = encoding.GetBytes(text)
                        If Not fullPath.EndsWith(extension, True, System.Globalization.CultureInfo.CurrentCulture) Then
                            fullPath &= extension
                        End If
                        ' File.Create truncates any existing file at this path, which is why
                        ' CheckFileOptions must approve the path first.
                        fstream = System.IO.File.Create(fullPath)
                        If info.Length > 0 Then
                            fstream.Write(info, 0, info.Length)
                        End If
                        fstream.Close()
                        activityResults.ErrorList.Add("Document ID " & docX.ID & " has no pages.  A zero byte file was exported to '" & fullPath & "' instead.")

                    End If
                Catch ex As Exception
                    activityResults.ErrorList.Add(ex.Message)
                End Try
            End Sub
            ''' <summary>
            ''' Writes one file per page. CheckFileOptions runs for each page with the name that page
            ''' is written to.
            ''' </summary>
            Private Sub ExportPages(ByVal docX As LFDocument, ByVal destinationOptions As DestinationOptions, ByVal extension As String, ByVal format As Document_Format, ByVal exportOptions As ExportOptions, ByVal writeEmptyFile As Boolean, ByRef activityResults As ActivityResults)
                If docX.PageCount = 0 And writeEmptyFile Then
                    ExportEmptyDocument(docX, destinationOptions, extension, activityResults)
                Else
                    Try
                        ' Save the document
                        Dim pageCollection As LFDocumentPages = docX.Pages
                        ' Pages are numbered from 1 to Count, and the same number is used for
                        ' MarkPageByIndex and the file name. The Try wraps the whole loop, so an
                        ' exception on one page stops all later pages.
                        For pageNumber As Integer = 1 To pageCollection.Count
                            Dim exporter As New DocumentExporter
                            Dim destinationName As String
                            ' A single-page document keeps the plain filename. With three pages
                            ' and Filename 'Scan', the files are 'Scan, Page 1.jpg' through 'Scan,
                            ' Page 3.jpg'.
                            If docX.PageCount = 1 Then
                                destinationName = destinationOptions.Filename
                            Else
                                destinationName = destinationOptions.Filename & ", Page " & pageNumber.ToString()
                            End If

                            ' Check file overwrite options on the name this page is written to.
                            ' AppendNumbers may rename it.
                            Dim pageOptions As New DestinationOptions With {.Path = destinationOptions.Path, .Filename = destinationName, .FilenameOptions = destinationOptions.FilenameOptions}
                            ' A separate options object is checked for each page. An AppendNumbers
                            ' rename then affects only this page, and the shared object keeps the
                            ' base filename for the next page. A page that fails the check is
                            ' skipped.
                            If Not Me.CheckFileOptions(docX, pageOptions, extension, activityResults) Then
                                Continue For
                            End If
                            ' The folder comes from the shared options and the possibly renamed
                            ' file name from the page copy.
                            Dim fullPath As String = destinationOptions.Path & pageOptions.Filename
                            If Not fullPath.EndsWith(extension, True, System.Globalization.CultureInfo.CurrentCulture) Then
                                fullPath &= extension
                            End If
                            exporter.Annotate = exportOptions.IncludeAnnotations
                            exporter.IncludeStickyNotes = exportOptions.IncludeStickyNotes
                            exporter.BlackoutRedactions = exportOptions.BlackoutRedactions
                            exporter.Scale = exportOptions.ImageScale

                            Select Case exportOptions.ImageRotation
                                Case "No rotation"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate0
                                Case "90 degrees"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate90
                                Case "180 degrees"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate180
                                Case "270 degrees"
                                    exporter.Rotation = Image_Rotation_Amount.Rotate270
                                Case Else
                                    exporter.Rotation = Image_Rotation_Amount.Rotate0
                            End Select

                            exporter.Format = format
                            ' The collection is unmarked and then only the current page is marked
                            ' before being handed to the exporter. This clears the mark left on
                            ' the previous page by the last iteration.
                            pageCollection.UnmarkAllPages()
                            pageCollection.MarkPageByIndex(pageNumber)
                            exporter.AddSourcePages(pageCollection)
                            exporter.ExportToFile(fullPath)
                            exporter = Nothing
                        Next
                    Catch ex As Exception
                        activityResults.ErrorList.Add("Error in ExportPages function. " + ex.Message)

                    End Try
                End If
            End Sub
            ''' <summary>
            ''' PDF output goes through PdfExporter rather than DocumentExporter. Its settings come
            ''' only from IncludeAnnotations and BlackoutRedactions, and the same CheckFileOptions
            ''' and zero-byte handling apply as for the other formats.
            ''' </summary>
            Private Sub ExportPDF(ByVal docX As LFDocument, ByVal destinationOptions As DestinationOptions, ByVal extension As String, ByVal exportOptions As ExportOptions, ByRef activityResults As ActivityResults)
                If docX.PageCount = 0 Then
                    ExportEmptyDocument(docX, destinationOptions, extension, activityResults)
                Else
                    Try
                        ' Check file overwrite options
                        If (Me.CheckFileOptions(docX, destinationOptions, extension, activityResults)) Then
                            ' Save the document
                            Dim fullPath As String = destinationOptions.Path & destinationOptions.Filename
                            Dim options As New PdfExporter90.ExportOptions

                            'Layers
                            Dim layers As Integer = PdfExporter90.DocumentLayers.DocumentPages + IIf(exportOptions.IncludeAnnotations, PdfExporter90.DocumentLayers.DocumentDrawing, 0)
                            If Not fullPath.EndsWith(extension, True, System.Globalization.CultureInfo.CurrentCulture) Then
                                fullPath &= extension
                            End If
                            options.SetLayers(layers)

                            'Redactions
                            options.SetRedactionOption(CType(IIf(exportOptions.BlackoutRedactions, PdfExporter90.RedactionOptions.CreateRedactionsAsBlackout, PdfExporter90.RedactionOptions.CreateRedactionsAsWhiteout), PdfExporter90.RedactionOptions))

                            Dim exporter As New PdfExporter90.PdfExporter(options)
                            exporter.ExportPagesToFile(docX, fullPath)

                        End If
                    Catch ex As Exception
                        activityResults.ErrorList.Add("Error in ExportPdf function. " + ex.Message)
                    End Try
                End If
            End Sub

            ''' <summary>
            ''' Select Case True takes the first true case, so an existing folder passes whatever
            ''' PathOptions is. CreateIt creates the folder silently, CreateItAndWarn creates it with a
            ''' warning, and ReportError fails. Any other value gives False.
            ''' </summary>
            Private Function ValidatePath(ByVal destinationOptions As DestinationOptions, ByRef activityResults As ActivityResults) As Boolean
                ' pass starts False, so an exception from Directory.Exists or CreateDirectory, or
                ' an unmatched PathOptions value, returns False.
                Dim pass As Boolean = False
                Try
                    Select Case True
                        Case Directory.Exists(destinationOptions.Path)
                            ' path exists, lets proceed
                            pass = True
                        ' CreateDirectory also creates every missing parent folder, so a path
                        ' several levels deep is built in one call.
                        Case (destinationOptions.PathOptions = PathWithNoDestinationOptions.CreateIt)
                            ' create directory quietly
                            Directory.CreateDirectory(destinationOptions.Path)
                            pass = True
                        Case (destinationOptions.PathOptions = PathWithNoDestinationOptions.CreateItAndWarn)
                            Directory.CreateDirectory(destinationOptions.Path)
                            ' The created folder is reported only as a warning, so it does not
                            ' affect Success.
                            activityResults.WarningList.Add("Export destination path '" & destinationOptions.Path & "' was created.")
                            pass = True
                        Case (destinationOptions.PathOptions = PathWithNoDestinationOptions.ReportError) 'Error
                            pass = False
                    End Select
                Catch ex As Exception
                    pass = False
                End Try

                Return pass
            End Function

#End Region

        End Class

#End Region

    End Class

End Namespace
