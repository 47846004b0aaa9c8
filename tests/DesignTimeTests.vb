Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports DocumentExport.DocumentExport
Imports DocumentExport.DocumentExport.DocumentExport
Imports Laserfiche.UI.EditPanel
Imports Laserfiche.Workflow.ComponentModel
Imports Laserfiche.Workflow.UI
Imports LogicNP.CryptoLicensing

''' <summary>
''' Plays the designer: the proxy sits in a workflow that provides the tokens Entry Name and Date,
''' and each panel is bound to its property as the designer binds it.
''' </summary>
Public Class DesignTimeTests
    Implements IDisposable

    ''' <summary>
    ''' The workflow the proxy sits in; its tokens are what the token boxes offer and what
    ''' validation checks each %(name) against.
    ''' </summary>
    Private ReadOnly _workflow As New Workflow()
    Private ReadOnly _proxy As New DocumentExportActivityProxy()
    ''' <summary>
    ''' Property names from ActivityPropertyChanged, in the order raised; tests clear it just before
    ''' the edits whose notifications they count.
    ''' </summary>
    Private ReadOnly _changes As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a fresh workflow providing
    ''' Entry Name and Date, a fresh proxy and an empty change list.
    ''' </summary>
    Public Sub New()
        _workflow.Tokens.AddRange({New Token("Entry Name"), New Token("Date")})
        _workflow.AddActivity(_proxy)
        AddHandler _workflow.ActivityPropertyChanged, Sub(sender, e) _changes.Add(e.PropertyName)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CryptoLicense.TestStatus = LicenseStatus.NotValidated
    End Sub

    ''' <summary>
    ''' Binds a new panel to one proxy property by name and loads that property's current value into
    ''' it, as the designer does when it opens a panel.
    ''' </summary>
    Private Function OpenPanel(Of T As {EditPanelControlBase, New})(propertyName As String) As T
        Dim result As New T()
        result.Context = New EditPanelContext(_proxy, propertyName)
        result.RefreshValue()
        Return result
    End Function

    ''' <summary>
    ''' Searches all nested children by control name; Single throws on a missing or duplicated name,
    ''' so a renamed control fails the test instead of being passed over.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(panel As Control, name As String) As T
        Return CType(panel.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Clicks as a user does, which raises Click as well as changing the control.</summary>
    Private Shared Sub Click(control As Control)
        ' OnClick is protected on Control, so it is found by reflection with the NonPublic and
        ' Instance flags and invoked with empty event arguments.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared ReadOnly DestinationButtons As String() = {"uxPathCreate", "uxPathCreateAndWarn", "uxPathReportError", "uxFilenameOverwrite", "uxFilenameOverwriteWarn", "uxFilenameOverwriteNewer", "uxFilenameRename", "uxFilenameReportError"}

    <Fact>
    Public Sub DestinationPanelShowsTheOptionsAndSavesEachEditAsNewOptions()
        ' Codes "1" and "3" belong to uxPathCreateAndWarn and uxFilenameRename, as the theory
        ' below pairs them, so those two buttons must load checked.
        _proxy.DestinationOptions = New DestinationOptions With {.Path = "C:\Out", .Filename = "%(Entry Name)", .PathOptions = "1", .FilenameOptions = "3"}
        Using panel As DestinationOptionsControl = OpenPanel(Of DestinationOptionsControl)("DestinationOptions")
            Dim pathBox As TokenTextboxWithMenu = Find(Of TokenTextboxWithMenu)(panel, "uxPathTokenBox")
            Assert.Equal("C:\Out", pathBox.Value)
            Assert.Equal("%(Entry Name)", Find(Of TokenTextboxWithMenu)(panel, "uxFilenameTokenBox").Value)
            Assert.True(Find(Of RadioButton)(panel, "uxPathCreateAndWarn").Checked)
            Assert.True(Find(Of RadioButton)(panel, "uxFilenameRename").Checked)
            Assert.Equal({"Entry Name", "Date"}, pathBox.Tokens.Select(Function(t) t.FullName))

            ' Kept to show that an edit saves a new DestinationOptions and leaves this one with
            ' its old values.
            Dim before As DestinationOptions = _proxy.DestinationOptions
            ' Drops the notifications from setting the options, so only the two edits below are
            ' counted.
            _changes.Clear()
            pathBox.Value = "D:\In"
            Find(Of RadioButton)(panel, "uxFilenameReportError").Checked = True
            ' The path edit and the filename button both reach the proxy: FilenameOptions becomes
            ' "4" for uxFilenameReportError while PathOptions stays "1".
            Assert.Equal(New DestinationOptions With {.Path = "D:\In", .Filename = "%(Entry Name)", .PathOptions = "1", .FilenameOptions = "4"}, _proxy.DestinationOptions)
            Assert.Equal({"DestinationOptions", "DestinationOptions"}, _changes)
            Assert.Equal(New DestinationOptions With {.Path = "C:\Out", .Filename = "%(Entry Name)", .PathOptions = "1", .FilenameOptions = "3"}, before)
        End Using
    End Sub

    ''' <summary>
    ''' Each row is a button and the codes it saves. Options start at path "2" and filename "0", so
    ''' a path button moves only PathOptions and a filename button only FilenameOptions;
    ''' uxFilenameOverwriteWarn, for example, leaves path "2" and saves filename "1".
    ''' </summary>
    <Theory>
    <InlineData("uxPathCreate", "0", "0")>
    <InlineData("uxPathCreateAndWarn", "1", "0")>
    <InlineData("uxPathReportError", "2", "0")>
    <InlineData("uxFilenameOverwrite", "2", "0")>
    <InlineData("uxFilenameOverwriteWarn", "2", "1")>
    <InlineData("uxFilenameOverwriteNewer", "2", "2")>
    <InlineData("uxFilenameRename", "2", "3")>
    <InlineData("uxFilenameReportError", "2", "4")>
    Public Sub EachDestinationChoiceIsSavedAndLoaded(button As String, pathOptions As String, filenameOptions As String)
        _proxy.DestinationOptions = New DestinationOptions With {.Path = "p", .Filename = "f", .PathOptions = "2", .FilenameOptions = "0"}
        Using panel As DestinationOptionsControl = OpenPanel(Of DestinationOptionsControl)("DestinationOptions")
            Find(Of RadioButton)(panel, button).Checked = True
        End Using
        Assert.Equal(New DestinationOptions With {.Path = "p", .Filename = "f", .PathOptions = pathOptions, .FilenameOptions = filenameOptions}, _proxy.DestinationOptions)
        ' A second panel loaded from the saved options must show the same button checked, so each
        ' code survives a save and a load.
        Using panel As DestinationOptionsControl = OpenPanel(Of DestinationOptionsControl)("DestinationOptions")
            Assert.True(Find(Of RadioButton)(panel, button).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ReadOnlyDestinationPanelDisablesItsInputs()
        Using panel As DestinationOptionsControl = OpenPanel(Of DestinationOptionsControl)("DestinationOptions")
            ' Read-only shows as ReadOnly on both token boxes and as disabled on every radio
            ' button.
            panel.ReadOnly = True
            Assert.True(Find(Of TokenTextboxWithMenu)(panel, "uxPathTokenBox").ReadOnly)
            Assert.True(Find(Of TokenTextboxWithMenu)(panel, "uxFilenameTokenBox").ReadOnly)
            Assert.All(DestinationButtons, Sub(name) Assert.False(Find(Of RadioButton)(panel, name).Enabled))
            panel.ReadOnly = False
            Assert.False(Find(Of TokenTextboxWithMenu)(panel, "uxPathTokenBox").ReadOnly)
            Assert.All(DestinationButtons, Sub(name) Assert.True(Find(Of RadioButton)(panel, name).Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub ExportPanelSavesEachEditAsNewOptions()
        ' Nothing is cleared before these edits, so the count of six below also shows that opening
        ' the panel raised no change.
        Using panel As ExportOptionsControl = OpenPanel(Of ExportOptionsControl)("ExportOptions")
            Find(Of ComboBox)(panel, "uxFormatComboBox").SelectedItem = "PNG (color/grayscale)"
            Click(Find(Of CheckBox)(panel, "uxIncludeAnnotationsCheckBox"))
            Click(Find(Of CheckBox)(panel, "uxIncludeStickyNotesCheckBox"))
            Click(Find(Of CheckBox)(panel, "uxBlackoutRedactionsCheckBox"))
            Find(Of ComboBox)(panel, "uxRotationComboBox").SelectedItem = "270 degrees"
            ' Track bar position 5 is saved as ImageScale 2500, the value the layout theory shows
            ' labelled 25%.
            Find(Of TrackBar)(panel, "uxScaleTrackBar").Value = 5
            Assert.Equal(New ExportOptions With {.Format = "PNG (color/grayscale)", .IncludeAnnotations = True, .IncludeStickyNotes = True,
                                                 .BlackoutRedactions = True, .ImageRotation = "270 degrees", .ImageScale = 2500}, _proxy.ExportOptions)
            ' Six edits, six notifications: format, three check boxes, rotation and scale each
            ' raise exactly one.
            Assert.Equal(6, _changes.Count)
            Click(Find(Of RadioButton)(panel, "uxTextRadioButton"))
            Assert.Equal("Text", _proxy.ExportOptions.Format)
            Click(Find(Of RadioButton)(panel, "uxEdocRadioButton"))
            Assert.Equal("Electronic Document", _proxy.ExportOptions.Format)
        End Using
    End Sub

    ''' <summary>
    ''' Each row gives a loaded format, the height the panel takes for it and whether annotations,
    ''' redactions and the image options are enabled: Text 122 with redactions only, Electronic
    ''' Document 78 with none, PDF 190 without image options, JPEG 310 with all.
    ''' </summary>
    <Theory>
    <InlineData("Text", 122, False, True, False)>
    <InlineData("Electronic Document", 78, False, False, False)>
    <InlineData("PDF (color/grayscale)", 190, True, True, False)>
    <InlineData("JPEG (color/grayscale)", 310, True, True, True)>
    Public Sub ExportPanelLayoutFollowsTheLoadedFormat(format As String, height As Integer, annotations As Boolean, redactions As Boolean, imageOptions As Boolean)
        _proxy.ExportOptions = New ExportOptions With {.Format = format, .ImageRotation = "180 degrees", .ImageScale = 2500}
        Using panel As ExportOptionsControl = OpenPanel(Of ExportOptionsControl)("ExportOptions")
            Assert.Equal(height, panel.Height)
            Assert.Equal(annotations, Find(Of CheckBox)(panel, "uxIncludeAnnotationsCheckBox").Enabled)
            Assert.Equal(redactions, Find(Of CheckBox)(panel, "uxBlackoutRedactionsCheckBox").Enabled)
            Assert.Equal(imageOptions, Find(Of ComboBox)(panel, "uxRotationComboBox").Enabled)
            Assert.Equal(imageOptions, Find(Of TrackBar)(panel, "uxScaleTrackBar").Enabled)
            ' Rotation and scale are loaded whatever the format, even where their controls are
            ' disabled; ImageScale 2500 shows as "25%".
            Assert.Equal("180 degrees", Find(Of ComboBox)(panel, "uxRotationComboBox").SelectedItem)
            Assert.Equal("25%", Find(Of Label)(panel, "ScaleLabel").Text)
            ' Loading the panel must write nothing back: the one change allowed is the proxy
            ' assignment made before the panel was opened.
            Assert.Empty(_changes.Skip(1))
        End Using
    End Sub

    <Fact>
    Public Sub ExportPanelLayoutFollowsTheChosenPageFormat()
        ' The layout follows a format picked in the combo box and a value assigned to the panel
        ' alike: BMP and TIFF-LZW take the 310-high image layout, PDF returns to 190 with rotation
        ' disabled.
        Using panel As ExportOptionsControl = OpenPanel(Of ExportOptionsControl)("ExportOptions")
            Find(Of ComboBox)(panel, "uxFormatComboBox").SelectedItem = "BMP (color/grayscale)"
            Assert.Equal(310, panel.Height)
            Assert.True(Find(Of ComboBox)(panel, "uxRotationComboBox").Enabled)
            Find(Of ComboBox)(panel, "uxFormatComboBox").SelectedItem = "PDF (color/grayscale)"
            Assert.Equal(190, panel.Height)
            Assert.False(Find(Of ComboBox)(panel, "uxRotationComboBox").Enabled)
            panel.Value = New ExportOptions With {.Format = "TIFF-LZW (color/grayscale)"}
            Assert.Equal(310, panel.Height)
            panel.Value = New ExportOptions With {.Format = "PDF (color/grayscale)"}
            Assert.Equal(190, panel.Height)
            Assert.False(Find(Of ComboBox)(panel, "uxRotationComboBox").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PanelsWithoutOptionsShowANewActivitysOptions()
        ' With both properties Nothing, the panels fall back to an empty path and the PDF format.
        _proxy.DestinationOptions = Nothing
        _proxy.ExportOptions = Nothing
        Using panel As DestinationOptionsControl = OpenPanel(Of DestinationOptionsControl)("DestinationOptions")
            Assert.Equal("", Find(Of TokenTextboxWithMenu)(panel, "uxPathTokenBox").Value)
        End Using
        Using panel As ExportOptionsControl = OpenPanel(Of ExportOptionsControl)("ExportOptions")
            Assert.Equal("PDF (color/grayscale)", Find(Of ComboBox)(panel, "uxFormatComboBox").SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub LicensePanelShowsTheLicenceStatus()
        ' The panel reads the licence status when it is opened; at the default NotValidated it
        ' shows the unlicensed message.
        Using panel As LicenseControl = OpenPanel(Of LicenseControl)("LicenseDialog")
            Assert.Equal("This activity is not licensed or the evaluation period is over.", Find(Of Label)(panel, "uxStatusLabel").Text)
        End Using
        ' TestStatus is shared by every licence and every test, which is why Dispose puts it back
        ' to NotValidated.
        CryptoLicense.TestStatus = LicenseStatus.Valid
        Using panel As LicenseControl = OpenPanel(Of LicenseControl)("LicenseDialog")
            Assert.Equal("This activity is licensed.", Find(Of Label)(panel, "uxStatusLabel").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ValidationReportsEmptyPathAndFilename()
        Assert.Equal({"The export destination path cannot be empty.", "The export destination filename cannot be empty."}, _proxy.Validate())
    End Sub

    <Fact>
    Public Sub ValidationReportsEachTokenTheWorkflowDoesNotProvide()
        ' Missing occurs once in each field and is reported once per field; "%(entry name)" is
        ' reported though the workflow provides "Entry Name", so token names match
        ' case-sensitively, while Date and Entry Name pass.
        _proxy.DestinationOptions = New DestinationOptions With {.Path = "C:\%(Date)\%(Missing)", .Filename = "%(Entry Name)%(Missing)%(entry name)"}
        Assert.Equal({"Token 'Missing' cannot be resolved in 'Path'.", "Token 'Missing' cannot be resolved in 'Filename'.", "Token 'entry name' cannot be resolved in 'Filename'."}, _proxy.Validate())
    End Sub

    <Fact>
    Public Sub ValidationIsRunAgainWhenTheWorkflowChanges()
        Dim other As New DocumentExportActivityProxy()
        _proxy.DestinationOptions = New DestinationOptions With {.Path = "C:\Out", .Filename = "%(Missing)"}
        _workflow.AddActivity(other)
        ' A plain property change on another activity leaves validation alone: no activity has
        ' errors yet, though the proxy already names a missing token.
        _workflow.UpdateActivity(other, "PropertyChanged")
        Assert.Empty(_workflow.ValidationErrors)
        ' ProvidedTokensChanged makes the workflow validate again, and the proxy's missing token
        ' is found.
        _workflow.UpdateActivity(other, "ProvidedTokensChanged")
        Assert.Equal({"Token 'Missing' cannot be resolved in 'Filename'."}, _workflow.ValidationErrors(_proxy))

        _workflow.Tokens.Add(New Token("Missing"))
        ' Adding the missing token and then moving an activity revalidates and clears the error;
        ' clearing the tokens and removing an activity brings it back, and only the filename is
        ' reported since C:\Out has no tokens.
        _workflow.MoveActivity(other, 0)
        Assert.Empty(_workflow.ValidationErrors(_proxy))
        _workflow.Tokens.Clear()
        _workflow.RemoveActivity(other)
        Assert.Equal({"Token 'Missing' cannot be resolved in 'Filename'."}, _workflow.ValidationErrors(_proxy))
    End Sub

    <Fact>
    Public Sub RenamingATokenRewritesPathAndFilenameAndRefreshesTheSummary()
        Dim summaries As Integer = 0
        AddHandler _proxy.SummaryRefreshed, Sub() summaries += 1
        _proxy.DestinationOptions = New DestinationOptions With {.Path = "C:\%(Date)\%(Entry Name)", .Filename = "%(Entry Name) %(Date)"}
        _changes.Clear()
        ' Every occurrence of %(Entry Name) is rewritten in both Path and Filename, while %(Date)
        ' is left as it was.
        _proxy.RenameToken("Entry Name", "Document Name")
        Assert.Equal("C:\%(Date)\%(Document Name)", _proxy.DestinationOptions.Path)
        Assert.Equal("%(Document Name) %(Date)", _proxy.DestinationOptions.Filename)
        Assert.Equal(1, summaries)
        Assert.Contains("DestinationOptions", _changes)

        _proxy.DestinationOptions = New DestinationOptions With {.Path = "C:\Out", .Filename = "%(Date)"}
        _proxy.RenameToken("Date", "Today")
        Assert.Equal("%(Today)", _proxy.DestinationOptions.Filename)
        ' Across this rename and the one before, the summary is refreshed only once more, giving
        ' two for the three renames.
        _proxy.RenameToken("Unused", "Other")
        Assert.Equal(2, summaries)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedLoadedAndPublished()
        _proxy.DestinationOptions = New DestinationOptions With {.Path = "C:\Out", .Filename = "%(Entry Name)", .PathOptions = "2", .FilenameOptions = "3"}
        Assert.True(_proxy.SetProperty("ExportOptions", New ExportOptions With {.Format = "Text", .BlackoutRedactions = True, .ImageScale = 500}))
        Assert.Equal({"EntryInformation", "DestinationOptions", "ExportOptions", "LicenseDialog"}, _proxy.GetPropertyNames())

        Dim xml As New StringWriter()
        ' Disposing the XmlWriter flushes it, so the StringWriter holds the whole document before
        ' it is read back.
        Using writer As XmlWriter = XmlWriter.Create(xml)
            _proxy.WriteXml(writer)
        End Using
        ' LicenseDialog starts as "stale" to show that ReadXml leaves it Nothing rather than
        ' keeping what the instance held.
        Dim loaded As New DocumentExportActivityProxy With {.LicenseDialog = "stale"}
        Using reader As XmlReader = XmlReader.Create(New StringReader(xml.ToString()))
            loaded.ReadXml(reader)
        End Using
        ' The loaded options are new objects, so these checks rely on DestinationOptions and
        ' ExportOptions comparing equal by content.
        Assert.Equal(_proxy.DestinationOptions, loaded.GetProperty("DestinationOptions"))
        Assert.Equal(_proxy.ExportOptions, loaded.GetProperty("ExportOptions"))
        Assert.Null(loaded.LicenseDialog)

        ' Publishing turns the loaded proxy into the DocumentExportActivity the server runs,
        ' carrying the same options.
        Dim activity As DocumentExportActivity = CType(New WorkflowProxyPublisher().Publish(loaded), DocumentExportActivity)
        Assert.Equal(_proxy.DestinationOptions, activity.DestinationOptions)
        Assert.Equal(_proxy.ExportOptions, activity.ExportOptions)
    End Sub
End Class
