<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.previewPB = New System.Windows.Forms.PictureBox()
        Me.messageTB = New System.Windows.Forms.TextBox()
        Me.updateButton = New System.Windows.Forms.Button()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.selectFontButton = New System.Windows.Forms.Button()
        Me.settingPanel = New System.Windows.Forms.Panel()
        Me.skinCB = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pointerOffsetNUD = New System.Windows.Forms.NumericUpDown()
        Me.brightnessLabel = New System.Windows.Forms.Label()
        Me.brightnessNUD = New System.Windows.Forms.NumericUpDown()
        Me.borderColorCB = New System.Windows.Forms.CheckBox()
        Me.saveButton = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cutiemarkXNUD = New System.Windows.Forms.NumericUpDown()
        Me.cutiemarkYNUD = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.previewPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.settingPanel.SuspendLayout()
        CType(Me.pointerOffsetNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.brightnessNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cutiemarkXNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cutiemarkYNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'previewPB
        '
        Me.previewPB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.previewPB.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.previewPB.Location = New System.Drawing.Point(13, 12)
        Me.previewPB.Name = "previewPB"
        Me.previewPB.Size = New System.Drawing.Size(287, 170)
        Me.previewPB.TabIndex = 0
        Me.previewPB.TabStop = False
        '
        'messageTB
        '
        Me.messageTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.messageTB.Location = New System.Drawing.Point(11, 197)
        Me.messageTB.Multiline = True
        Me.messageTB.Name = "messageTB"
        Me.messageTB.Size = New System.Drawing.Size(289, 86)
        Me.messageTB.TabIndex = 1
        '
        'updateButton
        '
        Me.updateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.updateButton.Location = New System.Drawing.Point(12, 289)
        Me.updateButton.Name = "updateButton"
        Me.updateButton.Size = New System.Drawing.Size(96, 23)
        Me.updateButton.TabIndex = 2
        Me.updateButton.Text = "Update Preview"
        Me.updateButton.UseVisualStyleBackColor = True
        '
        'FontDialog1
        '
        Me.FontDialog1.FontMustExist = True
        '
        'selectFontButton
        '
        Me.selectFontButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.selectFontButton.Location = New System.Drawing.Point(16, 36)
        Me.selectFontButton.Name = "selectFontButton"
        Me.selectFontButton.Size = New System.Drawing.Size(107, 23)
        Me.selectFontButton.TabIndex = 3
        Me.selectFontButton.Text = "Select Font"
        Me.selectFontButton.UseVisualStyleBackColor = True
        '
        'settingPanel
        '
        Me.settingPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.settingPanel.Controls.Add(Me.Label4)
        Me.settingPanel.Controls.Add(Me.Label3)
        Me.settingPanel.Controls.Add(Me.cutiemarkYNUD)
        Me.settingPanel.Controls.Add(Me.Label2)
        Me.settingPanel.Controls.Add(Me.cutiemarkXNUD)
        Me.settingPanel.Controls.Add(Me.skinCB)
        Me.settingPanel.Controls.Add(Me.Label1)
        Me.settingPanel.Controls.Add(Me.pointerOffsetNUD)
        Me.settingPanel.Controls.Add(Me.brightnessLabel)
        Me.settingPanel.Controls.Add(Me.brightnessNUD)
        Me.settingPanel.Controls.Add(Me.borderColorCB)
        Me.settingPanel.Controls.Add(Me.selectFontButton)
        Me.settingPanel.Location = New System.Drawing.Point(306, 13)
        Me.settingPanel.Name = "settingPanel"
        Me.settingPanel.Size = New System.Drawing.Size(142, 300)
        Me.settingPanel.TabIndex = 4
        '
        'skinCB
        '
        Me.skinCB.FormattingEnabled = True
        Me.skinCB.Location = New System.Drawing.Point(3, 3)
        Me.skinCB.Name = "skinCB"
        Me.skinCB.Size = New System.Drawing.Size(133, 21)
        Me.skinCB.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Pointer Offset:"
        '
        'pointerOffsetNUD
        '
        Me.pointerOffsetNUD.Location = New System.Drawing.Point(5, 145)
        Me.pointerOffsetNUD.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.pointerOffsetNUD.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.pointerOffsetNUD.Name = "pointerOffsetNUD"
        Me.pointerOffsetNUD.Size = New System.Drawing.Size(133, 20)
        Me.pointerOffsetNUD.TabIndex = 7
        '
        'brightnessLabel
        '
        Me.brightnessLabel.AutoSize = True
        Me.brightnessLabel.Location = New System.Drawing.Point(2, 86)
        Me.brightnessLabel.Name = "brightnessLabel"
        Me.brightnessLabel.Size = New System.Drawing.Size(102, 13)
        Me.brightnessLabel.TabIndex = 6
        Me.brightnessLabel.Text = "Change Brightness: "
        '
        'brightnessNUD
        '
        Me.brightnessNUD.Location = New System.Drawing.Point(3, 102)
        Me.brightnessNUD.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.brightnessNUD.Minimum = New Decimal(New Integer() {255, 0, 0, -2147483648})
        Me.brightnessNUD.Name = "brightnessNUD"
        Me.brightnessNUD.Size = New System.Drawing.Size(135, 20)
        Me.brightnessNUD.TabIndex = 5
        '
        'borderColorCB
        '
        Me.borderColorCB.AutoSize = True
        Me.borderColorCB.Checked = True
        Me.borderColorCB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.borderColorCB.Location = New System.Drawing.Point(3, 66)
        Me.borderColorCB.Name = "borderColorCB"
        Me.borderColorCB.Size = New System.Drawing.Size(135, 17)
        Me.borderColorCB.TabIndex = 4
        Me.borderColorCB.Text = "use bordercolor for font"
        Me.borderColorCB.UseVisualStyleBackColor = True
        '
        'saveButton
        '
        Me.saveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.saveButton.Location = New System.Drawing.Point(115, 290)
        Me.saveButton.Name = "saveButton"
        Me.saveButton.Size = New System.Drawing.Size(96, 23)
        Me.saveButton.TabIndex = 5
        Me.saveButton.Text = "Save Image"
        Me.saveButton.UseVisualStyleBackColor = True
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "png"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Cutiemark Offset:"
        '
        'cutiemarkXNUD
        '
        Me.cutiemarkXNUD.Location = New System.Drawing.Point(26, 200)
        Me.cutiemarkXNUD.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.cutiemarkXNUD.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.cutiemarkXNUD.Name = "cutiemarkXNUD"
        Me.cutiemarkXNUD.Size = New System.Drawing.Size(113, 20)
        Me.cutiemarkXNUD.TabIndex = 10
        '
        'cutiemarkYNUD
        '
        Me.cutiemarkYNUD.Location = New System.Drawing.Point(26, 226)
        Me.cutiemarkYNUD.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.cutiemarkYNUD.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.cutiemarkYNUD.Name = "cutiemarkYNUD"
        Me.cutiemarkYNUD.Size = New System.Drawing.Size(113, 20)
        Me.cutiemarkYNUD.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Y:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 202)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "X:"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 324)
        Me.Controls.Add(Me.saveButton)
        Me.Controls.Add(Me.settingPanel)
        Me.Controls.Add(Me.updateButton)
        Me.Controls.Add(Me.messageTB)
        Me.Controls.Add(Me.previewPB)
        Me.Name = "Form1"
        Me.Text = "BubbleCreator v1.0"
        CType(Me.previewPB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.settingPanel.ResumeLayout(False)
        Me.settingPanel.PerformLayout()
        CType(Me.pointerOffsetNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.brightnessNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cutiemarkXNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cutiemarkYNUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents previewPB As System.Windows.Forms.PictureBox
    Friend WithEvents messageTB As System.Windows.Forms.TextBox
    Friend WithEvents updateButton As System.Windows.Forms.Button
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents selectFontButton As System.Windows.Forms.Button
    Friend WithEvents settingPanel As System.Windows.Forms.Panel
    Friend WithEvents saveButton As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents borderColorCB As System.Windows.Forms.CheckBox
    Friend WithEvents brightnessLabel As System.Windows.Forms.Label
    Friend WithEvents brightnessNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pointerOffsetNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents skinCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cutiemarkYNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cutiemarkXNUD As System.Windows.Forms.NumericUpDown

End Class
