<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Pony
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PonyPicture = New System.Windows.Forms.PictureBox()
        Me.moveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RightClickMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Quit = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.speakText = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PonyPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RightClickMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'PonyPicture
        '
        Me.PonyPicture.BackColor = System.Drawing.Color.Transparent
        Me.PonyPicture.Location = New System.Drawing.Point(0, 0)
        Me.PonyPicture.Margin = New System.Windows.Forms.Padding(0)
        Me.PonyPicture.Name = "PonyPicture"
        Me.PonyPicture.Size = New System.Drawing.Size(0, 0)
        Me.PonyPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PonyPicture.TabIndex = 0
        Me.PonyPicture.TabStop = False
        '
        'moveTimer
        '
        Me.moveTimer.Interval = 20
        '
        'RightClickMenu
        '
        Me.RightClickMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Quit, Me.QuitAll, Me.ShowMenu})
        Me.RightClickMenu.Name = "RightClickMenu"
        Me.RightClickMenu.Size = New System.Drawing.Size(138, 70)
        '
        'Quit
        '
        Me.Quit.Name = "Quit"
        Me.Quit.Size = New System.Drawing.Size(137, 22)
        Me.Quit.Text = "Quit"
        '
        'QuitAll
        '
        Me.QuitAll.Name = "QuitAll"
        Me.QuitAll.Size = New System.Drawing.Size(137, 22)
        Me.QuitAll.Text = "Quit All"
        '
        'ShowMenu
        '
        Me.ShowMenu.Name = "ShowMenu"
        Me.ShowMenu.Size = New System.Drawing.Size(137, 22)
        Me.ShowMenu.Text = "Show Menu"
        '
        'speakText
        '
        Me.speakText.AutomaticDelay = 1
        Me.speakText.BackColor = System.Drawing.Color.White
        Me.speakText.ForeColor = System.Drawing.Color.Black
        Me.speakText.IsBalloon = True
        Me.speakText.ShowAlways = True
        '
        'Pony
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(0, 0)
        Me.Controls.Add(Me.PonyPicture)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Pony"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.PonyPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RightClickMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PonyPicture As System.Windows.Forms.PictureBox
    Friend WithEvents moveTimer As System.Windows.Forms.Timer
    Friend WithEvents RightClickMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Quit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuitAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents speakText As System.Windows.Forms.ToolTip
    Friend WithEvents ShowMenu As System.Windows.Forms.ToolStripMenuItem

End Class
