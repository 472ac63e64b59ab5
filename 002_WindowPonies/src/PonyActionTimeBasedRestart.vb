' A timed action that resets its images to fresh copies on every start. The constructor saves
' clones of the images it was given, and each initialize replaces the current images with new
' clones of those. It then pushes the result straight into the pony's picture box. Duration,
' direction and movement all come from the base class.
Imports System.Drawing
Imports System.IO
Public Class PonyActionTimeBasedRestart
    Inherits PonyActionTimeBased
    Dim originalImageRight As Image = Nothing
    Dim originalImageLeft As Image = Nothing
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
        ' Both images must be non-null here, since Clone is called on them directly.
        originalImageRight = ponyImageRight.Clone
        originalImageLeft = ponyImageLeft.Clone
    End Sub
    Public Overrides Sub initialize()
        MyBase.initialize()
        ' New clones on every start, so a run never reuses the image objects of the previous run.
        ponyImageRight = originalImageRight.Clone
        ponyImageLeft = originalImageLeft.Clone
        ' Shows the fresh image immediately rather than waiting for the next draw.
        ownerPony.PonyPicture.Image = Me.getImage
    End Sub

    ''' <summary>
    ''' Same field layout and min-greater-than-max rejection as the base parser; Shadows means the
    ''' caller must name this class.
    ''' </summary>
    Public Shared Shadows Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionTimeBasedRestart
        Dim parts() As String = str.Split(",")
        Dim imgR, imgL As Image
        If parts.Length = 8 Then
            imgR = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(5).Trim)
            imgL = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(6).Trim)
            If CInt(parts(2)) > CInt(parts(3)) Then Return Nothing
            Return New PonyActionTimeBasedRestart(parts(0), parts(1), parts(2), parts(3), parts(4), imgR, imgL, pony, parts(7))
        End If
        If parts.Length = 7 Then
            imgR = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(5).Trim)
            imgL = CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(6).Trim)
            If CInt(parts(2)) > CInt(parts(3)) Then Return Nothing
            Return New PonyActionTimeBasedRestart(parts(0), parts(1), parts(2), parts(3), parts(4), imgR, imgL, pony, 0)
        End If
        Return Nothing
    End Function
End Class
