''' <summary>
''' Holds one or more actions for an owner pony and, on activate, runs one of them on that pony. The
''' constructor and addAction grow the action list and the running chance total together.
''' chooseAction draws by weight only when more than one action exists. Speak actions run once, and
''' the pony's previous action is then restored.
''' </summary>
Public Class Interaction
    Private actionsToTrigger As New List(Of PonyAction)
    Private owner As Pony
    Private chosenAction As PonyAction
    Private wholeChance As Integer = 0

    'MUSTN'T be empty constructor!
    Public Sub New(ByRef _actionToTrigger As PonyAction, ByRef _owner As Pony)
        actionsToTrigger.Add(_actionToTrigger)
        wholeChance += _actionToTrigger.chance
        owner = _owner
    End Sub
    Public Sub activate()
        If actionsToTrigger.Count = 1 Then
            chosenAction = actionsToTrigger(0)
        Else
            chosenAction = chooseAction()
        End If
        ' Speaking runs one initialize and update, then puts back the earlier action so speech
        ' doesn't replace ongoing behaviour.
        If TypeOf chosenAction Is PonyActionSpeak Then
            Dim previousAction As PonyAction = owner.currentAction
            owner.currentAction = chosenAction
            owner.currentAction.initialize()
            owner.currentAction.update()
            owner.currentAction = previousAction
        Else
            owner.currentAction = chosenAction
            owner.currentAction.initialize()
            owner.currentAction.update()
        End If
    End Sub
    Private Function chooseAction() As PonyAction 'returns chosen action
        ' Weighted draw: chances 3 and 5 give wholeChance 8; values 0–2 pick the first, while 3–7
        ' become 0–4 after subtracting 3 and pick the second.
        Dim value = owner.randomGenerator.Next(wholeChance)
        For n = 0 To actionsToTrigger.Count - 1
            If actionsToTrigger(n).chance > value Then
                Return actionsToTrigger(n)
            End If
            value -= actionsToTrigger(n).chance
        Next
        MessageBox.Show("A little unexpected error occured. Please report to the author that this MessageBox has opened, it's important!")
        Return actionsToTrigger(0)
    End Function
    Public Sub addAction(ByRef newAction As PonyAction)
        actionsToTrigger.Add(newAction)
        wholeChance += newAction.chance
    End Sub
End Class
