' Shows a DestinationOptions value as two token boxes, one for the path and one for the filename,
' and two radio groups: one for when the destination path is missing and one for when the filename
' already exists. Load copies the bound Value into the controls. A token box change or a newly
' checked radio button calls Save, which rebuilds a DestinationOptions from every control and
' assigns it back to Value only when it differs. The _allowEdit flag stays false during Load, so
' events raised while the controls are being filled do not save a half-filled form. RefreshContext
' gives both boxes the tokens of the current activity proxy.
Option Strict On
Option Explicit On
Option Infer Off

Partial Public Class DestinationOptionsControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase

    ''' <summary>
    ''' Gate for both change handlers; it starts false, so events raised before the first Load
    ''' finishes do not write back to Value.
    ''' </summary>
    Private _allowEdit As Boolean = False

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            If MyBase.ReadOnly <> value Then
                MyBase.ReadOnly = value
                ' The token boxes become read-only and each radio button is disabled, so every
                ' editing control follows the panel's ReadOnly state.
                Me.uxPathTokenBox.ReadOnly = Me.ReadOnly
                Me.uxFilenameTokenBox.ReadOnly = Me.ReadOnly
                Me.uxPathCreate.Enabled = Not Me.ReadOnly
                Me.uxPathCreateAndWarn.Enabled = Not Me.ReadOnly
                Me.uxPathReportError.Enabled = Not Me.ReadOnly
                Me.uxFilenameOverwrite.Enabled = Not Me.ReadOnly
                Me.uxFilenameOverwriteNewer.Enabled = Not Me.ReadOnly
                Me.uxFilenameOverwriteWarn.Enabled = Not Me.ReadOnly
                Me.uxFilenameRename.Enabled = Not Me.ReadOnly
                Me.uxFilenameReportError.Enabled = Not Me.ReadOnly
            End If
        End Set
    End Property

    Public Overrides Sub RefreshContext()
        MyBase.RefreshContext()
        ' Tokens from an earlier context are cleared first, so a missing context or a non-proxy
        ' instance leaves both boxes without proxy tokens rather than stale ones.
        Me.uxPathTokenBox.ClearProxyTokens()
        Me.uxFilenameTokenBox.ClearProxyTokens()
        If Me.Context IsNot Nothing AndAlso TypeOf Me.Context.Instance Is Laserfiche.Workflow.ComponentModel.IActivityProxyEx Then
            Me.uxPathTokenBox.SetProxyTokens(CType(Me.Context.Instance, Laserfiche.Workflow.ComponentModel.IActivityProxyEx))
            Me.uxFilenameTokenBox.SetProxyTokens(CType(Me.Context.Instance, Laserfiche.Workflow.ComponentModel.IActivityProxyEx))
        End If

        ' Reparsing runs in every case, so text already in the boxes is read again against the
        ' token set just installed or cleared.
        Me.uxPathTokenBox.TextBox.ReparseTokens()
        Me.uxFilenameTokenBox.TextBox.ReparseTokens()
    End Sub

    Protected Overrides Sub OnContextChanged()
        MyBase.OnContextChanged()
        Me.RefreshContext()
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As Laserfiche.ComponentModel.PropertyValueChangedEventArgs)
        ' The controls are refilled from the new value before the base handling runs.
        Me.Load()
        MyBase.OnValueChanged(e)
    End Sub

    Public Sub Load()
        ' Cleared before any control is set; the Finally block sets it back to true even if
        ' loading throws, so the handlers are not left switched off.
        _allowEdit = False
        Me.SuspendLayout()
        Try
            Dim options As DestinationOptions = TryCast(Me.Value, DestinationOptions)
            ' A Value that holds no options, as on a new activity, shows a new activity's options.
            If options Is Nothing Then options = New DestinationOptions()
            Me.uxPathTokenBox.Value = options.Path
            Me.uxFilenameTokenBox.Value = options.Filename

            ' Each case compares with the string form of an enum member; a string that matches no
            ' case leaves that radio group as the previous load or the user left it.
            Select Case options.PathOptions
                Case CStr(PathWithNoDestinationOptions.CreateIt)
                    Me.uxPathCreate.Checked = True
                Case CStr(PathWithNoDestinationOptions.CreateItAndWarn)
                    Me.uxPathCreateAndWarn.Checked = True
                Case CStr(PathWithNoDestinationOptions.ReportError)
                    Me.uxPathReportError.Checked = True
            End Select

            Select Case options.FilenameOptions
                Case CStr(FilenameAlreadyExistsOptions.Overwrite)
                    Me.uxFilenameOverwrite.Checked = True
                Case CStr(FilenameAlreadyExistsOptions.OverwriteIfNewer)
                    Me.uxFilenameOverwriteNewer.Checked = True
                Case CStr(FilenameAlreadyExistsOptions.OverwriteWithWarning)
                    Me.uxFilenameOverwriteWarn.Checked = True
                Case CStr(FilenameAlreadyExistsOptions.Rename)
                    Me.uxFilenameRename.Checked = True
                Case CStr(FilenameAlreadyExistsOptions.ReportError)
                    Me.uxFilenameReportError.Checked = True
            End Select
        Finally
            Me.ResumeLayout()
            _allowEdit = True
        End Try
    End Sub

    Public Overrides Sub Save()
        Dim saveValue As New DestinationOptions() With
           {
               .Path = Me.uxPathTokenBox.Value,
               .Filename = Me.uxFilenameTokenBox.Value
           }

        ' Select Case True takes the first checked button in the listed order; if none is checked,
        ' PathOptions keeps the value a new DestinationOptions starts with.
        Select Case True
            Case Me.uxPathCreate.Checked
                saveValue.PathOptions = CStr(PathWithNoDestinationOptions.CreateIt)
            Case Me.uxPathCreateAndWarn.Checked
                saveValue.PathOptions = CStr(PathWithNoDestinationOptions.CreateItAndWarn)
            Case Me.uxPathReportError.Checked
                saveValue.PathOptions = CStr(PathWithNoDestinationOptions.ReportError)
        End Select

        Select Case True
            Case Me.uxFilenameOverwrite.Checked
                saveValue.FilenameOptions = CStr(FilenameAlreadyExistsOptions.Overwrite)
            Case Me.uxFilenameOverwriteNewer.Checked
                saveValue.FilenameOptions = CStr(FilenameAlreadyExistsOptions.OverwriteIfNewer)
            Case Me.uxFilenameOverwriteWarn.Checked
                saveValue.FilenameOptions = CStr(FilenameAlreadyExistsOptions.OverwriteWithWarning)
            Case Me.uxFilenameRename.Checked
                saveValue.FilenameOptions = CStr(FilenameAlreadyExistsOptions.Rename)
            Case Me.uxFilenameReportError.Checked
                saveValue.FilenameOptions = CStr(FilenameAlreadyExistsOptions.ReportError)
        End Select

        Dim curValue As DestinationOptions = TryCast(Me.Value, DestinationOptions)
        ' Assigning only when the rebuilt options differ stops an unchanged edit from replacing
        ' Value and running the change handling again.
        If Not saveValue.Equals(curValue) Then
            Me.Value = saveValue
        End If
    End Sub

    Private Sub HandleTokenBoxValueChanged(ByVal sender As Object, ByVal e As Laserfiche.ChangedEventArgs(Of String)) Handles uxFilenameTokenBox.ValueChanged, uxPathTokenBox.ValueChanged
        If _allowEdit Then
            Me.Save()
        End If
    End Sub

    Private Sub HandleValidationChecked(ByVal sender As Object, ByVal e As EventArgs) Handles uxPathReportError.CheckedChanged, uxPathCreateAndWarn.CheckedChanged, uxPathCreate.CheckedChanged, uxFilenameReportError.CheckedChanged, uxFilenameRename.CheckedChanged, uxFilenameOverwriteWarn.CheckedChanged, uxFilenameOverwriteNewer.CheckedChanged, uxFilenameOverwrite.CheckedChanged
        If (_allowEdit) Then
            ' Moving the selection raises CheckedChanged on the button that loses its check and on
            ' the one that gains it; only the newly checked button saves, so one click saves once.
            If CType(sender, RadioButton).Checked Then
                Me.Save()
            End If
        End If
    End Sub
End Class
