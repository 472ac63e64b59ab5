''' <summary>
''' Base for one behaviour step. The owner calls initialize once, then update and move on each tick.
''' A step sets hasEnded so the owner or a chain can move on.
''' </summary>
Public MustInherit Class PonyAction

    Friend chance As Integer
    Friend ponyImageRight As Image
    Friend ponyImageLeft As Image
    Friend xSpeed As Integer
    Friend ySpeed As Integer
    Friend ownerPony As Pony
    Friend hasEnded As Boolean
    Friend collisionOffset As Integer = 0

    Public Sub New(ByVal _xSpeed As Integer, ByVal _ySpeed As Integer, ByRef _imageRight As Image, ByRef _imageLeft As Image, ByRef owner As Pony, ByVal _chance As Integer)
        ponyImageRight = _imageRight
        ponyImageLeft = _imageLeft
        xSpeed = _xSpeed
        ySpeed = _ySpeed
        ownerPony = owner
        chance = _chance
    End Sub

    'Called when the action should initialize itself and prepare to run next update.
    Public Overridable Sub initialize()
        ' Keeps the bottom edge and the horizontal centre in place when the image size changes.
        ' With an old width of 100 and a new width of 80, x moves right by 10.
        ownerPony.SetDesktopLocation(ownerPony.Location.X + (ownerPony.oldWidth - ponyImageRight.Width) / 2, ownerPony.Location.Y + collisionOffset - ownerPony.oldCollisionOffset + (ownerPony.oldHeight - ponyImageRight.Height)) 'adjusting the position so it doesn't snap into position based on animated image's height instead of the still images'
        ownerPony.PonyPicture.Image = getImage()

        ' Must come after the repositioning above, which still needs the previous sizes.
        ownerPony.oldWidth = ponyImageRight.Width
        ownerPony.oldHeight = ponyImageRight.Height
        ownerPony.oldCollisionOffset = collisionOffset
    End Sub

    'Called when the action should update itself and react to how it changed the world. (such as setting hasEnded to true, or moving off screen)
    Public MustOverride Sub update()

    'Alternative: called when the pony might want to move, but not as a reaction to changes in the world.
    Public Overridable Sub move()
        If Not hasEnded Then
            If ownerPony.lookingRight Then
                ownerPony.SetDesktopLocation(ownerPony.Location.X + xSpeed, ownerPony.Location.Y + ySpeed)
            Else
                ' Facing left negates only xSpeed. ySpeed is applied the same way in both
                ' directions.
                ownerPony.SetDesktopLocation(ownerPony.Location.X - xSpeed, ownerPony.Location.Y + ySpeed)
            End If
        End If
    End Sub

    'Called when somebody wants to know what image the action wants to show at any given time.
    Public Overridable Function getImage() As Drawing.Image
        If ownerPony.lookingRight Then
            Return ponyImageRight
        Else
            Return ponyImageLeft
        End If
    End Function

End Class
