''' <summary>
''' Shows an image above a pony without taking focus: startBubble arms a tick countdown, each tick
''' re-centres the bubble over the pony, and stopBubble hides it when the countdown ends.
''' </summary>
Public Class SpeechBubble
  Private ownerPony As Pony
  Private timeLeft As Integer
  Declare Function ShowWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer

  Public Sub New(ByRef parent As Pony)
    InitializeComponent()

    ownerPony = parent
    Me.Visible = False
    mainTimer.Stop()
    Pony.collisionIgnoringWindows.Add(Me)
  End Sub

  Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Sub startBubble(ByRef _bubble As Image, ByRef _duration As Integer)
    bubblePicture.Image = _bubble
    ' The duration is converted to timer ticks, so 3000 ms at a 100 ms interval gives 30 ticks.
    timeLeft = Math.Round(_duration / mainTimer.Interval, 0)
    moveToPony()
    mainTimer.Start()
    ' Uses the Win32 show-without-activate code, matching ShowWithoutActivation.
    ShowWindow(Me.Handle, 4)
  End Sub

  Public Sub stopBubble()
    Me.Hide()
    mainTimer.Stop()
  End Sub

  Private Sub moveBubble() Handles mainTimer.Tick
    timeLeft -= 1
    If timeLeft <= 0 Then
      stopBubble()
    Else
      moveToPony()
    End If
  End Sub

  Private Sub moveToPony()
    ' Centres the bubble horizontally on the pony, with its bottom edge on the pony's top edge.
    Me.SetDesktopLocation(ownerPony.Location.X + ownerPony.Width / 2 - Me.Width / 2, ownerPony.Location.Y - Me.Height)
  End Sub
End Class
