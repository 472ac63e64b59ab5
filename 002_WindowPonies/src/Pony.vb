Public Class Pony

    Public Declare Function WindowFromPoint Lib "user32.dll" (ByVal xPoint As Integer, ByVal yPoint As Integer) As Integer
    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Public Declare Function GetAncestor Lib "user32.dll" (ByVal hwnd As Integer, ByVal gaFlags As Integer) As Integer   'tge ancestor of the window we want is the root-owner window

    ''' <summary>
    ''' Field order matches the Win32 RECT layout filled by GetWindowRect.
    ''' </summary>
    Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Friend Shared allPonies As New List(Of Pony)
    Friend Shared collisionIgnoringWindows As New List(Of Form)
    Friend Shared disableSpeaking As Boolean = False
    Friend Shared disableCursorChasing As Boolean = False
    Friend Shared disableInteractions As Boolean = False
    Friend Shared enableMultiscreen As Boolean = False
    Friend oldHeight As Integer = 0
    Friend oldWidth As Integer = 0
    Friend oldCollisionOffset As Integer = 0
    Friend optionalActions As New List(Of PonyAction)
    Friend eventActions As New List(Of PonyAction)
    Friend allInteractions As New Dictionary(Of String, Interaction)
    Private point As Point
    Friend triggeredEvent As Integer = -1
    Friend fallAction As Integer = -1
    Friend currentAction As PonyAction
    Friend lookingRight As Boolean = True
    Friend windowBounds As RECT
    Friend windowPointer As Integer = 0
    Friend oldWindowBounds As RECT
    Friend oldWindowPointer As Integer = 0
    Friend randomGenerator As New Random
    Private notDragged As Boolean = True
    Private wholeChance As Integer = 0
    Friend currentScreen As Screen
    Friend ponyName As String
    Friend bubble As SpeechBubble

    ''' <summary>
    ''' Reads &lt;path&gt;/Pony.ini line by line. Lines starting with ' and empty lines are skipped.
    ''' A bad line shows a message and is left out, and the rest are still read.
    ''' </summary>
    Public Sub New(ByRef path As String)
        ' This call is required by the designer.
        bubble = New SpeechBubble(Me)
        InitializeComponent()


        CachedImageLoader.reset()

        Dim splitPath() As String = path.Split({System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar})   'the last part of the path gives the name of the pony

        ponyName = splitPath(splitPath.Length - 1)


        Dim reader As IO.StreamReader = Nothing
        Try
            reader = New IO.StreamReader(path & System.IO.Path.DirectorySeparatorChar & "Pony.ini")
            Dim lines As New Dictionary(Of String, PonyAction)
            While reader.EndOfStream = False                                        'for every line in our pony file
                Dim offset As Integer = 0
                Dim line As String = reader.ReadLine()
                If line.StartsWith("'") = False And line <> "" Then

                    If line.ToLower.StartsWith("interaction with ") Then            'if the line is an interaction with some pony
                        Dim interactionSplitt() As String = line.Split(":", 2, StringSplitOptions.RemoveEmptyEntries)
                        If interactionSplitt.Length <> 2 Then
                            MessageBox.Show("error in pony " & ponyName & ": Interaction " & line & " not correct")
                        Else
                            ' "interaction with " is 17 characters, so only the other pony's name
                            ' is left. For example, "interaction with Bob: wave" gives key "Bob"
                            ' and action "wave".
                            interactionSplitt(0) = interactionSplitt(0).Remove(0, 17).Trim
                            interactionSplitt(1) = interactionSplitt(1).Trim.ToLower                'we want the action names (at least the ones that can be called with SpeakInteraction) to not match the default actions
                            ' lines holds only actions from earlier lines, so an interaction must
                            ' come after the action it names.
                            If lines.ContainsKey(interactionSplitt(1)) = False Then
                                MessageBox.Show("error in pony " & ponyName & ": Interaction " & line & " not correct: " & interactionSplitt(1) & " is not a know action")
                            Else
                                If allInteractions.ContainsKey(interactionSplitt(0)) Then   'if we already have an interaction with that pony, we simply add another action
                                    allInteractions(interactionSplitt(0)).addAction(lines(interactionSplitt(1)))
                                Else                                                        'else we have to create a new interaction
                                    allInteractions.Add(interactionSplitt(0), New Interaction(lines(interactionSplitt(1)), Me))
                                End If
                            End If
                        End If
                    Else
                        Try
                            ' The offset is cut off before the line is split on colons. For
                            ' example, "a:timebasedAction:x offset = 12" leaves
                            ' "a:timebasedAction:x" with offset 12. A missing, non-numeric or
                            ' negative value skips the whole line.
                            If line.Contains(" offset =") Then                              'if the line has a offset to the ground (e.g. trees or other objects above the ground
                                Dim offsetSplit() As String = line.Split({" offset ="}, 2, StringSplitOptions.RemoveEmptyEntries)
                                If offsetSplit.Length <> 2 Then
                                    Throw New Exception("error with offset ")
                                Else
                                    line = offsetSplit(0)
                                    If Int32.TryParse(offsetSplit(1).Trim, offset) = False Then
                                        offset = 0
                                        Throw New Exception("error with offset: " & offsetSplit(1) & " is not a number")
                                    Else
                                        If offset < 0 Then
                                            Throw New Exception("error with offset: " & offsetSplit(1) & " offset cannot be less than 0")
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show("Error reading line " & line & " Details: " & ex.Message)
                            Continue While
                        End Try

                        ' This splits on every colon. Three parts define a new action and two
                        ' parts reuse a named one, so action parameters in split(2) cannot contain
                        ' a colon.
                        Dim split() As String = line.Split(":"c)                 'else we have a basic action
                        Dim action As PonyAction = Nothing
                        If split.Length = 3 Then
                            Try
                                Select Case split(1)            'the second part of the line is always the type of the action
                                    Case "timebasedAction"
                                        action = PonyActionTimeBased.fromString(split(2), path, Me)
                                    Case "timebasedActionRestart"
                                        action = PonyActionTimeBasedRestart.fromString(split(2), path, Me)
                                    Case "rockyStand"
                                        action = PonyActionTimeBasedIgnoreBorder.fromString(split(2), path, Me)
                                    Case "fallAction"
                                        action = PonyActionFalling.fromString(split(2), path, Me)
                                    Case "gotoForegroundWindow"
                                        action = PonyActionGotoWindow.fromString(split(2), path, Me)
                                    Case "chaseCursor"
                                        action = PonyActionChaseCursor.fromString(split(2), path, Me)
                                    Case "actionChain"
                                        ' Chains get the dictionary so they can refer to actions
                                        ' defined on earlier lines.
                                        action = PonyActionChain.fromString(split(2), lines, Me)
                                    Case "gotoRandomWindow"
                                        action = PonyActionGotoRandomWindow.fromString(split(2), path, Me)
                                    Case "lookDirection"
                                        action = PonyActionLookDirection.fromString(split(2), Me)
                                    Case "speakText"
                                        action = PonyActionSpeak.fromString(split(2), Me)
                                    Case "speechBubble"
                                        action = PonyActionSpeechBubble.fromString(split(2), path, Me)
                                    Case "ifThenElse"
                                        action = PonyActionIfThenElse.fromString(split(2), lines, Me)
                                    Case Else
                                        MessageBox.Show("Unknown type " & split(1) & " in " & line)
                                End Select
                            Catch ex As Exception
                                MessageBox.Show("Error reading line " & line & " - Details: " & ex.Message)
                            End Try
                        ElseIf split.Length = 2 Then                            'and we can have an action that is already defined (e.g. for action chain or optional actions)
                            Try
                                action = lines(split(1))
                            Catch ex As Collections.Generic.KeyNotFoundException
                                action = Nothing
                            End Try
                        Else
                            MessageBox.Show("Error reading line " & line & " - wrong format")
                        End If

                        If IsNothing(action) Then
                            MessageBox.Show("Error reading line " & line & " - something wrong with the Format")
                        Else
                            ' The offset is subtracted from the image bottom in collisionBelow.
                            action.collisionOffset = offset
                            Select Case split(0)                                'the first part of the line tells us in which way the action should be used
                                Case "noGround"                                 'triggered by touching ground
                                    eventActions.Add(action)
                                    ' Each noGround line overwrites this index, so the last one in
                                    ' the file becomes the falling action.
                                    fallAction = eventActions.Count - 1
                                Case "randomAction"                             'possible random Action
                                    optionalActions.Add(action)
                                Case Else                                       'all other cases
                                    ' Keys are lower case, so a name referenced by an interaction
                                    ' or by a two-part line must be written in lower case to be
                                    ' found. Names must be unique: Dictionary.Add throws on a
                                    ' duplicate, and only AccessViolationException is caught
                                    ' around this loop, so that exception leaves the constructor.
                                    lines.Add(split(0).ToLower, action)         '.tolower because of speechbubble
                            End Select

                        End If
                    End If
                End If
            End While
        Catch ex As AccessViolationException
            MessageBox.Show("Critical Error, aborting creation of pony. Please restart the Application Details: " & ex.Message)
            Exit Sub
        Finally
            If Not IsNothing(reader) Then reader.Close()
        End Try

        ' pickRandomAction relies on this sum of all optional chances.
        For Each actionIt As PonyAction In optionalActions          'calculate the wholeChance of all actions so we can chose a random action
            wholeChance += actionIt.chance
        Next

        Randomize()

        ' The pony's own window is ignored when finding the window below.
        allPonies.Add(Me)       'initialize static variables
        collisionIgnoringWindows.Add(Me)

        ' Without a noGround line the timer is never started and currentAction stays Nothing,
        ' although the pony is already registered.
        If fallAction <> -1 Then        'the falling action is always the first action the pony uses
            currentAction = eventActions(fallAction)
            oldHeight = currentAction.ponyImageRight.Height
            oldWidth = currentAction.ponyImageRight.Width
            currentAction.initialize()
            Me.moveTimer.Enabled = True
            ' This is set only here unless enableMultiscreen updates it every tick.
            Me.currentScreen = Screen.FromControl(Me)
            speakText.ShowAlways = True
        Else
            MessageBox.Show("Error: no action for noGround found")
        End If

    End Sub


    Private Sub moveTimer_Tick(sender As System.Object, e As System.EventArgs) Handles moveTimer.Tick
        If enableMultiscreen Then
            Me.currentScreen = Screen.FromControl(Me)
        End If
        ' This checks the horizontal middle, 1 px below the image. For example, Location (100,200)
        ' with a 40x30 image checks (120,231).
        windowPointer = WindowFromPoint(Me.Location.X + Me.PonyPicture.Image.Width / 2, Me.Location.Y + Me.PonyPicture.Image.Height + 1)   'search for the window the pony is standing on. We check a point right below the pony, but half way on both sides. This avoids many problems
        ' Flag 2 is GA_ROOT. Only top-level handles can match the Form handles in
        ' collisionIgnoringWindows.
        windowPointer = GetAncestor(windowPointer, 2)
        If windowPointer = 0 Then
            windowPointer = oldWindowPointer    'if our pony falls, he should do so with the same walls he collided with in the step before
        End If
        ' If the point below lands on a pony or bubble window, the previous window is used
        ' instead. If that one is also ignored, the handle becomes 0, so only the screen bottom
        ' can stop the fall.
        For Each windowIgnore As Form In collisionIgnoringWindows
            If windowIgnore.Handle = windowPointer Then
                windowPointer = oldWindowPointer
                For Each formWindow As Form In collisionIgnoringWindows
                    If formWindow.Handle = windowPointer Then
                        windowPointer = 0
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

        ' Zeroed bounds mean no window. windowBelowMoved depends on this through its Top > 0 test.
        If GetWindowRect(windowPointer, windowBounds) = 0 Then  'window not found
            windowBounds.Top = 0
            windowBounds.Bottom = 0
            windowBounds.Right = 0
            windowBounds.Left = 0
        End If


        If notDragged Then  'only continue with calculations if the pony has not been dragged
            Me.currentAction.update()
            ' update may set triggeredEvent, so the event replaces the action before interactions
            ' are checked.
            Me.updateTriggeredEvents()      'falling is always triggered, interactions should only happen when the pony is not in the air
            If disableInteractions = False Then
                Me.updateInteractions()
            End If
            ' New random actions are drawn until one has not ended on its first update. Each one
            ' is initialized, updated and checked for triggered events before move.
            While (Me.currentAction.hasEnded)
                pickRandomAction()
                Me.currentAction.initialize()
                Me.currentAction.update()
                Me.updateTriggeredEvents()
            End While
            Me.currentAction.move()

            If currentAction.getImage.Equals(Me.PonyPicture.Image) = False Then     'redraw image if it has changed. The equal check avoids constant redrawing
                Me.PonyPicture.Image = currentAction.getImage
            End If

            ' These are saved only while not dragged. They feed the fallbacks above and
            ' windowBelowMoved.
            oldWindowBounds = windowBounds              'save the old values for the next move
            oldWindowPointer = windowPointer

        End If

    End Sub

    ''' <summary>
    ''' triggeredEvent indexes eventActions and is consumed once. -1 means nothing is pending.
    ''' </summary>
    Friend Sub updateTriggeredEvents()
        If Me.triggeredEvent <> -1 Then
            Me.currentAction = eventActions(Me.triggeredEvent)
            Me.triggeredEvent = -1
            Me.currentAction.initialize()
            Me.currentAction.update()
        End If
    End Sub

    Friend Function collisionBelow() As Boolean
        ' The bottom edge, less the collision offset, counts as landing when it is within the fall
        ' action's ySpeed of window top plus 8. For example, Y 100, image height 50, offset 0 and
        ' ySpeed 5 give a bottom of 150, which hits any window whose Top lies between 138 and 146,
        ' exclusive. This indexes eventActions(fallAction), so it needs a noGround action.
        If (Me.Location.Y + Me.PonyPicture.Image.Height - currentAction.collisionOffset + eventActions(fallAction).ySpeed > Me.windowBounds.Top + 8 And Me.Location.Y + Me.PonyPicture.Image.Height - currentAction.collisionOffset - eventActions(fallAction).ySpeed < Me.windowBounds.Top + 8) Then           'we check if the top of the window is between the pony before and after the current move plus 8 px from the top; 8 is chosen because that is the number of Pixels the title bar is set back into the window. if collison[1] has the size of the title bar, this will have to be adapted
            Return True
        End If
        ' Bottom of the screen, counted only while the pony overlaps the screen horizontally.
        If (Me.Location.Y + Me.PonyPicture.Image.Height - currentAction.collisionOffset + eventActions(fallAction).ySpeed > currentScreen.Bounds.Height + 8 And Me.Location.Y + Me.PonyPicture.Image.Height - currentAction.collisionOffset - eventActions(fallAction).ySpeed < currentScreen.Bounds.Height + 8 And (Me.Location.X > -Me.Width And Me.Location.X < currentScreen.Bounds.Width)) Then   'the same check for the bottom of the screen
            Return True
        End If
        Return False
    End Function

    Friend Function collisionRightLeft() As Boolean         'trivial proximity check
        ' xSpeed of the current action is added only on the side the pony faces.
        If (Me.windowBounds.Right - Me.windowBounds.Left > Me.Width) Then   'windows smaller than the pony don't restrict the horizontal movement
            If Me.lookingRight And (Me.Location.X + currentAction.xSpeed + Me.Width > windowBounds.Right) Then
                Return True
            End If
            If Me.lookingRight = False And (Me.Location.X - currentAction.xSpeed < windowBounds.Left) Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub pickRandomAction()          'pick a random action using the chance value for each action
        ' Next returns 0 to wholeChance-1. For chances 3, 5 and 2 the total is 10: 0-2 picks the
        ' first, 3-7 the second and 8-9 the third.
        Dim number As Integer = randomGenerator.Next(wholeChance)
        For i = 0 To optionalActions.Count - 1
            If optionalActions(i).chance > number Then
                currentAction = optionalActions(i)
                Exit For
            Else
                number -= optionalActions(i).chance
            End If
        Next
    End Sub

    Friend Function windowBelowMoved() As Boolean          'check if the window moved
        ' It counts as moved only when the window is the same, its bounds differ and Top > 0.
        If Me.windowPointer.Equals(oldWindowPointer) And Not windowBounds.Equals(oldWindowBounds) And windowBounds.Top > 0 Then    'windowBounds.Top is the title of the window, so it should always be 0 for cases that are no windows (e.g. empty desktop)
            Return True
        End If
        Return False
    End Function

    Private Sub ponyDragStart(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PonyPicture.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then  'if the pony is not standing still
            notDragged = False                              'avoid the rest of the updates in moveTimer_Tick
            If Me.fallAction <> -1 Then                     'set the appropriate Image
                PonyPicture.Image = eventActions(fallAction).getImage
            End If
            ' Grab offset inside the picture. The picture sits at 0,0 with no margin, so it equals
            ' the offset in the form, and the move handler subtracts it to keep the grab point.
            point.X = e.X                                   'remember the position of the mouse for dragging
            point.Y = e.Y
        End If
    End Sub

    Private Sub ponyDragStop(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PonyPicture.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then  'if the pony is no longer being dragged, we can continue with the moveTimer_Tick
            notDragged = True
        End If
    End Sub

    Private Sub ponyDragMove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PonyPicture.MouseMove
        If notDragged = False Then      'all we have to do is move the pony with respect to the mouse's movement
            Me.SetDesktopLocation(Cursor.Position.X - point.X, Cursor.Position.Y - point.Y)
        End If
    End Sub

    Private Sub PonyPicture_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PonyPicture.Click
        If e.Button = Windows.Forms.MouseButtons.Right Then     'if we right click, open the context menu
            ' The menu opens at the form's top-left corner, not at the cursor.
            RightClickMenu.Show(Me.Location)
        End If
    End Sub

    Private Sub RightClickMenu_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles RightClickMenu.ItemClicked
        Select Case e.ClickedItem.Name
            Case "Quit"                                             'terminate this pony
                Me.Close()
            Case "QuitAll"                                          'terminate every Pony on the screen
                ' This loop ends only because Pony_FormClosing removes each pony from allPonies.
                ' Without that removal, index 0 would be closed forever.
                While (Pony.allPonies.Count > 0)
                    Pony.allPonies(0).Close()
                End While
            Case "ShowMenu"                                         'show the mainMenu
                Dim mForm As New MainForm
                mForm.Visible = True
        End Select
    End Sub

    Private Sub Pony_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        allPonies.Remove(Me)                            'clean up our static variables
        collisionIgnoringWindows.Remove(Me)
        bubble.stopBubble()
        collisionIgnoringWindows.Remove(bubble)
        bubble.Close()
    End Sub

    Private ponyHandle As Integer
    Private ponyNumber As Integer
    Private ponyDistance As Integer
    Private timeUntilInteractionAllowed As Integer
    Private Sub updateInteractions()
        ' While counting down, no neighbour lookup happens at all.
        If timeUntilInteractionAllowed > 0 Then         'don't allow interactions to go off too many times in a row
            timeUntilInteractionAllowed -= 1
        Else
            If TypeOf currentAction Is PonyActionTimeBased Then         'interactions should trigger only when moving
                If lookingRight Then
                    ' The probe is 11 px beyond the facing edge and 15 px above the bottom, which
                    ' is where a neighbouring pony would stand.
                    Me.ponyHandle = WindowFromPoint(Me.Location.X + Me.Width + 11, Me.Location.Y + Me.Height - 15)     'find the window of the neighbouring pony
                Else
                    Me.ponyHandle = WindowFromPoint(Me.Location.X - 11, Me.Location.Y + Me.Height - 15)
                End If
                ponyHandle = GetAncestor(ponyHandle, 2)
                Me.ponyNumber = Me.getPonyNumber(ponyHandle)            'get the number of the pony from the window
                If ponyNumber <> -1 Then                                'ponyNumber -1 is an error
                    Me.ponyDistance = Me.calculateDistanceTo(allPonies(ponyNumber))
                    ' Both ponies must face opposite ways, both must run time-based actions, they
                    ' must share the window below, and the gap must be 0-10 px.
                    If (lookingRight <> allPonies(ponyNumber).lookingRight) And (TypeOf allPonies(ponyNumber).currentAction Is PonyActionTimeBased) And windowPointer = allPonies(ponyNumber).windowPointer And (ponyDistance >= 0 And ponyDistance <= 10) Then       'only interact if they are not looking torwards the same direction and if they are moving on the same window. We also check the distance just to make sure it's really the pony that is in range
                        If allInteractions.ContainsKey(allPonies(ponyNumber).ponyName) Then
                            allInteractions(allPonies(ponyNumber).ponyName).activate()  'finally execute the interaction
                            ' The cooldown is counted in ticks. 10000 ms / Interval 20 gives 500
                            ' ticks, about 10 seconds.
                            Me.timeUntilInteractionAllowed = (Math.Round(10000 / moveTimer.Interval, 0))         'For interactions to be allowed we need to wait a specific time.
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' This is the gap between my facing edge and the other pony. It is negative when they overlap
    ''' or the other pony is behind.
    ''' </summary>
    Public Function calculateDistanceTo(ByRef p As Pony) As Integer
        If Me.lookingRight Then
            Return p.Location.X - Me.Location.X - Me.Width
        Else
            Return Me.Location.X - p.Location.X - p.Width   'so p.Width hast to be calculated after p is updated, or else the result will not match what you see

        End If
    End Function


    ''' <summary>
    ''' Returns an index into allPonies, or -1 for any other window, such as a speech bubble.
    ''' Indexes shift when a pony closes.
    ''' </summary>
    Public Function getPonyNumber(ByRef windowHandle As Integer) As Integer 'searches the number of the pony throught his windowhandle
        For i = 0 To allPonies.Count - 1
            If allPonies(i).Handle = windowHandle Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
