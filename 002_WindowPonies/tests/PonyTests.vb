Imports System.IO

''' <summary>A pony read from its Pony.ini, its weighted picks, its fall and its meetings.</summary>
Public Class PonyTests

    Private Shared Function Shipped(name As String) As Pony
        ' Shipped ponies are read from the output folder, so the current folder is switched there
        ' first.
        Environment.CurrentDirectory = OutputFolder
        Return Launch(Path.Combine("ponies", name))
    End Function

    <Fact>
    Public Sub A_pony_holds_the_actions_chances_offset_and_interactions_of_its_Pony_ini()
        Test(Sub()
                 Dim p = Shipped("Fluttershy")
                 Assert.Equal("Fluttershy", p.ponyName)
                 ' The fall action is kept in eventActions under the key fallAction. The random
                 ' actions keep their file order, together with their chances and collision
                 ' offsets.
                 Assert.IsType(Of PonyActionFalling)(p.eventActions(p.fallAction))
                 Assert.Equal({GetType(PonyActionTimeBased), GetType(PonyActionTimeBasedIgnoreBorder), GetType(PonyActionTimeBasedRestart), GetType(PonyActionChain)},
                              p.optionalActions.Select(Function(a) a.GetType()))
                 Assert.Equal({40, 20, 10, 15}, p.optionalActions.Select(Function(a) a.chance))
                 Assert.Equal({0, 4, 0, 0}, p.optionalActions.Select(Function(a) a.collisionOffset))
                 ' The two shipped ponies each name the other as their only interaction partner.
                 Assert.Equal({"Applejack"}, p.allInteractions.Keys)

                 Dim other = Shipped("Applejack")
                 Assert.Equal({GetType(PonyActionTimeBased), GetType(PonyActionTimeBasedRestart), GetType(PonyActionGotoWindow), GetType(PonyActionChaseCursor), GetType(PonyActionIfThenElse)},
                              other.optionalActions.Select(Function(a) a.GetType()))
                 Assert.Equal({"Fluttershy"}, other.allInteractions.Keys)
             End Sub)
    End Sub

    <Fact>
    Public Sub A_bad_line_gives_a_message_and_the_rest_is_still_read()
        Test(Sub()
                 WorkFolder()
                 ' The second to fourth lines are malformed or unknown. Only the last randomAction
                 ' line is valid.
                 Dim folder = MakePony("Odd",
                                       "noGround:fallAction:0,10,fall.png,fall.png",
                                       "randomAction:timebasedAction:2,0,100,200,true,walk.png,walk.png,5 offset = -3",
                                       "randomAction:flyAway:1,2",
                                       "interaction with Nobody: unknown",
                                       "randomAction:timebasedAction:2,0,100,200,true,walk.png,walk.png,5")
                 Dim p As Pony = Nothing
                 ' Launching raises four message dialogs, but reading goes on. The last line still
                 ' becomes the only optional action, and no interaction is kept.
                 Assert.Equal(4, AnswerDialogs(Sub() p = Launch(folder), DialogResult.OK).Count)
                 Assert.Single(p.optionalActions)
                 Assert.Empty(p.allInteractions)
             End Sub)
    End Sub

    <Fact>
    Public Sub Random_actions_and_interaction_actions_are_picked_by_weight()
        Test(Sub()
                 Dim p = Shipped("Fluttershy")
                 ' FixedRandom returns value on every draw, so each pick is forced.
                 Dim draw As New FixedRandom()
                 p.randomGenerator = draw
                 ' Chances 40, 20, 10 and 15 add up to 85 and split draws 0..84 into bands: 0-39
                 ' picks action 0, 40-59 action 1, 60-69 action 2 and 70-84 action 3. Each pair
                 ' below tests a band edge.
                 For Each pick In {(39, 0), (40, 1), (59, 1), (60, 2), (70, 3), (84, 3)}
                     draw.value = pick.Item1
                     CallPrivate(p, "pickRandomAction")
                     Assert.Same(p.optionalActions(pick.Item2), p.currentAction)
                 Next

                 ' Applejack meets Fluttershy with howdy (a spoken line, chance 10) or walk (40).
                 Dim other = Shipped("Applejack")
                 other.randomGenerator = draw
                 Dim standing = other.optionalActions(1)
                 other.currentAction = standing
                 ' Interaction chances 10 and 40 split the draw. A draw of 9 falls in the spoken
                 ' line, which shows its text without replacing the current action. A draw of 10
                 ' falls in walk, which becomes the current action.
                 draw.value = 9
                 other.allInteractions("Fluttershy").activate()
                 Assert.Same(standing, other.currentAction)
                 Assert.Equal("Howdy!", other.speakText.GetToolTip(other))
                 draw.value = 10
                 other.allInteractions("Fluttershy").activate()
                 Assert.Same(other.optionalActions(0), other.currentAction)
             End Sub)
    End Sub

    <Fact>
    Public Sub Falling_ends_on_the_ground_and_wraps_past_the_screen_bottom()
        Test(Sub()
                 Dim p = Shipped("Fluttershy")
                 p.moveTimer.Stop()
                 Dim fall = p.eventActions(p.fallAction)
                 p.currentAction = fall
                 fall.initialize()
                 ' On the ground line (screen height + 8 - picture height), a single update ends
                 ' the fall.
                 p.SetDesktopLocation(50, p.currentScreen.Bounds.Height + 8 - p.PonyPicture.Image.Height)
                 fall.update()
                 Assert.True(fall.hasEnded)

                 fall.initialize()
                 ' 20 px below the screen bottom the fall wraps and keeps going. The pony
                 ' reappears one picture height above the top, at an x that keeps the picture on
                 ' screen.
                 p.SetDesktopLocation(50, p.currentScreen.Bounds.Bottom + 20)
                 fall.update()
                 Assert.False(fall.hasEnded)
                 Assert.Equal(-fall.ponyImageRight.Height, p.Top)
                 Assert.InRange(p.Left, 0, p.currentScreen.Bounds.Right - fall.ponyImageRight.Width)
             End Sub)
    End Sub

    <Fact>
    Public Sub ChaseCursor_walks_to_the_pointer_backs_away_close_to_it_and_ends_when_chasing_is_disabled()
        Test(Sub()
                 Dim p = Shipped("Applejack")
                 p.moveTimer.Stop()
                 Dim chase = p.optionalActions(3)
                 p.currentAction = chase
                 chase.initialize()
                 ' The 40x32 picture at (200, 300) has its centre at (220, 316); the speed is 3.
                 For Each pointer In {(New Point(520, 316), 3), (New Point(230, 316), -3), (New Point(220, 316), 0)}
                     ' Each case starts again from (200, 300). A cursor 300 px right of the centre
                     ' moves the pony +3. A cursor 10 px right is close, so the pony backs away by
                     ' -3. A cursor on the centre leaves it still.
                     p.SetDesktopLocation(200, 300)
                     Cursor.Position = pointer.Item1
                     chase.update()
                     chase.move()
                     Assert.Equal(200 + pointer.Item2, p.Left)
                 Next

                 ' This shared flag makes the chase end in initialize.
                 Pony.disableCursorChasing = True
                 chase.initialize()
                 Assert.True(chase.hasEnded)
             End Sub)
    End Sub

    <Fact>
    Public Sub Two_ponies_that_meet_face_to_face_interact()
        Test(Sub()
                 WorkFolder()
                 ' A 60 s stand, so neither pony wanders off during the test.
                 Dim standing = "randomAction:rockyStand:0,0,60000,60000,false,stand.png,stand.png,10"
                 ' Only the first pony has an interaction. Meeting the second pony runs turn,
                 ' which makes the first pony look left.
                 Dim ann = Launch(MakePony("Ann", "noGround:fallAction:0,10,fall.png,fall.png", standing,
                                           "turn:lookDirection:left", "interaction with Bea: turn"))
                 Dim bea = Launch(MakePony("Bea", "noGround:fallAction:0,10,fall.png,fall.png", standing))
                 Dim ground = ann.currentScreen.Bounds.Height + 8 - ann.PonyPicture.Image.Height
                 bea.lookingRight = False
                 ann.SetDesktopLocation(100, ground)
                 ' Both ponies stand on the same ground line, 5 px apart, with the second facing
                 ' left toward the first. Up to 1500 ms is allowed for the meeting and the turn.
                 bea.SetDesktopLocation(100 + ann.Width + 5, ground)
                 Pump(1500, Function() Not ann.lookingRight)
                 Assert.False(ann.lookingRight)
             End Sub)
    End Sub
End Class
