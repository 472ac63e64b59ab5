' A timed action that differs from its base only in update, which has no wall handling. The pony
' keeps its direction and the action runs until its tick count runs out on ground. As in the base,
' a moving window beneath the pony carries it along, and missing ground triggers the fall action.
' Parsing uses the same field layout as the base.
Imports System.Drawing
Imports System.IO
Public Class PonyActionTimeBasedIgnoreBorder
    Inherits PonyActionTimeBased

    Public Sub New(ByVal _xSpeed As Integer, _
                   ByVal _ySpeed As Integer, _
                   ByVal _minDuration As Integer, _
                   ByVal _maxDuration As Integer, _
                   ByVal _randomStartDirection As Boolean, _
                   ByRef _imageRight As Image, _
                   ByRef _imageLeft As Image, _
                   ByRef owner As Pony, _
                   ByVal _chance As Integer)

        MyBase.New(_xSpeed, _ySpeed, _minDuration, _maxDuration, _randomStartDirection, _imageRight, _imageLeft, owner, _chance)

    End Sub

    Public Overrides Sub update()
        If hasEnded Then Exit Sub

        If ownerPony.windowBelowMoved Then
            'window below moved so the ponys position relativ to the window it is standing on has to be updated
            ownerPony.SetDesktopLocation(ownerPony.windowBounds.Left + (ownerPony.Location.X - ownerPony.oldWindowBounds.Left), ownerPony.windowBounds.Top - ownerPony.Height + 8)
        End If

        ' Unlike the base, a side collision neither turns the pony around nor ends the action.
        If ownerPony.collisionBelow Then 'on ground 
            timeLeft -= 1
            If timeLeft <= 0 Then
                hasEnded = True 'time's up
            End If
        Else
            'no ground so fall
            ownerPony.triggeredEvent = ownerPony.fallAction
        End If

    End Sub

    ''' <summary>
    ''' Shadows rather than overrides, so the caller must name this class to get this parser. It
    ''' returns the base type while building the subclass, with the same fields and the same
    ''' min-greater-than-max rejection.
    ''' </summary>
    Public Shared Shadows Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionTimeBased
        Dim parts() As String = str.Split(",")
        Dim imgR, imgL As Image
        If parts.Length = 8 Then
            imgR = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(5).Trim)
            imgL = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(6).Trim)
            If CInt(parts(2)) > CInt(parts(3)) Then Return Nothing
            Return New PonyActionTimeBasedIgnoreBorder(parts(0), parts(1), parts(2), parts(3), parts(4), imgR, imgL, pony, parts(7))
        End If
        If parts.Length = 7 Then
            imgR = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(5).Trim)
            imgL = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(6).Trim)
            If CInt(parts(2)) > CInt(parts(3)) Then Return Nothing
            Return New PonyActionTimeBasedIgnoreBorder(parts(0), parts(1), parts(2), parts(3), parts(4), imgR, imgL, pony, 0)
        End If
        Return Nothing
    End Function
End Class
