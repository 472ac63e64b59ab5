''' <summary>
''' The pony rules that rest on the user32.dll stand-in's answers, with real windows open on the
''' test display and the pony driven by its own timer.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' Each call makes a fresh work folder and pony, so no test reads another's Pony.ini; the 60000
    ''' ms rockyStand keeps a landed pony standing through a whole test, and the ifThenElse line
    ''' turns the pony left when a flyable window is found and right otherwise.
    ''' </summary>
    Private Shared Function Stander() As Pony
        WorkFolder()
        Return Launch(MakePony("Stander",
                              "noGround:fallAction:0,10,fall.png,fall.png",
                              "left:lookDirection:left",
                              "right:lookDirection:right",
                              "randomAction:rockyStand:0,0,60000,60000,false,stand.png,stand.png,10",
                              "randomAction:ifThenElse:flyableWindow,left,right"))
    End Function

    ''' <summary>Drops the pony above window and waits until it stands on it.</summary>
    Private Shared Sub LandOn(p As Pony, window As Form, x As Integer)
        ' Starting 150 px above the window top leaves the fall room to reach it; the pump stops as
        ' soon as the pony takes the ignore-border action, or after 4000 ms, so callers still
        ' assert that action themselves.
        p.SetDesktopLocation(x, window.Top - 150)
        Pump(4000, Function() TypeOf p.currentAction Is PonyActionTimeBasedIgnoreBorder)
    End Sub

    <Fact>
    Public Sub A_falling_pony_lands_on_the_top_edge_of_the_window_below()
        Test(Sub()
                 Dim window = OpenWindow(New Rectangle(100, 250, 300, 150))
                 Dim p = Stander()
                 LandOn(p, window, 200)
                 Assert.IsType(Of PonyActionTimeBasedIgnoreBorder)(p.currentAction)
                 ' windowPointer holds the handle of the window the pony stands on, compared as an
                 ' Int32.
                 Assert.Equal(window.Handle.ToInt32(), p.windowPointer)
                 ' The pony's bottom, Top plus image height, must lie from the window top to 16 px
                 ' below it.
                 Assert.InRange(p.Top + p.PonyPicture.Image.Height, window.Top, window.Top + 16)
                 ' A further 300 ms shows the pony stays on the window instead of falling on past
                 ' it.
                 Pump(300)
                 Assert.IsType(Of PonyActionTimeBasedIgnoreBorder)(p.currentAction)
             End Sub)
    End Sub

    <Fact>
    Public Sub A_walking_pony_turns_at_the_window_edge_and_ends_where_both_sides_are_walls()
        Test(Sub()
                 Dim window = OpenWindow(New Rectangle(100, 250, 300, 150))
                 Dim p = Stander()
                 LandOn(p, window, 300)
                 Dim walk = New PonyActionTimeBased(2, 0, 60000, 60000, False, p.PonyPicture.Image, p.PonyPicture.Image, p, 0)
                 p.lookingRight = True
                 ' One pixel inside the right edge while looking right, the next step meets the
                 ' edge, so the pony turns left and the walk goes on.
                 p.SetDesktopLocation(window.Right - p.Width - 1, p.Top)
                 p.currentAction = walk
                 walk.initialize()
                 Pump(200)
                 Assert.False(p.lookingRight)
                 Assert.False(walk.hasEnded)

                 ' A window only 2 px wider than the pony leaves walls on both sides, so the walk
                 ' ends instead of turning.
                 window.Width = p.Width + 2
                 p.SetDesktopLocation(window.Left + 1, p.Top)
                 p.currentAction = walk
                 walk.initialize()
                 Pump(200)
                 Assert.True(walk.hasEnded)
             End Sub)
    End Sub

    <Fact>
    Public Sub A_standing_pony_follows_its_window_when_it_moves()
        Test(Sub()
                 Dim window = OpenWindow(New Rectangle(100, 250, 300, 150))
                 Dim p = Stander()
                 LandOn(p, window, 200)
                 Dim offset = p.Left - window.Left
                 window.Location = New Point(130, 200)
                 Pump(500)
                 Assert.Equal(130 + offset, p.Left)
                 ' Moving the window to (130, 200) carries the pony by the same offset, and its
                 ' top sits 8 px lower than height alone gives, so it overlaps the window top.
                 Assert.Equal(200 - p.Height + 8, p.Top)
                 Assert.IsType(Of PonyActionTimeBasedIgnoreBorder)(p.currentAction)
             End Sub)
    End Sub

    <Fact>
    Public Sub IfThenElse_finds_a_flyable_window_only_where_one_is_open()
        Test(Sub()
                 Dim p = Stander()
                 ' With the timer stopped, initialize and update run only when the test calls
                 ' them.
                 p.moveTimer.Stop()
                 Dim fly = p.optionalActions(1)
                 p.lookingRight = False
                 fly.initialize()
                 fly.update()
                 Assert.True(p.lookingRight)

                 OpenWindow(New Rectangle(300, 300, 120, 100))
                 fly.initialize()
                 fly.update()
                 Assert.False(p.lookingRight)
             End Sub)
    End Sub

    <Fact>
    Public Sub GotoRandomWindow_leaves_out_its_own_small_and_covered_windows_and_walks_to_another()
        Test(Sub()
                 Dim p = Stander()
                 p.SetDesktopLocation(20, 100)
                 p.moveTimer.Stop()
                 OpenWindow(New Rectangle(20, 300, 30, 100))                 ' narrower than the pony
                 OpenWindow(New Rectangle(300, 300, 100, 80))                ' covered by the next
                 OpenWindow(New Rectangle(280, 10, 200, 400))                ' its top too high
                 Dim go = New PonyActionGotoRandomWindow(4, 4, p.PonyPicture.Image, p.PonyPicture.Image, p, 0)
                 p.currentAction = go
                 go.initialize()
                 ' None of the three windows qualifies, so the action ends at once.
                 Assert.True(go.hasEnded)

                 Dim target = OpenWindow(New Rectangle(500, 300, 120, 100))
                 go.initialize()
                 Assert.False(go.hasEnded)
                 go.update()
                 ' The destination falls inside the target's span, from 500 to 620 minus 40.
                 Assert.InRange(go.xDestination, 500, 620 - 40)
                 ' This puts the pony's bottom on the window top: 300 minus image height.
                 Assert.Equal(300 - p.PonyPicture.Image.Height, go.yDestination)
                 ' At most 500 hand-driven steps, stopping once the action ends.
                 For steps = 1 To 500
                     If go.hasEnded Then Exit For
                     go.move()
                     go.update()
                 Next
                 Assert.True(go.hasEnded)
                 Assert.Equal(target.Handle.ToInt32(), p.windowPointer)
                 ' On arrival the pony settles 8 px below its destination, the same overlap the
                 ' follow test checks.
                 Assert.Equal(300 - p.PonyPicture.Image.Height + 8, p.Top)
             End Sub)
    End Sub
End Class
