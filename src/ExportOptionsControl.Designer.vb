<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase

    'Control overrides dispose to clean up the component list.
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

    'Required by the windows form designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Control Designer
    'It can be modified using the Control Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.uxFormatComboBox = New System.Windows.Forms.ComboBox
        Me.uxEdocRadioButton = New System.Windows.Forms.RadioButton
        Me.uxImagesRadioButton = New System.Windows.Forms.RadioButton
        Me.FormatLabel = New System.Windows.Forms.Label
        Me.uxIncludeStickyNotesCheckBox = New System.Windows.Forms.CheckBox
        Me.uxBlackoutRedactionsCheckBox = New System.Windows.Forms.CheckBox
        Me.uxIncludeAnnotationsCheckBox = New System.Windows.Forms.CheckBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.uxScaleTrackBar = New System.Windows.Forms.TrackBar
        Me.uxRotationComboBox = New System.Windows.Forms.ComboBox
        Me.uxTextRadioButton = New System.Windows.Forms.RadioButton
        Me.ScaleLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.uxScaleTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'uxFormatComboBox
        '
        Me.uxFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxFormatComboBox.FormattingEnabled = True
        Me.uxFormatComboBox.Items.AddRange(New Object() {"PDF (color/grayscale)", "TIFF Group IV (B&W only)", "TIFF JPEG (color/grayscale)", "TIFF-LZW (color/grayscale)", "BMP (color/grayscale)", "JPEG (color/grayscale)", "PNG (color/grayscale)"})
        Me.uxFormatComboBox.Location = New System.Drawing.Point(65, 38)
        Me.uxFormatComboBox.Name = "uxFormatComboBox"
        Me.uxFormatComboBox.Size = New System.Drawing.Size(161, 21)
        Me.uxFormatComboBox.TabIndex = 3
        '
        'uxEdocRadioButton
        '
        Me.uxEdocRadioButton.AutoSize = True
        Me.uxEdocRadioButton.Location = New System.Drawing.Point(10, 62)
        Me.uxEdocRadioButton.Name = "uxEdocRadioButton"
        Me.uxEdocRadioButton.Size = New System.Drawing.Size(124, 17)
        Me.uxEdocRadioButton.TabIndex = 4
        Me.uxEdocRadioButton.TabStop = True
        Me.uxEdocRadioButton.Text = "Electronic Document"
        Me.uxEdocRadioButton.UseVisualStyleBackColor = True
        '
        'uxImagesRadioButton
        '
        Me.uxImagesRadioButton.AutoSize = True
        Me.uxImagesRadioButton.Location = New System.Drawing.Point(10, 39)
        Me.uxImagesRadioButton.Name = "uxImagesRadioButton"
        Me.uxImagesRadioButton.Size = New System.Drawing.Size(55, 17)
        Me.uxImagesRadioButton.TabIndex = 2
        Me.uxImagesRadioButton.TabStop = True
        Me.uxImagesRadioButton.Text = "Pages"
        Me.uxImagesRadioButton.UseVisualStyleBackColor = True
        '
        'FormatLabel
        '
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormatLabel.Location = New System.Drawing.Point(0, 0)
        Me.FormatLabel.Name = "FormatLabel"
        Me.FormatLabel.Size = New System.Drawing.Size(45, 13)
        Me.FormatLabel.TabIndex = 31
        Me.FormatLabel.Text = "Format"
        '
        'uxIncludeStickyNotesCheckBox
        '
        Me.uxIncludeStickyNotesCheckBox.AutoSize = True
        Me.uxIncludeStickyNotesCheckBox.Location = New System.Drawing.Point(10, 175)
        Me.uxIncludeStickyNotesCheckBox.Name = "uxIncludeStickyNotesCheckBox"
        Me.uxIncludeStickyNotesCheckBox.Size = New System.Drawing.Size(124, 17)
        Me.uxIncludeStickyNotesCheckBox.TabIndex = 7
        Me.uxIncludeStickyNotesCheckBox.Text = "Include Sticky Notes"
        Me.ToolTip.SetToolTip(Me.uxIncludeStickyNotesCheckBox, "Include sticky notes in the exported file")
        Me.uxIncludeStickyNotesCheckBox.UseVisualStyleBackColor = True
        '
        'uxBlackoutRedactionsCheckBox
        '
        Me.uxBlackoutRedactionsCheckBox.AutoSize = True
        Me.uxBlackoutRedactionsCheckBox.Location = New System.Drawing.Point(10, 107)
        Me.uxBlackoutRedactionsCheckBox.Name = "uxBlackoutRedactionsCheckBox"
        Me.uxBlackoutRedactionsCheckBox.Size = New System.Drawing.Size(130, 17)
        Me.uxBlackoutRedactionsCheckBox.TabIndex = 5
        Me.uxBlackoutRedactionsCheckBox.Text = "Black Out Redactions"
        Me.ToolTip.SetToolTip(Me.uxBlackoutRedactionsCheckBox, "Redactions should be fully blacked out in exported image")
        Me.uxBlackoutRedactionsCheckBox.UseVisualStyleBackColor = True
        '
        'uxIncludeAnnotationsCheckBox
        '
        Me.uxIncludeAnnotationsCheckBox.AutoSize = True
        Me.uxIncludeAnnotationsCheckBox.Location = New System.Drawing.Point(10, 152)
        Me.uxIncludeAnnotationsCheckBox.Name = "uxIncludeAnnotationsCheckBox"
        Me.uxIncludeAnnotationsCheckBox.Size = New System.Drawing.Size(120, 17)
        Me.uxIncludeAnnotationsCheckBox.TabIndex = 6
        Me.uxIncludeAnnotationsCheckBox.Text = "Include Annotations"
        Me.ToolTip.SetToolTip(Me.uxIncludeAnnotationsCheckBox, "Include annotations in the exported file")
        Me.uxIncludeAnnotationsCheckBox.UseVisualStyleBackColor = True
        '
        'uxScaleTrackBar
        '
        Me.uxScaleTrackBar.Location = New System.Drawing.Point(10, 271)
        Me.uxScaleTrackBar.Maximum = 20
        Me.uxScaleTrackBar.Minimum = 1
        Me.uxScaleTrackBar.Name = "uxScaleTrackBar"
        Me.uxScaleTrackBar.Size = New System.Drawing.Size(103, 45)
        Me.uxScaleTrackBar.TabIndex = 9
        Me.ToolTip.SetToolTip(Me.uxScaleTrackBar, "Specifies the scale of the exported image")
        Me.uxScaleTrackBar.Value = 20
        '
        'uxRotationComboBox
        '
        Me.uxRotationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxRotationComboBox.FormattingEnabled = True
        Me.uxRotationComboBox.Items.AddRange(New Object() {"No rotation", "90 degrees", "180 degrees", "270 degrees"})
        Me.uxRotationComboBox.Location = New System.Drawing.Point(10, 222)
        Me.uxRotationComboBox.Name = "uxRotationComboBox"
        Me.uxRotationComboBox.Size = New System.Drawing.Size(129, 21)
        Me.uxRotationComboBox.TabIndex = 8
        Me.ToolTip.SetToolTip(Me.uxRotationComboBox, "Specifies whether and to what degree the exported file should be rotated")
        '
        'uxTextRadioButton
        '
        Me.uxTextRadioButton.AutoSize = True
        Me.uxTextRadioButton.Location = New System.Drawing.Point(10, 16)
        Me.uxTextRadioButton.Name = "uxTextRadioButton"
        Me.uxTextRadioButton.Size = New System.Drawing.Size(46, 17)
        Me.uxTextRadioButton.TabIndex = 1
        Me.uxTextRadioButton.TabStop = True
        Me.uxTextRadioButton.Text = "Text"
        Me.uxTextRadioButton.UseVisualStyleBackColor = True
        '
        'ScaleLabel
        '
        Me.ScaleLabel.AutoSize = True
        Me.ScaleLabel.Location = New System.Drawing.Point(119, 281)
        Me.ScaleLabel.Name = "ScaleLabel"
        Me.ScaleLabel.Size = New System.Drawing.Size(33, 13)
        Me.ScaleLabel.TabIndex = 29
        Me.ScaleLabel.Text = "100%"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 255)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Image Scale"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 206)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Image Rotation"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Redactions"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Annotations"
        '
        'ExportOptionsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.uxFormatComboBox)
        Me.Controls.Add(Me.uxEdocRadioButton)
        Me.Controls.Add(Me.uxImagesRadioButton)
        Me.Controls.Add(Me.FormatLabel)
        Me.Controls.Add(Me.uxIncludeStickyNotesCheckBox)
        Me.Controls.Add(Me.uxBlackoutRedactionsCheckBox)
        Me.Controls.Add(Me.uxIncludeAnnotationsCheckBox)
        Me.Controls.Add(Me.uxTextRadioButton)
        Me.Controls.Add(Me.ScaleLabel)
        Me.Controls.Add(Me.uxScaleTrackBar)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.uxRotationComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ExportOptionsControl"
        Me.Size = New System.Drawing.Size(238, 310)
        CType(Me.uxScaleTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uxFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents uxEdocRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents uxImagesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents uxIncludeStickyNotesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents uxBlackoutRedactionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents uxIncludeAnnotationsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents uxScaleTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents uxRotationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents uxTextRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScaleLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
