<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationOptionsControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase

    'EditPanel overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Required by the EditPanel Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the EditPanel Control Designer
    'It can be modified using the EditPanel Control Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PathPanel = New System.Windows.Forms.Panel()
        Me.uxPathCreateAndWarn = New System.Windows.Forms.RadioButton()
        Me.uxPathCreate = New System.Windows.Forms.RadioButton()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.uxPathReportError = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.uxFilenameTokenBox = New Laserfiche.Workflow.UI.TokenTextboxWithMenu()
        Me.FilenamePanel = New System.Windows.Forms.Panel()
        Me.uxFilenameOverwriteNewer = New System.Windows.Forms.RadioButton()
        Me.uxFilenameReportError = New System.Windows.Forms.RadioButton()
        Me.uxFilenameRename = New System.Windows.Forms.RadioButton()
        Me.uxFilenameOverwriteWarn = New System.Windows.Forms.RadioButton()
        Me.uxFilenameOverwrite = New System.Windows.Forms.RadioButton()
        Me.FilenameLabel = New System.Windows.Forms.Label()
        Me.uxPathTokenBox = New Laserfiche.Workflow.UI.TokenTextboxWithMenu()
        Me.PathPanel.SuspendLayout()
        Me.FilenamePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Path"
        '
        'PathPanel
        '
        Me.PathPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathPanel.Controls.Add(Me.uxPathCreateAndWarn)
        Me.PathPanel.Controls.Add(Me.uxPathCreate)
        Me.PathPanel.Controls.Add(Me.PathLabel)
        Me.PathPanel.Controls.Add(Me.uxPathReportError)
        Me.PathPanel.Location = New System.Drawing.Point(3, 42)
        Me.PathPanel.Name = "PathPanel"
        Me.PathPanel.Size = New System.Drawing.Size(192, 81)
        Me.PathPanel.TabIndex = 23
        '
        'uxPathCreateAndWarn
        '
        Me.uxPathCreateAndWarn.AutoSize = True
        Me.uxPathCreateAndWarn.Location = New System.Drawing.Point(10, 39)
        Me.uxPathCreateAndWarn.Name = "uxPathCreateAndWarn"
        Me.uxPathCreateAndWarn.Size = New System.Drawing.Size(164, 17)
        Me.uxPathCreateAndWarn.TabIndex = 3
        Me.uxPathCreateAndWarn.TabStop = True
        Me.uxPathCreateAndWarn.Text = "Create it and report a warning"
        Me.uxPathCreateAndWarn.UseVisualStyleBackColor = True
        '
        'uxPathCreate
        '
        Me.uxPathCreate.AutoSize = True
        Me.uxPathCreate.Checked = True
        Me.uxPathCreate.Location = New System.Drawing.Point(10, 16)
        Me.uxPathCreate.Name = "uxPathCreate"
        Me.uxPathCreate.Size = New System.Drawing.Size(64, 17)
        Me.uxPathCreate.TabIndex = 2
        Me.uxPathCreate.TabStop = True
        Me.uxPathCreate.Text = "Create it"
        Me.uxPathCreate.UseVisualStyleBackColor = True
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Location = New System.Drawing.Point(0, 0)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(162, 13)
        Me.PathLabel.TabIndex = 14
        Me.PathLabel.Text = "If destination path does not exist:"
        '
        'uxPathReportError
        '
        Me.uxPathReportError.AutoSize = True
        Me.uxPathReportError.Location = New System.Drawing.Point(10, 62)
        Me.uxPathReportError.Name = "uxPathReportError"
        Me.uxPathReportError.Size = New System.Drawing.Size(96, 17)
        Me.uxPathReportError.TabIndex = 4
        Me.uxPathReportError.TabStop = True
        Me.uxPathReportError.Text = "Report an error"
        Me.uxPathReportError.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 126)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Filename"
        '
        'uxFilenameTokenBox
        '
        Me.uxFilenameTokenBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxFilenameTokenBox.ArrangeByTabOrder = True
        Me.uxFilenameTokenBox.BackColor = System.Drawing.Color.Transparent
        Me.uxFilenameTokenBox.CacheTokensForTextBox = False
        Me.uxFilenameTokenBox.IsValidationWarning = False
        Me.uxFilenameTokenBox.LoadChildrentActivityTokens = False
        Me.uxFilenameTokenBox.Location = New System.Drawing.Point(3, 142)
        Me.uxFilenameTokenBox.Name = "uxFilenameTokenBox"
        Me.uxFilenameTokenBox.NoTokensAvailableMessage = "There are no relevant tokens available."
        Me.uxFilenameTokenBox.ResizeControlsToFitHorizontally = CType(17, Laserfiche.UI.FlowPanel.AutoResize)
        Me.uxFilenameTokenBox.ShowTokenEditorText = Nothing
        Me.uxFilenameTokenBox.Size = New System.Drawing.Size(196, 20)
        Me.uxFilenameTokenBox.SupportsGoToDefinition = False
        Me.uxFilenameTokenBox.SupportsTokenEditor = True
        Me.uxFilenameTokenBox.TabIndex = 23
        Me.uxFilenameTokenBox.TokenMenuModifier = Nothing
        Me.uxFilenameTokenBox.ValidationError = ""
        Me.uxFilenameTokenBox.ValidationErrors = Nothing
        '
        'FilenamePanel
        '
        Me.FilenamePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilenamePanel.Controls.Add(Me.uxFilenameOverwriteNewer)
        Me.FilenamePanel.Controls.Add(Me.uxFilenameReportError)
        Me.FilenamePanel.Controls.Add(Me.uxFilenameRename)
        Me.FilenamePanel.Controls.Add(Me.uxFilenameOverwriteWarn)
        Me.FilenamePanel.Controls.Add(Me.uxFilenameOverwrite)
        Me.FilenamePanel.Controls.Add(Me.FilenameLabel)
        Me.FilenamePanel.Location = New System.Drawing.Point(3, 168)
        Me.FilenamePanel.Name = "FilenamePanel"
        Me.FilenamePanel.Size = New System.Drawing.Size(192, 128)
        Me.FilenamePanel.TabIndex = 25
        '
        'uxFilenameOverwriteNewer
        '
        Me.uxFilenameOverwriteNewer.AutoSize = True
        Me.uxFilenameOverwriteNewer.Location = New System.Drawing.Point(10, 62)
        Me.uxFilenameOverwriteNewer.Name = "uxFilenameOverwriteNewer"
        Me.uxFilenameOverwriteNewer.Size = New System.Drawing.Size(179, 17)
        Me.uxFilenameOverwriteNewer.TabIndex = 9
        Me.uxFilenameOverwriteNewer.Text = "Overwrite it if source file is newer"
        Me.uxFilenameOverwriteNewer.UseVisualStyleBackColor = True
        '
        'uxFilenameReportError
        '
        Me.uxFilenameReportError.AutoSize = True
        Me.uxFilenameReportError.Location = New System.Drawing.Point(10, 108)
        Me.uxFilenameReportError.Name = "uxFilenameReportError"
        Me.uxFilenameReportError.Size = New System.Drawing.Size(96, 17)
        Me.uxFilenameReportError.TabIndex = 11
        Me.uxFilenameReportError.Text = "Report an error"
        Me.uxFilenameReportError.UseVisualStyleBackColor = True
        '
        'uxFilenameRename
        '
        Me.uxFilenameRename.AutoSize = True
        Me.uxFilenameRename.Location = New System.Drawing.Point(10, 85)
        Me.uxFilenameRename.Name = "uxFilenameRename"
        Me.uxFilenameRename.Size = New System.Drawing.Size(116, 17)
        Me.uxFilenameRename.TabIndex = 10
        Me.uxFilenameRename.Text = "Rename source file"
        Me.uxFilenameRename.UseVisualStyleBackColor = True
        '
        'uxFilenameOverwriteWarn
        '
        Me.uxFilenameOverwriteWarn.AutoSize = True
        Me.uxFilenameOverwriteWarn.Location = New System.Drawing.Point(10, 39)
        Me.uxFilenameOverwriteWarn.Name = "uxFilenameOverwriteWarn"
        Me.uxFilenameOverwriteWarn.Size = New System.Drawing.Size(178, 17)
        Me.uxFilenameOverwriteWarn.TabIndex = 8
        Me.uxFilenameOverwriteWarn.Text = "Overwrite it and report a warning"
        Me.uxFilenameOverwriteWarn.UseVisualStyleBackColor = True
        '
        'uxFilenameOverwrite
        '
        Me.uxFilenameOverwrite.AutoSize = True
        Me.uxFilenameOverwrite.Checked = True
        Me.uxFilenameOverwrite.Location = New System.Drawing.Point(10, 16)
        Me.uxFilenameOverwrite.Name = "uxFilenameOverwrite"
        Me.uxFilenameOverwrite.Size = New System.Drawing.Size(78, 17)
        Me.uxFilenameOverwrite.TabIndex = 7
        Me.uxFilenameOverwrite.TabStop = True
        Me.uxFilenameOverwrite.Text = "Overwrite it"
        Me.uxFilenameOverwrite.UseVisualStyleBackColor = True
        '
        'FilenameLabel
        '
        Me.FilenameLabel.AutoSize = True
        Me.FilenameLabel.Location = New System.Drawing.Point(0, 0)
        Me.FilenameLabel.Name = "FilenameLabel"
        Me.FilenameLabel.Size = New System.Drawing.Size(115, 13)
        Me.FilenameLabel.TabIndex = 29
        Me.FilenameLabel.Text = "If destination file exists:"
        '
        'uxPathTokenBox
        '
        Me.uxPathTokenBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxPathTokenBox.ArrangeByTabOrder = True
        Me.uxPathTokenBox.BackColor = System.Drawing.Color.Transparent
        Me.uxPathTokenBox.CacheTokensForTextBox = False
        Me.uxPathTokenBox.IsValidationWarning = False
        Me.uxPathTokenBox.LoadChildrentActivityTokens = False
        Me.uxPathTokenBox.Location = New System.Drawing.Point(3, 16)
        Me.uxPathTokenBox.Name = "uxPathTokenBox"
        Me.uxPathTokenBox.NoTokensAvailableMessage = "There are no relevant tokens available."
        Me.uxPathTokenBox.ResizeControlsToFitHorizontally = CType(17, Laserfiche.UI.FlowPanel.AutoResize)
        Me.uxPathTokenBox.ShowTokenEditorText = Nothing
        Me.uxPathTokenBox.Size = New System.Drawing.Size(196, 20)
        Me.uxPathTokenBox.SupportsGoToDefinition = False
        Me.uxPathTokenBox.SupportsTokenEditor = True
        Me.uxPathTokenBox.TabIndex = 1
        Me.uxPathTokenBox.TokenMenuModifier = Nothing
        Me.uxPathTokenBox.ValidationError = ""
        Me.uxPathTokenBox.ValidationErrors = Nothing
        '
        'DestinationOptionsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.uxPathTokenBox)
        Me.Controls.Add(Me.FilenamePanel)
        Me.Controls.Add(Me.uxFilenameTokenBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PathPanel)
        Me.Controls.Add(Me.Label2)
        Me.Name = "DestinationOptionsControl"
        Me.Size = New System.Drawing.Size(202, 302)
        Me.PathPanel.ResumeLayout(False)
        Me.PathPanel.PerformLayout()
        Me.FilenamePanel.ResumeLayout(False)
        Me.FilenamePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PathPanel As System.Windows.Forms.Panel
    Friend WithEvents uxPathCreateAndWarn As System.Windows.Forms.RadioButton
    Friend WithEvents uxPathCreate As System.Windows.Forms.RadioButton
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents uxPathReportError As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents uxFilenameTokenBox As Laserfiche.Workflow.UI.TokenTextboxWithMenu
    Friend WithEvents FilenamePanel As System.Windows.Forms.Panel
    Friend WithEvents uxFilenameOverwriteNewer As System.Windows.Forms.RadioButton
    Friend WithEvents uxFilenameReportError As System.Windows.Forms.RadioButton
    Friend WithEvents uxFilenameRename As System.Windows.Forms.RadioButton
    Friend WithEvents uxFilenameOverwriteWarn As System.Windows.Forms.RadioButton
    Friend WithEvents uxFilenameOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents FilenameLabel As System.Windows.Forms.Label
    Friend WithEvents uxPathTokenBox As Laserfiche.Workflow.UI.TokenTextboxWithMenu
End Class
