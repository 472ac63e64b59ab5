' Sets the owner pony's facing direction once. initialize clears hasEnded, and the first update
' writes lookingRight and ends the action, so it takes effect within one tick. fromString accepts
' "right" or "left", optionally followed by a comma and a chance. Any other word or field count
' yields Nothing, and the chance text converts implicitly to the Integer parameter.
Partial Public Class PonyActionLookDirection
    Inherits PonyAction
    Dim direction As Boolean

    Public Sub New(ByVal _direction As Boolean, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(0, 0, Nothing, Nothing, owner, _chance)
        direction = _direction
    End Sub

    Public Overrides Sub initialize()
        Me.hasEnded = False
    End Sub

    Public Overrides Sub update()
        If hasEnded Then Exit Sub

        Me.ownerPony.lookingRight = direction
        Me.hasEnded = True
    End Sub

    Public Shared Function fromString(ByRef str As String, ByRef pony As Pony) As PonyActionLookDirection
        Dim parts() As String = str.Split(",")
        If parts.Length = 1 Then
            Select Case parts(0)
                Case "right"
                    Return New PonyActionLookDirection(True, pony, 0)
                Case "left"
                    Return New PonyActionLookDirection(False, pony, 0)
            End Select
        End If
        If parts.Length = 2 Then
            Select Case parts(0)
                Case "right"
                    Return New PonyActionLookDirection(True, pony, parts(1))
                Case "left"
                    Return New PonyActionLookDirection(False, pony, parts(1))
            End Select
        End If
        Return Nothing
    End Function

End Class
