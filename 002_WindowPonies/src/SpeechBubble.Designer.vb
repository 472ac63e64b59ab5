<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpeechBubble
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

  Friend WithEvents bubblePicture As System.Windows.Forms.PictureBox
  Friend WithEvents mainTimer As System.Windows.Forms.Timer
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.bubblePicture = New System.Windows.Forms.PictureBox()
    Me.mainTimer = New System.Windows.Forms.Timer(Me.components)
    CType(Me.bubblePicture, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'bubblePicture
    '
    Me.bubblePicture.BackColor = System.Drawing.Color.Transparent
    Me.bubblePicture.Location = New System.Drawing.Point(0, 0)
    Me.bubblePicture.Margin = New System.Windows.Forms.Padding(0)
    Me.bubblePicture.Name = "bubblePicture"
    Me.bubblePicture.Size = New System.Drawing.Size(0, 0)
    Me.bubblePicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.bubblePicture.TabIndex = 0
    Me.bubblePicture.TabStop = False
    '
    'mainTimer
    '
    Me.mainTimer.Interval = 20
    '
    'SpeechBubble
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(0, 0)
    Me.Controls.Add(Me.bubblePicture)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "SpeechBubble"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.Text = "SpeechBubble"
    Me.TopMost = True
    Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(0, Byte), Integer))
    CType(Me.bubblePicture, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
