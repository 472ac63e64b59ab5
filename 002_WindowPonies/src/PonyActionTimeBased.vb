' Moves the pony for a random number of timer ticks while it stands on ground. It hands off to the
' pony's fall action when the ground disappears. initialize calls the base start, rolls the
' duration and optionally flips a coin for direction. update counts down each tick and keeps the
' pony attached to a window that moves beneath it. The two subclasses reuse these fields and this
' start logic.
Imports System.Drawing
Imports System.IO
Public Class PonyActionTimeBased
    Inherits PonyAction

    Friend minDuration, maxDuration As Integer
    ''' <summary>
    ''' Remaining ticks, not milliseconds; it decreases only on ticks where the pony has ground
    ''' below.
    ''' </summary>
    Friend timeLeft As Integer
    Friend randomStartDirection As Boolean

    Public Sub New(ByVal _xSpeed As Integer, _
                   ByVal _ySpeed As Integer, _
                   ByVal _minDuration As Integer, _
                   ByVal _maxDuration As Integer, _
                   ByVal _randomStartDirection As Boolean, _
                   ByRef _imageRight As Image, _
                   ByRef _imageLeft As Image, _
                   ByRef owner As Pony, _
                   ByVal _chance As Integer)

        MyBase.New(_xSpeed, _ySpeed, _imageRight, _imageLeft, owner, _chance)
        minDuration = _minDuration
        maxDuration = _maxDuration
        randomStartDirection = _randomStartDirection

    End Sub

    Public Overrides Sub initialize()
        MyBase.initialize()
        ' Next(min + 1, max + 1) yields min+1 through max milliseconds, which is then divided by
        ' the timer interval. For min 1000, max 3000, interval 50 and a roll of 2000, the result
        ' is 40 ticks. Math.Round rounds halves to even.
        timeLeft = CInt(Math.Round(ownerPony.randomGenerator.Next(minDuration + 1, maxDuration + 1) / ownerPony.moveTimer.Interval, 0))
        Me.hasEnded = False
        If randomStartDirection Then
            ' Next(2) gives 0 or 1, which converts to False or True.
            Me.ownerPony.lookingRight = ownerPony.randomGenerator.Next(2)
        End If
    End Sub

    Public Overrides Sub update()
        If hasEnded Then Exit Sub

        ' Keeps the horizontal offset from the window's left edge and sets the pony's bottom 8 px
        ' below the window top. If the window moves from Left 100 to 150, a pony at X 120 goes to
        ' X 170.
        If ownerPony.windowBelowMoved Then
            'window below moved so the ponys position relativ to the window it is standing on has to be updated
            ownerPony.SetDesktopLocation(ownerPony.windowBounds.Left + (ownerPony.Location.X - ownerPony.oldWindowBounds.Left), ownerPony.windowBounds.Top - ownerPony.Height + 8)
        End If

        If ownerPony.collisionBelow Then 'on ground 
            timeLeft -= 1
            If timeLeft <= 0 Then
                hasEnded = True 'time's up
            Else
                'time left - move
                If ownerPony.collisionRightLeft Then
                    ownerPony.lookingRight = Not ownerPony.lookingRight
                    If ownerPony.collisionRightLeft Then
                        hasEnded = True 'hit a wall on both sides
                    End If
                End If
            End If
        Else
            'no ground so fall
            ownerPony.triggeredEvent = ownerPony.fallAction
        End If

    End Sub

    ''' <summary>
    ''' Fields are xSpeed, ySpeed, minDuration, maxDuration, randomStartDirection, right image, left
    ''' image and an optional chance. The images load before the duration check, and a min greater
    ''' than max yields Nothing. CInt throws on non-numeric duration text.
    ''' </summary>
    Public Shared Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionTimeBased
        Dim parts() As String = str.Split(",")
        Dim imgR, imgL As Image
        If parts.Length = 8 Then
            imgR = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(5).Trim)
            imgL = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(6).Trim)
            If CInt(parts(2)) > CInt(parts(3)) Then Return Nothing
            Return New PonyActionTimeBased(parts(0), parts(1), parts(2), parts(3), parts(4), imgR, imgL, pony, parts(7))
        End If
        If parts.Length = 7 Then
            imgR = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(5).Trim)
            imgL = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(6).Trim)
            If CInt(parts(2)) > CInt(parts(3)) Then Return Nothing
            Return New PonyActionTimeBased(parts(0), parts(1), parts(2), parts(3), parts(4), imgR, imgL, pony, 0)
        End If
        Return Nothing
    End Function

End Class
