''' <summary>
''' Moves the pony toward a destination point in straight-line steps. Each update works out a
''' velocity toward (xDestination, yDestination), or snaps into place and ends once within
''' toleration, and move applies the velocity from the latest update. This class never sets the
''' destination past its zero default, so derived classes assign it in their update before the
''' distance is computed. All distances use the pony's top-left Location.
''' </summary>
Public Class PonyActionGotoPoint
    Inherits PonyAction

    Friend xDestination As Integer = 0
    Friend yDestination As Integer = 0

    Friend distance As Double
    Friend realXSpeed As Integer
    Friend realYSpeed As Integer
    Friend toleration As Integer


    Public Sub New(ByVal _xSpeed As Integer, ByVal _ySpeed As Integer, ByRef _imageRight As Image, ByRef _imageLeft As Image, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(_xSpeed, _ySpeed, _imageRight, _imageLeft, owner, _chance)

    End Sub

    Public Overrides Sub initialize()
        MyBase.initialize()
        hasEnded = False
        ' The arrival radius grows with vertical speed; for example, ySpeed 4 gives 8 pixels.
        toleration = ySpeed * 2
    End Sub

    Public Overrides Sub update()
        If hasEnded Then
            Return
        End If

        distance = Math.Sqrt((((ownerPony.Location.X) - xDestination) ^ 2) + (((ownerPony.Location.Y) - yDestination) ^ 2))

        If distance < toleration Then
            ownerPony.SetDesktopLocation(xDestination, yDestination + toleration)
            hasEnded = True
        Else
            ' The velocity points toward the destination and is scaled by the speeds; for example,
            ' pony X 100, destination 0, distance 100, xSpeed 5 gives (100/100)*-5 = -5 per move.
            realXSpeed = ((ownerPony.Location.X - xDestination) / distance * -xSpeed)
            If (ownerPony.Location.X - xDestination) < 0 Then 'checks if destination is to the right of the pony's center position
                ownerPony.lookingRight = True
            Else
                ownerPony.lookingRight = False
            End If
            realYSpeed = ((ownerPony.Location.Y - yDestination) / distance * -ySpeed)
        End If

    End Sub
    Public Overrides Sub move()

        If Not hasEnded Then
            ownerPony.SetDesktopLocation(ownerPony.Location.X + realXSpeed, ownerPony.Location.Y + realYSpeed)
        End If
    End Sub

End Class
