' Runs one of two child actions depending on whether every listed condition holds when the action
' starts. initialize evaluates the conditions in order and stops at the first one that fails. It
' then picks actionTrue or actionFalse and initializes it. After that, update, move and getImage
' all forward to that chosen child. When no false branch exists and a condition fails, the action
' ends at once. The flyableWindow condition asks Windows to enumerate top-level windows through
' EnumProc. EnumProc fills allPossibleWindows with candidates, and windowBnds is scratch space
' shared by EnumProc and checkCondition.
Imports System.Drawing
Partial Public Class PonyActionIfThenElse
    Inherits PonyAction

    Enum PossibleConditions
        flyableForegroundWindow
        flyableWindow
        noGround
        ground
    End Enum

    ''' <summary>
    ''' Conditions are combined with AND; an empty list counts as true.
    ''' </summary>
    Dim conditions As List(Of PossibleConditions)
    Dim resultTrue As Boolean
    Dim actionTrue As PonyAction
    Dim actionFalse As PonyAction
    ''' <summary>
    ''' Set on every initialize. It stays actionTrue when the false branch is missing, so move and
    ''' getImage still forward to actionTrue in that case.
    ''' </summary>
    Dim choosenAction As PonyAction

    Private Declare Function GetForegroundWindow Lib "user32.dll" () As Integer
    Public Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As MyDelegateCallBack, ByVal lParam As Integer) As Integer

    Public Delegate Function MyDelegateCallBack(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function EnumDesktopWindows Lib "user32.dll" (ByVal hDesktop As Integer, ByVal lpEnumFunc As MyDelegateCallBack, ByVal lParam As Integer) As Integer

    Public Declare Function IsWindowVisible Lib "user32.dll" (ByVal hwnd As Integer) As Integer

    Dim windowPtr As Integer
    Dim windowBnds As Pony.RECT
    Dim windowOffset As Integer
    ''' <summary>
    ''' Kept in a field so the delegate object passed to native EnumWindows stays referenced by this
    ''' action for as long as the action exists.
    ''' </summary>
    Dim del As MyDelegateCallBack
    Dim allPossibleWindows As List(Of Integer)

    Public Sub New(ByRef _conditions As List(Of PossibleConditions), ByRef _actionTrue As PonyAction, ByRef _actionFalse As PonyAction, ByRef owner As Pony, ByVal _chance As Integer)
        ' Speeds and images are zero and Nothing because this action draws and moves only through
        ' the chosen child.
        MyBase.New(0, 0, Nothing, Nothing, owner, _chance)
        conditions = _conditions
        actionTrue = _actionTrue
        actionFalse = _actionFalse
        del = New MyDelegateCallBack(AddressOf EnumProc)
        allPossibleWindows = New List(Of Integer)
    End Sub


    ''' <summary>
    ''' Called by EnumWindows once per top-level window. It always returns 1, so enumeration never
    ''' stops early, and it adds a window to allPossibleWindows only if every filter passes.
    ''' </summary>
    Function EnumProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
        If IsWindowVisible(hwnd) Then ' do only visible windows
            Pony.GetWindowRect(hwnd, windowBnds)

            'makes sure the window is not forbidden
            For Each f As Form In Pony.collisionIgnoringWindows
                If f.Handle = hwnd Then Return 1
            Next

            If (hwnd = ownerPony.windowPointer) Then
                Return 1
            End If
            If (windowBnds.Left = 0 And windowBnds.Bottom = ownerPony.currentScreen.Bounds.Height) Then
                'window out of bounds in lower left corner
                Return 1
            Else
                Dim tmpHwnd As Integer
                tmpHwnd = Pony.WindowFromPoint(windowBnds.Left, windowBnds.Top)
                ' The window is skipped only when neither its top-left point nor its bottom-right
                ' inner point resolves to it; one uncovered corner is enough to keep it.
                If Not (tmpHwnd.Equals(hwnd)) And Not (Pony.WindowFromPoint(windowBnds.Right - 1, windowBnds.Bottom - 1).Equals(hwnd)) Then
                    'something is over the window
                    Return 1
                End If


                If IsNothing(actionTrue.getImage) Then
                    'action image doesnt exist so take every window
                    allPossibleWindows.Add(hwnd)
                    Return 1
                End If

                ' Needs room above the window for the true action's image and a top inside the
                ' screen height. For example, a 60 px tall image requires Top between 60 and the
                ' screen height.
                If (windowBnds.Top < actionTrue.getImage.Height) Or (windowBnds.Top > ownerPony.currentScreen.Bounds.Height) Then
                    'not enough space above
                    Return 1
                End If
                ' Here the width only needs to match the image width, while the foreground check
                ' requires twice the width.
                If (windowBnds.Right - windowBnds.Left) < actionTrue.getImage.Width Then
                    'not enough space right
                    Return 1
                End If

                allPossibleWindows.Add(hwnd)

            End If
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Each case returns its own verdict; a value matched by no case counts as met.
    ''' </summary>
    Private Function checkCondition(ByVal condition As PossibleConditions) As Boolean
        Select Case condition
            Case PossibleConditions.flyableForegroundWindow
                Dim windowPtr As Integer = GetForegroundWindow()
                If IsNothing(windowPtr) Then Return False
                Pony.GetWindowRect(windowPtr, windowBnds)
                ' A foreground window whose top-left sits exactly at the pony's location is
                ' rejected.
                If (windowBnds.Top = ownerPony.Location.Y) And (windowBnds.Left = ownerPony.Location.X) Then
                    Return False
                End If
                If (windowPtr = ownerPony.windowPointer) Then
                    Return False
                End If

                If IsNothing(actionTrue.getImage) Then
                    Return True
                End If

                ' With an 80x60 image, the window must have Top >= 60 and width >= 160 to pass.
                If (windowBnds.Top < actionTrue.getImage.Height) Or ((windowBnds.Right - windowBnds.Left) < actionTrue.getImage.Width * 2) Then
                    Return False
                End If


                Return True
            Case PossibleConditions.flyableWindow
                ' Cleared first so results from an earlier start don't count toward this one.
                allPossibleWindows.Clear()
                'choose random flyable window
                EnumWindows(del, 0)
                ' True if the enumeration kept at least one window.
                Return allPossibleWindows.Count > 0
            Case PossibleConditions.ground
                Return ownerPony.collisionBelow
            Case PossibleConditions.noGround
                Return Not ownerPony.collisionBelow
        End Select

        Return True
    End Function

    Public Overrides Sub initialize()
        hasEnded = False
        resultTrue = True
        choosenAction = actionTrue
        ' Stops at the first failing condition, so later conditions, such as a window enumeration,
        ' are never evaluated.
        For Each con As PossibleConditions In conditions
            If Not checkCondition(con) Then
                resultTrue = False
                Exit For
            End If
        Next
        If resultTrue Then
            choosenAction = actionTrue
            choosenAction.initialize()
        Else
            If IsNothing(actionFalse) Then
                hasEnded = True
            Else
                choosenAction = actionFalse
                choosenAction.initialize()
            End If
        End If

    End Sub

    Public Overrides Sub update()
        ' Once ended, further ticks do nothing, including when initialize ended the action because
        ' the false branch was missing.
        If hasEnded Then Exit Sub
        choosenAction.update()
        If choosenAction.hasEnded = True Then
            hasEnded = True
        End If

    End Sub

    Public Overrides Sub move()
        choosenAction.move()
    End Sub

    Public Overrides Function getImage() As Image
        Return choosenAction.getImage
    End Function

    ''' <summary>
    ''' Format is conditions joined by "+", then the true action name, then optionally a false
    ''' action name and/or a chance. An unknown condition word or a field count other than 2 to 4
    ''' yields Nothing. Names are looked up with the dictionary indexer, which throws when a name is
    ''' missing.
    ''' </summary>
    Public Shared Function fromString(ByRef str As String, ByRef ownNameActions As Dictionary(Of String, PonyAction), ByRef pony As Pony) As PonyActionIfThenElse
        Dim parts() As String = str.Split(",")
        If (parts.Length = 4) Or (parts.Length = 3) Or (parts.Length = 2) Then
            Dim condString() As String = parts(0).Split("+")
            Dim cons As New List(Of PossibleConditions)
            For i As Integer = 0 To condString.Length - 1
                Select Case condString(i)
                    Case "flyableForegroundWindow"
                        cons.Add(PossibleConditions.flyableForegroundWindow)
                    Case "flyableWindow"
                        cons.Add(PossibleConditions.flyableWindow)
                    Case "noGround"
                        cons.Add(PossibleConditions.noGround)
                    Case "ground"
                        cons.Add(PossibleConditions.ground)
                    Case Else
                        Return Nothing
                End Select
            Next
            If parts.Length = 4 Then
                ' "ground+noGround,walk,sit,5" gives both branches and chance 5. The chance text
                ' converts implicitly to Integer.
                Return New PonyActionIfThenElse(cons, ownNameActions(parts(1)), ownNameActions(parts(2)), pony, parts(3))
            End If
            If parts.Length = 3 Then
                Dim i As Integer = 0
                ' With three fields the third is ambiguous: "ground,walk,5" treats 5 as the
                ' chance, and "ground,walk,sit" treats sit as the false action with chance 0.
                If Integer.TryParse(parts(2), i) Then
                    Return New PonyActionIfThenElse(cons, ownNameActions(parts(1)), Nothing, pony, parts(2))
                Else
                    Return New PonyActionIfThenElse(cons, ownNameActions(parts(1)), ownNameActions(parts(2)), pony, 0)
                End If
            End If
            If parts.Length = 2 Then
                Return New PonyActionIfThenElse(cons, ownNameActions(parts(1)), Nothing, pony, 0)
            End If
        End If
        Return Nothing
    End Function
End Class
