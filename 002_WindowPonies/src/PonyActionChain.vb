Partial Public Class PonyActionChain
    Inherits PonyAction

    ''' <summary>
    ''' Steps run in list order, and current indexes the one now running.
    ''' </summary>
    Private chainedActions As List(Of PonyAction)

    Private current As Integer

    Public Sub New(ByRef actions As List(Of PonyAction), ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(0, 0, Nothing, Nothing, owner, _chance)
        chainedActions = actions
    End Sub

    'Called when the action should initialize itself and prepare to run next update.
    Public Overrides Sub initialize()
        hasEnded = False
        current = 0
        ' The chain needs at least one action. Restarting always begins at the first step.
        chainedActions(current).initialize()
    End Sub

    'Called when the action should update itself and react to how it changed the world. (such as setting hasEnded to true, or moving off screen)
    Public Overrides Sub update()
        If hasEnded Then
            Return
        End If

        chainedActions(current).update()
        ' Finished steps are passed over within the same update. Each next step is initialized and
        ' updated at once, so a step that ends during initialize costs no tick.
        While chainedActions(current).hasEnded
            current = current + 1
            If current >= chainedActions.Count Then
                hasEnded = True
                ' Current stays on the last step so move and getImage still have a valid index
                ' after the chain ends.
                current = current - 1
                Return
            End If
            chainedActions(current).initialize()
            chainedActions(current).update()
        End While
    End Sub

    'Alternative: called when the pony might want to move, but not as a reaction to changes in the world.
    Public Overrides Sub move()


        ' Has no hasEnded check of its own; the current step's move decides.
        chainedActions(current).move()
    End Sub

    'Called when somebody wants to know what image the action wants to show at any given time.
    Public Overrides Function getImage() As Drawing.Image
        Return chainedActions(current).getImage()
    End Function

    'Enter value as the last parameter to specify a chance (in whole number percents) this action has of getting randomly picked by the owning pony.
    Public Shared Function fromString(ByRef str As String, ByRef ownNameActions As Dictionary(Of String, PonyAction), ByRef pony As Pony) As PonyActionChain
        ' The last part is taken as the chance only if it parses as an integer; otherwise every
        ' part is an action name. For example, "walk,fall,25" gives two steps with chance 25. Any
        ' unknown name makes the whole chain Nothing.
        Dim parts() As String = str.Split(",")

        Dim actionList As New List(Of PonyAction)

        Dim optional_chance As Integer = 0
        Dim hasChance As Boolean = Integer.TryParse(parts(parts.Count - 1), optional_chance)

        If hasChance Then
            For i As Integer = 0 To parts.Count - 2
                Try
                    actionList.Add(ownNameActions(parts(i).ToLower()))
                Catch e As KeyNotFoundException
                    Return Nothing
                End Try
            Next

            Return New PonyActionChain(actionList, pony, optional_chance)
        Else
            For i As Integer = 0 To parts.Count - 1
                Try
                    actionList.Add(ownNameActions(parts(i).ToLower()))
                Catch e As KeyNotFoundException
                    Return Nothing
                End Try
            Next

            Return New PonyActionChain(actionList, pony, 0)
        End If

    End Function

End Class
