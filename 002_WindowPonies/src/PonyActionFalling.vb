''' <summary>
''' Drops using the base move until something is below. Falling past the screen bottom wraps it back
''' to the top.
''' </summary>
Public Class PonyActionFalling
    Inherits PonyAction


    Public Sub New(ByVal _xSpeed As Integer, ByVal _ySpeed As Integer, ByRef _imageRight As Image, ByRef _imageLeft As Image, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(_xSpeed, _ySpeed, _imageRight, _imageLeft, owner, _chance)

    End Sub


    'Called when the action should initialize itself and prepare to run next update.
    Public Overrides Sub initialize()
        MyBase.initialize()
        hasEnded = False
    End Sub

    'Called when the action should update itself and react to how it changed the world. (such as setting hasEnded to true, or moving off screen)
    Public Overrides Sub update()
        If hasEnded Then
            Return
        End If

        ' Ending does not skip the wrap check below in the same update.
        If ownerPony.collisionBelow() Then
            hasEnded = True
        End If
        If ownerPony.Location.Y > ownerPony.currentScreen.Bounds.Bottom Then
            ' Reappears just above the top edge, at y = minus the image height. The random x keeps
            ' the image inside the screen's right bound.
            ownerPony.SetDesktopLocation(ownerPony.randomGenerator.Next(ownerPony.currentScreen.Bounds.Right - ponyImageRight.Width), 0 - ponyImageRight.Height)
        End If
    End Sub

    'Initialize from text.
    'Enter values in the following order:
    'x speed, y speed, right facing image, left facing image
    'Example: "0, 40, fallright.png, fallleft.png"
    Public Shared Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionFalling
        Dim parts() As String = str.Split(",")

        ' Four parts mean no chance and five mean the last part is the chance. Any other count
        ' returns Nothing.
        If parts.Length = 4 Then 'without chance
            Return New PonyActionFalling(parts(0), parts(1), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(2).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(3).Trim), pony, 0)
        ElseIf parts.Length = 5 Then
            Return New PonyActionFalling(parts(0), parts(1), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(2).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(3).Trim), pony, parts(4))
        Else
            Return Nothing
        End If
    End Function
End Class
