' Shows a line of text as a tooltip beside the owner pony for a single update. initialize ends the
' action immediately when Pony.disableSpeaking is set; otherwise the first update sets and shows
' the tooltip for the stored duration, then ends. fromString reads text, duration and an optional
' chance. Any other field count gives Nothing, so the text itself cannot contain commas.
Partial Public Class PonyActionSpeak
    Inherits PonyAction

    Dim text As String
    Dim duration As String

    Public Sub New(ByVal _text As String, ByVal _duration As String, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(0, 0, Nothing, Nothing, owner, _chance)
        text = _text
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

        ownerPony.speakText.SetToolTip(Me.ownerPony, text)
        ownerPony.speakText.Show(text, ownerPony, duration)
        hasEnded = True

    End Sub

    Public Shared Function fromString(ByRef str As String, ByRef pony As Pony) As PonyActionSpeak
        Dim parts() As String = str.Split(",")
        If parts.Length = 3 Then
            Return New PonyActionSpeak(parts(0), parts(1), pony, parts(2))
        End If
        If parts.Length = 2 Then
            Return New PonyActionSpeak(parts(0), parts(1), pony, 0)
        End If
        Return Nothing
    End Function
End Class
