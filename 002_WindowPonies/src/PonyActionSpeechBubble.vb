' Shows an image speech bubble through the owner pony's bubble object and ends after one update.
' If Pony.disableSpeaking is set, initialize ends it before anything appears. The bubble image is
' loaded once when the action is parsed.
Imports System.Drawing
Imports System.IO
Partial Public Class PonyActionSpeechBubble
    Inherits PonyAction

    Dim bubble As Image
    Dim duration As String

    Public Sub New(ByRef _bubble As Image, ByVal _duration As String, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(0, 0, Nothing, Nothing, owner, _chance)
        bubble = _bubble
        duration = _duration
    End Sub

    Public Overrides Sub initialize()
        If Pony.disableSpeaking Then
            Me.hasEnded = True
        Else
            Me.hasEnded = False

        End If
    End Sub

    Public Overrides Sub update()
        If hasEnded Then Exit Sub

        ownerPony.bubble.startBubble(bubble, duration)
        hasEnded = True

    End Sub

    ''' <summary>
    ''' Fields are image file name, duration and an optional chance. The name is trimmed and joined
    ''' to path with the platform separator, and any other field count yields Nothing.
    ''' </summary>
    Public Shared Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionSpeechBubble
        Dim parts() As String = str.Split(",")
        If parts.Length = 3 Then
            Return New PonyActionSpeechBubble(CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(0).Trim), parts(1), pony, parts(2))
        End If
        If parts.Length = 2 Then
            Return New PonyActionSpeechBubble(CachedImageLoader.load(path & IO.Path.DirectorySeparatorChar & parts(0).Trim), parts(1), pony, 0)
        End If
        Return Nothing
    End Function
End Class
