''' <summary>
''' Follows the pointer for a time from the time-based base. It circles at a distance instead of
''' sitting on the pointer.
''' </summary>
Public Class PonyActionChaseCursor
    Inherits PonyActionTimeBased


    Friend xDestination As Integer = 0
    Friend yDestination As Integer = 0

    Friend distance As Double
    Friend realXSpeed As Integer
    Friend realYSpeed As Integer
    Friend toleration As Integer

    Friend directionFactor As Integer
    Friend cursorReached As Boolean


    Public Sub New(ByVal _xSpeed As Integer, ByVal _ySpeed As Integer, ByVal _minDuration As Integer, ByVal _maxDuration As Integer, ByRef _imageRight As Image, ByRef _imageLeft As Image, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(_xSpeed, _ySpeed, _minDuration, _maxDuration, False, _imageRight, _imageLeft, owner, _chance)

    End Sub

    Public Overrides Sub initialize()
        ' With chasing disabled it ends before the base initialize, so the image and position are
        ' left untouched and a chain moves straight to its next step.
        If Pony.disableCursorChasing Then
            hasEnded = True
            Return
        End If
        MyBase.initialize()

        ' Scales with image height. A height of 130 gives a tolerance of 100 pixels.
        toleration = ponyImageRight.Height / 1.3

        cursorReached = False
        xDestination = Cursor.Position.X
        yDestination = Cursor.Position.Y

        directionFactor = -1
    End Sub

    Public Overrides Sub update()

        If hasEnded Then
            Return
        End If

        timeLeft -= 1
        If timeLeft <= 0 Then
            hasEnded = True
            Return
        End If

        ' Re-read on every update so the target follows the moving pointer.
        xDestination = Cursor.Position.X
        yDestination = Cursor.Position.Y

        distance = Math.Sqrt((((ownerPony.Location.X + ponyImageRight.Width / 2) - xDestination) ^ 2) + (((ownerPony.Location.Y + ponyImageRight.Height / 2) - yDestination) ^ 2))
        ' On the centre itself there is no direction to take; a distance of 1 there gives speed 0.
        If distance = 0 Then distance = 1

        ' There are three bands, measured from the image centre. Beyond toleration it approaches.
        ' Between toleration/1.2 and toleration it stands still. Inside toleration/1.2 it backs
        ' away. With a tolerance of 100, the still band is roughly 83 to 100 pixels.
        If distance < toleration Then
            cursorReached = True
        Else
            cursorReached = False
        End If

        If distance < toleration / 1.2 Then
            cursorReached = False
            directionFactor = 1
        Else
            directionFactor = -1
        End If

        realXSpeed = (((ownerPony.Location.X + ponyImageRight.Width / 2) - xDestination) / distance * xSpeed) * directionFactor 'moving away from the destination point if the pony's center is too close to it, moving toward the target otherwise. this prevents jitter.
        If (ownerPony.Location.X + ponyImageRight.Width / 2) - xDestination < 0 Then 'checks if destination is to the right of the pony's center position
            ' Facing is set even while standing still, so the image keeps turning toward the
            ' pointer.
            ownerPony.lookingRight = True
        Else
            ownerPony.lookingRight = False
        End If
        realYSpeed = (((ownerPony.Location.Y + ponyImageRight.Height / 2) - yDestination) / distance * ySpeed) * directionFactor
    End Sub

    Public Overrides Sub move()
        ' cursorReached blocks movement only in the still band.
        If Not hasEnded And Not cursorReached Then
            ownerPony.SetDesktopLocation(ownerPony.Location.X + realXSpeed, ownerPony.Location.Y + realYSpeed)
        End If
    End Sub

    'Initialize from text.
    'Enter values in the following order:
    ' x speed, y speed, minimum duration, maximum duration, right facing image, left facing image
    'Example: "5, 7, 400, 600, right.png, left.png"
    Public Shared Shadows Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionChaseCursor
        Dim parts() As String = str.Split(",")

        ' Seven parts mean the last one is the chance, and six parts mean a chance of 0. Any other
        ' count returns Nothing.
        If parts.Length = 7 Then
            Return New PonyActionChaseCursor(parts(0), parts(1), parts(2), parts(3), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(4).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(5).Trim), pony, parts(6))
        ElseIf parts.Length = 6 Then
            Return New PonyActionChaseCursor(parts(0), parts(1), parts(2), parts(3), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(4).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(5).Trim), pony, 0)
        Else
            Return Nothing
        End If
    End Function

End Class
