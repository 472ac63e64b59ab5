<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.ponySelectionPanel = New System.Windows.Forms.Panel()
        Me.ponyTimeButton = New System.Windows.Forms.Button()
        Me.DisableSpeakingCB = New System.Windows.Forms.CheckBox()
        Me.DisableCursorCB = New System.Windows.Forms.CheckBox()
        Me.checkAllButton = New System.Windows.Forms.Button()
        Me.saveSelectionButton = New System.Windows.Forms.Button()
        Me.autostartButton = New System.Windows.Forms.Button()
        Me.feedbackButton = New System.Windows.Forms.Button()
        Me.selectMane6Button = New System.Windows.Forms.Button()
        Me.disableInteractionsCB = New System.Windows.Forms.CheckBox()
        Me.multiscreenCB = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ponySelectionPanel
        '
        Me.ponySelectionPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ponySelectionPanel.AutoScroll = True
        Me.ponySelectionPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ponySelectionPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ponySelectionPanel.Location = New System.Drawing.Point(12, 12)
        Me.ponySelectionPanel.Name = "ponySelectionPanel"
        Me.ponySelectionPanel.Size = New System.Drawing.Size(253, 198)
        Me.ponySelectionPanel.TabIndex = 3
        '
        'ponyTimeButton
        '
        Me.ponyTimeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ponyTimeButton.Location = New System.Drawing.Point(271, 187)
        Me.ponyTimeButton.Name = "ponyTimeButton"
        Me.ponyTimeButton.Size = New System.Drawing.Size(104, 23)
        Me.ponyTimeButton.TabIndex = 4
        Me.ponyTimeButton.Text = "Pony Time!"
        Me.ponyTimeButton.UseVisualStyleBackColor = True
        '
        'DisableSpeakingCB
        '
        Me.DisableSpeakingCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DisableSpeakingCB.AutoSize = True
        Me.DisableSpeakingCB.Location = New System.Drawing.Point(12, 220)
        Me.DisableSpeakingCB.Name = "DisableSpeakingCB"
        Me.DisableSpeakingCB.Size = New System.Drawing.Size(105, 17)
        Me.DisableSpeakingCB.TabIndex = 5
        Me.DisableSpeakingCB.Text = "disable speaking"
        Me.DisableSpeakingCB.UseVisualStyleBackColor = True
        '
        'DisableCursorCB
        '
        Me.DisableCursorCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DisableCursorCB.AutoSize = True
        Me.DisableCursorCB.Location = New System.Drawing.Point(134, 220)
        Me.DisableCursorCB.Name = "DisableCursorCB"
        Me.DisableCursorCB.Size = New System.Drawing.Size(131, 17)
        Me.DisableCursorCB.TabIndex = 6
        Me.DisableCursorCB.Text = "disable cursor chasing"
        Me.DisableCursorCB.UseVisualStyleBackColor = True
        '
        'checkAllButton
        '
        Me.checkAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.checkAllButton.Location = New System.Drawing.Point(271, 13)
        Me.checkAllButton.Name = "checkAllButton"
        Me.checkAllButton.Size = New System.Drawing.Size(104, 23)
        Me.checkAllButton.TabIndex = 7
        Me.checkAllButton.Text = "check all"
        Me.checkAllButton.UseVisualStyleBackColor = True
        '
        'saveSelectionButton
        '
        Me.saveSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.saveSelectionButton.Location = New System.Drawing.Point(271, 42)
        Me.saveSelectionButton.Name = "saveSelectionButton"
        Me.saveSelectionButton.Size = New System.Drawing.Size(104, 23)
        Me.saveSelectionButton.TabIndex = 8
        Me.saveSelectionButton.Text = "save selection"
        Me.saveSelectionButton.UseVisualStyleBackColor = True
        '
        'autostartButton
        '
        Me.autostartButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.autostartButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.autostartButton.Location = New System.Drawing.Point(271, 129)
        Me.autostartButton.Name = "autostartButton"
        Me.autostartButton.Size = New System.Drawing.Size(104, 23)
        Me.autostartButton.TabIndex = 9
        Me.autostartButton.Text = "enable autostart"
        Me.autostartButton.UseVisualStyleBackColor = True
        '
        'feedbackButton
        '
        Me.feedbackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.feedbackButton.Location = New System.Drawing.Point(272, 158)
        Me.feedbackButton.Name = "feedbackButton"
        Me.feedbackButton.Size = New System.Drawing.Size(103, 23)
        Me.feedbackButton.TabIndex = 10
        Me.feedbackButton.Text = "Feedback"
        Me.feedbackButton.UseVisualStyleBackColor = True
        '
        'selectMane6Button
        '
        Me.selectMane6Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.selectMane6Button.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.selectMane6Button.Location = New System.Drawing.Point(271, 71)
        Me.selectMane6Button.Name = "selectMane6Button"
        Me.selectMane6Button.Size = New System.Drawing.Size(104, 23)
        Me.selectMane6Button.TabIndex = 11
        Me.selectMane6Button.Text = "select mane 6"
        Me.selectMane6Button.UseVisualStyleBackColor = True
        '
        'disableInteractionsCB
        '
        Me.disableInteractionsCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.disableInteractionsCB.AutoSize = True
        Me.disableInteractionsCB.Location = New System.Drawing.Point(12, 243)
        Me.disableInteractionsCB.Name = "disableInteractionsCB"
        Me.disableInteractionsCB.Size = New System.Drawing.Size(116, 17)
        Me.disableInteractionsCB.TabIndex = 12
        Me.disableInteractionsCB.Text = "disable interactions"
        Me.disableInteractionsCB.UseVisualStyleBackColor = True
        '
        'multiscreenCB
        '
        Me.multiscreenCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.multiscreenCB.AutoSize = True
        Me.multiscreenCB.Location = New System.Drawing.Point(134, 243)
        Me.multiscreenCB.Name = "multiscreenCB"
        Me.multiscreenCB.Size = New System.Drawing.Size(155, 17)
        Me.multiscreenCB.TabIndex = 13
        Me.multiscreenCB.Text = "enable multi-screen support"
        Me.multiscreenCB.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(387, 269)
        Me.Controls.Add(Me.multiscreenCB)
        Me.Controls.Add(Me.disableInteractionsCB)
        Me.Controls.Add(Me.selectMane6Button)
        Me.Controls.Add(Me.feedbackButton)
        Me.Controls.Add(Me.autostartButton)
        Me.Controls.Add(Me.saveSelectionButton)
        Me.Controls.Add(Me.checkAllButton)
        Me.Controls.Add(Me.DisableCursorCB)
        Me.Controls.Add(Me.DisableSpeakingCB)
        Me.Controls.Add(Me.ponyTimeButton)
        Me.Controls.Add(Me.ponySelectionPanel)
        Me.Name = "MainForm"
        Me.Text = "Friendship is Magic!"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ponySelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents ponyTimeButton As System.Windows.Forms.Button
    Friend WithEvents DisableSpeakingCB As System.Windows.Forms.CheckBox
    Friend WithEvents DisableCursorCB As System.Windows.Forms.CheckBox
    Friend WithEvents checkAllButton As System.Windows.Forms.Button
    Friend WithEvents saveSelectionButton As System.Windows.Forms.Button
    Friend WithEvents autostartButton As System.Windows.Forms.Button
    Friend WithEvents feedbackButton As System.Windows.Forms.Button
    Friend WithEvents selectMane6Button As System.Windows.Forms.Button
    Friend WithEvents disableInteractionsCB As System.Windows.Forms.CheckBox
    Friend WithEvents multiscreenCB As System.Windows.Forms.CheckBox

End Class
