' An edit panel that shows an ExportOptions value in radio buttons, check boxes, format and
' rotation combo boxes and a scale track bar, and writes user edits back to Value. Load copies the
' value into the controls while isLoading is set. Every change handler then calls Save, which
' builds a fresh ExportOptions from the controls. The radio and format handlers also enable or
' disable controls and set the panel height for the chosen format. A value change reported through
' OnValueChanged reloads all controls.
Imports Laserfiche.UI.EditPanel

Public Class ExportOptionsControl
    Inherits EditPanelControlBase

    ''' <summary>
    ''' Starts True, so events raised while InitializeComponent sets up the controls skip Save
    ''' before anything has been loaded.
    ''' </summary>
    Private isLoading As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Heights given to Me.Height for each export format. Full is used for every image format
    ''' except the PDF item.
    ''' </summary>
    Private Enum PanelHeight
        Full = 310
        ExportEdoc = 78
        ExportTextDoc = 122
        ExportPdfDoc = 190
    End Enum

    Protected Overrides Sub OnContextChanged()
        MyBase.OnContextChanged()
        RefreshContext()
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As Laserfiche.ComponentModel.PropertyValueChangedEventArgs)
        MyBase.OnValueChanged(e)
        ' Reloading on each value change keeps the controls in step with a value set from outside
        ' the panel.
        Load()
    End Sub

    Public Overrides Sub RefreshContext()
        MyBase.RefreshContext()
    End Sub

    Public Overrides Sub RefreshValue()
        MyBase.RefreshValue()
    End Sub

    Public Overrides Sub EditProperty()
        MyBase.EditProperty()
    End Sub

    Public Overrides Sub EditValue()
        MyBase.EditValue()
    End Sub

    Public Overrides Sub NotifyPanelShown()
        MyBase.NotifyPanelShown()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Public Sub Load()
        ' The control assignments below raise CheckedChanged, SelectedIndexChanged and
        ' ValueChanged. This flag makes those handlers skip saving.
        isLoading = True
        Try
            ' A Value that holds no ExportOptions, as on a new activity, shows a new activity's
            ' options.
            Dim options As ExportOptions = TryCast(Me.Value, ExportOptions)
            If options Is Nothing Then options = New ExportOptions()
            If options.Format = "Text" Then
                uxTextRadioButton.Checked = True
            ElseIf options.Format = "Electronic Document" Then
                uxEdocRadioButton.Checked = True
            Else
                ' Format must match an item text exactly, because Save stores
                ' uxFormatComboBox.Text. It is selected before the button is checked, so the
                ' layout that checking sets follows the loaded format.
                uxFormatComboBox.SelectedItem = options.Format
                Me.uxImagesRadioButton.Checked = True
            End If
            uxIncludeAnnotationsCheckBox.Checked = options.IncludeAnnotations
            uxIncludeStickyNotesCheckBox.Checked = options.IncludeStickyNotes
            uxBlackoutRedactionsCheckBox.Checked = options.BlackoutRedactions
            uxRotationComboBox.Text = options.ImageRotation
            ' ImageScale is stored at 500 times the track bar value, so 10000 gives position 20
            ' and the label "100%". CInt rounds a result that is not a whole number. A result
            ' outside the track bar's range throws, and the Finally still clears isLoading.
            uxScaleTrackBar.Value = CInt(options.ImageScale / 500)
            ScaleLabel.Text = (uxScaleTrackBar.Value * 5).ToString + "%"
        Finally
            ' Clearing the flag in Finally keeps a failed load from leaving every handler unable
            ' to save.
            isLoading = False
        End Try
    End Sub

    Public Overrides Sub Save()
        ' Saving halfway through Load would write partly loaded controls back into Value.
        If isLoading Then
            Return
        End If

        Dim options As New ExportOptions()
        Dim optionsOriginal As ExportOptions

        With options
            If uxTextRadioButton.Checked Then
                .Format = "Text"
            ElseIf uxEdocRadioButton.Checked Then
                .Format = "Electronic Document"
            Else
                .Format = uxFormatComboBox.Text
            End If
            .IncludeAnnotations = uxIncludeAnnotationsCheckBox.Checked
            .IncludeStickyNotes = uxIncludeStickyNotesCheckBox.Checked
            .BlackoutRedactions = uxBlackoutRedactionsCheckBox.Checked
            .ImageRotation = uxRotationComboBox.Text
            ' This is the inverse of Load's scaling, so position 20 is stored as 10000.
            .ImageScale = uxScaleTrackBar.Value * 500
        End With

        optionsOriginal = TryCast(Me.Value, ExportOptions)
        ' Value is replaced only when ExportOptions.Equals reports a difference. A Value that is
        ' not an ExportOptions compares against Nothing.
        If Not options.Equals(optionsOriginal) Then
            Me.Value = options
        End If
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxEdocRadioButton.CheckedChanged, uxTextRadioButton.CheckedChanged, uxImagesRadioButton.CheckedChanged
        ' Unchecking the previous button also raises CheckedChanged. Only the newly checked button
        ' runs the layout, so one switch lays out and saves once.
        If CType(sender, RadioButton).Checked Then
            Dim IsImageExportDocType As Boolean = False
            Dim IsMetaDataCheckboxEnabled As Boolean = True
            Dim IsRedactionCheckboxEnabled As Boolean = True
            Dim NewHeight As PanelHeight
            If uxTextRadioButton.Checked Then
                uxFormatComboBox.Visible = False
                IsImageExportDocType = False
                IsMetaDataCheckboxEnabled = False
                IsRedactionCheckboxEnabled = True
                NewHeight = PanelHeight.ExportTextDoc
            ElseIf uxEdocRadioButton.Checked Then
                uxFormatComboBox.Visible = False
                IsImageExportDocType = False
                IsMetaDataCheckboxEnabled = False
                IsRedactionCheckboxEnabled = False
                NewHeight = PanelHeight.ExportEdoc
            Else
                uxImagesRadioButton.Checked = True
                uxFormatComboBox.Visible = True
                IsMetaDataCheckboxEnabled = True
                IsRedactionCheckboxEnabled = True
                ' The PDF item gets the middle height and disables rotation and scale. Any other
                ' item, including empty text, gets Full.
                If uxFormatComboBox.Text = "PDF (color/grayscale)" Then
                    IsImageExportDocType = False
                    NewHeight = PanelHeight.ExportPdfDoc
                Else
                    IsImageExportDocType = True
                    NewHeight = PanelHeight.Full
                End If
            End If

            uxIncludeAnnotationsCheckBox.Enabled = IsMetaDataCheckboxEnabled
            uxIncludeStickyNotesCheckBox.Enabled = IsMetaDataCheckboxEnabled
            uxBlackoutRedactionsCheckBox.Enabled = IsRedactionCheckboxEnabled
            uxRotationComboBox.Enabled = IsImageExportDocType
            uxScaleTrackBar.Enabled = IsImageExportDocType
            ScaleLabel.Enabled = IsImageExportDocType
            Me.Height = NewHeight

            ' Outside Load, a format switch is saved at once.
            If Not isLoading Then
                Me.Save()
                Me.FormatLabel.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click is not raised when Load assigns Checked, so these boxes save only on user clicks. The
    ''' isLoading test still guards them.
    ''' </summary>
    Private Sub CheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxBlackoutRedactionsCheckBox.Click, uxIncludeAnnotationsCheckBox.Click, uxIncludeStickyNotesCheckBox.Click
        If isLoading Then
            Return
        End If

        Save()
    End Sub

    Private Sub FormatComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxFormatComboBox.SelectedIndexChanged
        Dim IsImageExportDocType As Boolean = False
        Dim NewHeight As Integer
        ' This applies the same PDF-versus-image rule as the Images branch of the radio handler.
        ' It runs here so that changing the list item alone re-lays out the panel.
        If uxFormatComboBox.Text = "PDF (color/grayscale)" Then
            IsImageExportDocType = False
            NewHeight = PanelHeight.ExportPdfDoc
        Else
            IsImageExportDocType = True
            NewHeight = PanelHeight.Full
        End If
        uxRotationComboBox.Enabled = IsImageExportDocType
        uxScaleTrackBar.Enabled = IsImageExportDocType
        ScaleLabel.Enabled = IsImageExportDocType
        Me.Height = NewHeight

        ' During Load the layout still follows the loaded format, since the Images button may
        ' already be checked and then raises nothing, but nothing is saved.
        If Not isLoading Then
            Save()
        End If
    End Sub

    ''' <summary>
    ''' Rotation is saved only when the list selection changes. Load sets Text directly, and the
    ''' flag blocks saving any change that raises.
    ''' </summary>
    Private Sub RotationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxRotationComboBox.SelectedIndexChanged
        If isLoading Then
            Return
        End If

        Save()
    End Sub

    ''' <summary>
    ''' The stored scale follows ValueChanged, while the percent label is updated only from Scroll.
    ''' </summary>
    Private Sub ScaleTrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxScaleTrackBar.ValueChanged
        If isLoading Then
            Return
        End If

        Save()
    End Sub

    Private Sub ScaleTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxScaleTrackBar.Scroll
        ' The label shows five times the position, so position 20 reads "100%". Load sets the
        ' label itself because it changes the value without scrolling.
        ScaleLabel.Text = (uxScaleTrackBar.Value * 5).ToString + "%"
    End Sub

End Class
