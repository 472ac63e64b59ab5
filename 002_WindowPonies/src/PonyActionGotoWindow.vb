''' <summary>
''' Walks onto the top edge of the foreground window at a random horizontal offset.
''' </summary>
Public Class PonyActionGotoWindow
    Inherits PonyActionGotoPoint

    Private windowPtr As Integer
    Private windowBnds As Pony.RECT
    Private windowOffset As Integer

    Private Declare Function GetForegroundWindow Lib "user32.dll" () As Integer

    Public Sub New(ByVal _xSpeed As Integer, ByVal _ySpeed As Integer, ByRef _imageRight As Image, ByRef _imageLeft As Image, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(_xSpeed, _ySpeed, _imageRight, _imageLeft, owner, _chance)
    End Sub

    Public Overrides Sub initialize()
        MyBase.initialize()
        hasEnded = False
        toleration = ySpeed * 2

        ' The target is taken once here and does not follow later focus changes.
        windowPtr = GetForegroundWindow()
        If IsNothing(windowPtr) Then
            hasEnded = True
            Return
        End If
        Pony.GetWindowRect(windowPtr, windowBnds)

        If windowBnds.Top = ownerPony.Location.Y And windowBnds.Left = ownerPony.Location.X Then
            hasEnded = True 'returned location information equal to pony's own (meaning explorer returned the window specs of the desktop), set action as failed
            Return
        End If

        If windowBnds.Top < ponyImageRight.Height Or windowBnds.Right - windowBnds.Left < ponyImageRight.Width * 2 Then 'this should be checked again when the action is actually performed, as it is susceptible to change over time, especially with dynamic sizing.
            hasEnded = True 'target window is too small or too far off, action fails
            Return
        End If

        If windowPtr = ownerPony.windowPointer Then 'target window is already current ledge
            hasEnded = True
            Return
        End If

        Dim generator = New System.Random()
        ' The width check above guarantees at least twice the image width, so the argument is
        ' positive. A width of 400 with an image width of 100 gives an offset of 0 to 299.
        windowOffset = generator.Next(windowBnds.Right - windowBnds.Left - ponyImageRight.Width)

    End Sub

    Public Overrides Sub update()
        If hasEnded Then
            Return
        End If

        ' Only existence is checked here, so a covered window is still followed.
        If Pony.GetWindowRect(windowPtr, windowBnds) = 0 Then 'checks if the window does exist anymore
            hasEnded = True
            Return
        End If

        ' Recomputed on every update so the pony follows a window that is moved or resized.
        xDestination = windowBnds.Left + windowOffset
        yDestination = windowBnds.Top - ponyImageRight.Height

        distance = Math.Sqrt((((ownerPony.Location.X) - xDestination) ^ 2) + (((ownerPony.Location.Y) - yDestination) ^ 2))

        ' The size and position checks from initialize are repeated here. If either fails, the
        ' pony lands at once instead of continuing the walk.
        If distance < toleration Or windowBnds.Top < ponyImageRight.Height Or windowBnds.Right - windowBnds.Left < ponyImageRight.Width * 2 Then
            ownerPony.SetDesktopLocation(windowBnds.Left + windowOffset, windowBnds.Top - ponyImageRight.Height + 8)
            ' Stored as the current ledge, which a later initialize uses to reject the same
            ' window.
            ownerPony.windowPointer = windowPtr
            ' Stores a snapshot of the bounds at landing time on the owner.
            Pony.GetWindowRect(ownerPony.windowPointer, ownerPony.windowBounds)
            hasEnded = True
        Else
            realXSpeed = ((ownerPony.Location.X - xDestination) / distance * -xSpeed)
            If (ownerPony.Location.X - xDestination) < 0 Then 'checks if destination is to the right of the pony's center position
                ownerPony.lookingRight = True
            Else
                ownerPony.lookingRight = False
            End If
            realYSpeed = ((ownerPony.Location.Y - yDestination) / distance * -ySpeed)
        End If
    End Sub
    Public Shared Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionGotoWindow
        Dim parts() As String = str.Split(",")

        ' Five parts mean the last one is the chance, and four mean a chance of 0. Any other count
        ' returns Nothing.
        If parts.Length = 5 Then
            Return New PonyActionGotoWindow(parts(0), parts(1), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(2).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(3).Trim), pony, parts(4))
        ElseIf parts.Length = 4 Then
            Return New PonyActionGotoWindow(parts(0), parts(1), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(2).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(3).Trim), pony, 0)
        Else
            Return Nothing
        End If
    End Function
End Class
