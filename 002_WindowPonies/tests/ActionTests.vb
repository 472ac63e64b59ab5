''' <summary>
''' The five action types that hold no art of their own, read by Pony from its Pony.ini and run
''' through initialize and update as Pony runs them.
''' </summary>
Public Class ActionTests

    ''' <summary>
    ''' Set by WithPony before each body runs. The test bodies reach the launched pony through this
    ''' field.
    ''' </summary>
    Private pony As Pony

    Private Sub WithPony(body As Action)
        Test(Sub()
                 WorkFolder()
                 ' The randomAction lines are read into optionalActions in file order: 0 and 1 are
                 ' the chains, 2 and 3 the ifThenElse lines, 4 speakText and 5 speechBubble. The
                 ' named actions left and right are the steps and branches those lines refer to.
                 pony = Launch(MakePony("Tester",
                     "noGround:fallAction:0,10,fall.png,fall.png",
                     "left:lookDirection:left",
                     "right:lookDirection:right,0",
                     "randomAction:actionChain:left,right,30",
                     "randomAction:actionChain:right,left,30",
                     "randomAction:ifThenElse:ground,left,right",
                     "randomAction:ifThenElse:ground,left,5",
                     "randomAction:speakText:Hello,1000,5",
                     "randomAction:speechBubble:bubble.png,1000,5"))
                 body()
             End Sub)
    End Sub

    ''' <summary>
    ''' Runs an action the way the pony would. It is made current, initialized, and then updated
    ''' once, unless initialize has already ended it.
    ''' </summary>
    Private Function Run(action As PonyAction) As PonyAction
        pony.currentAction = action
        action.initialize()
        If Not action.hasEnded Then action.update()
        Return action
    End Function

    Private Sub StandOnScreenBottom(onGround As Boolean)
        ' This is the ground line: the picture's bottom sits at the screen height + 8, the same
        ' formula the fall tests use. Off the ground lifts the pony 200 px above it.
        Dim bottom = pony.currentScreen.Bounds.Height + 8 - pony.PonyPicture.Image.Height
        pony.SetDesktopLocation(100, If(onGround, bottom, bottom - 200))
    End Sub

    <Fact>
    Public Sub Chain_runs_its_steps_in_order_and_ends_after_the_last()
        WithPony(Sub()
                     ' The chain line's trailing 30 is read as its chance.
                     Assert.Equal(30, pony.optionalActions(0).chance)
                     ' The chain runs left then right, so the pony ends facing right. The reverse
                     ' chain ends facing left.
                     Assert.True(Run(pony.optionalActions(0)).hasEnded)
                     Assert.True(pony.lookingRight)
                     Assert.True(Run(pony.optionalActions(1)).hasEnded)
                     Assert.False(pony.lookingRight)
                 End Sub)
    End Sub

    <Fact>
    Public Sub IfThenElse_takes_the_then_branch_when_its_condition_holds()
        WithPony(Sub()
                     ' On the ground the condition ground holds, so the then branch left turns the
                     ' pony from right to left.
                     StandOnScreenBottom(True)
                     pony.lookingRight = True
                     Run(pony.optionalActions(2))
                     Assert.False(pony.lookingRight)
                 End Sub)
    End Sub

    <Fact>
    Public Sub IfThenElse_takes_the_else_branch_or_ends_when_its_condition_fails()
        WithPony(Sub()
                     StandOnScreenBottom(False)
                     pony.lookingRight = False
                     ' Off the ground the else branch right runs, and the action ends after that
                     ' one update.
                     Assert.True(Run(pony.optionalActions(2)).hasEnded)
                     Assert.True(pony.lookingRight)

                     pony.lookingRight = False
                     ' This line's third field, 5, is read as its chance, so the action has no
                     ' else branch. Failing its condition, it ends in initialize alone and leaves
                     ' the facing unchanged.
                     Dim noElse = pony.optionalActions(3)
                     Assert.Equal(5, noElse.chance)
                     pony.currentAction = noElse
                     noElse.initialize()
                     Assert.True(noElse.hasEnded)
                     Assert.False(pony.lookingRight)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LookDirection_sets_the_facing_and_ends()
        WithPony(Sub()
                     Dim turn = PonyActionLookDirection.fromString("left", pony)
                     pony.lookingRight = True
                     Run(turn)
                     Assert.False(pony.lookingRight)
                     Assert.True(turn.hasEnded)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Speak_and_speechBubble_end_at_once_when_speaking_is_disabled()
        WithPony(Sub()
                     ' This flag is shared by every pony. Both speaking actions must end in
                     ' initialize, and the bubble's timer must not start.
                     Pony.disableSpeaking = True
                     For Each speaking In {pony.optionalActions(4), pony.optionalActions(5)}
                         pony.currentAction = speaking
                         speaking.initialize()
                         Assert.True(speaking.hasEnded)
                     Next
                     Assert.False(pony.bubble.mainTimer.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Speak_and_speechBubble_run_once_when_speaking_is_enabled()
        WithPony(Sub()
                     Assert.True(Run(pony.optionalActions(4)).hasEnded)
                     Assert.Equal("Hello", pony.speakText.GetToolTip(pony))
                     ' Stopping movement keeps the pony still, so the bubble's position can be
                     ' checked against it.
                     pony.moveTimer.Stop()
                     StandOnScreenBottom(True)
                     Assert.True(Run(pony.optionalActions(5)).hasEnded)
                     Dim bubble = pony.bubble
                     Assert.True(bubble.mainTimer.Enabled)
                     Assert.True(bubble.Visible)
                     Assert.Same(CachedImageLoader.load(IO.Path.Combine("ponies", "Tester", "bubble.png")), bubble.bubblePicture.Image)
                     Pump(300)
                     ' After 300 ms the bubble is centred over the pony within 1 px, and its
                     ' bottom touches the pony's top.
                     Assert.InRange(bubble.Left + bubble.Width / 2 - (pony.Left + pony.Width / 2), -1, 1)
                     Assert.Equal(pony.Top, bubble.Bottom)
                     ' Reads the real screen pixel at the centre of the bubble picture, which must
                     ' be white.
                     Dim centre = bubble.PointToScreen(New Point(bubble.bubblePicture.Width \ 2, bubble.bubblePicture.Height \ 2))
                     Using shot As New Bitmap(1, 1)
                         Graphics.FromImage(shot).CopyFromScreen(centre, Point.Empty, shot.Size)
                         Assert.Equal(Color.White.ToArgb(), shot.GetPixel(0, 0).ToArgb())
                     End Using
                     ' Waits up to 1500 ms for the bubble, shown for 1000 ms, to hide.
                     Pump(1500, Function() Not bubble.Visible)
                     Assert.False(bubble.Visible)
                 End Sub)
    End Sub
End Class
