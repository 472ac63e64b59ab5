' Sends the pony to a randomly chosen visible top-level window and lands it on that window's top
' edge. initialize runs EnumWindows, which calls EnumProc for each window; EnumProc filters them
' into allPossibleWindows. initialize then picks one window and a random horizontal offset. Each
' update re-reads the window's rectangle, aims so the pony's bottom meets the window's top, and on
' arrival stores the window handle and bounds on the owning pony. EnumProc and update share
' windowBnds as scratch space.
Imports System.Runtime.InteropServices
Public Class PonyActionGotoRandomWindow
    Inherits PonyActionGotoPoint

    Private windowPtr As Integer
    ''' <summary>
    ''' This is overwritten once for each window that EnumProc visits. After that, initialize and
    ''' update refill it for the chosen window only.
    ''' </summary>
    Private windowBnds As Pony.RECT = New Pony.RECT
    ''' <summary>
    ''' This is the landing spot in pixels from the window's left edge, picked once in initialize.
    ''' </summary>
    Private windowOffset As Integer

    Private Declare Function GetForegroundWindow Lib "user32.dll" () As Integer
    Public Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As MyDelegateCallBack, ByVal lParam As Integer) As Integer
    Public Declare Function EnumDesktopWindows Lib "user32.dll" (ByVal hDesktop As Integer, ByVal lpEnumFunc As MyDelegateCallBack, ByVal lParam As Integer) As Integer
    Public Declare Function IsWindowVisible Lib "user32.dll" (ByVal hwnd As Integer) As Integer

    Delegate Function MyDelegateCallBack(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer


    ''' <summary>
    ''' Held in a field so the same delegate instance is passed to EnumWindows on every initialize.
    ''' </summary>
    Private del As New MyDelegateCallBack(AddressOf EnumProc)
    ''' <summary>
    ''' It returns 1 on every path, so the enumeration never stops early. A window is only added
    ''' when it passes every filter below.
    ''' </summary>
    Function EnumProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
        If IsWindowVisible(hwnd) Then
            Pony.GetWindowRect(hwnd, windowBnds)

            For Each ignoredForm As Form In Pony.collisionIgnoringWindows
                If ignoredForm.Handle = hwnd Then
                    Return 1
                End If
            Next

            If windowBnds.Top < ponyImageRight.Height Or windowBnds.Top > ownerPony.currentScreen.Bounds.Height Then 'ignore windows whose titlebars are offscreen out of reach.
                Return 1
            End If

            If windowBnds.Right - windowBnds.Left < ponyImageRight.Width Then 'ignore windows that are too small (also, explorer bg and secondary screens' taskbars))
                Return 1
            End If

            If hwnd = ownerPony.windowPointer Then 'ignore window that pony is currently on
                Return 1
            End If

            ' Skips a window whose left edge is 0 and whose bottom matches the screen height.
            If windowBnds.Left = 0 And windowBnds.Bottom = ownerPony.currentScreen.Bounds.Height Then 'ignore fullscreen processes on primary monitor
                Return 1
            End If

            Dim topleft As Integer = Pony.WindowFromPoint(windowBnds.Left, windowBnds.Top)
            ' RECT's right and bottom are exclusive, hence the -1. The window is kept if either
            ' its top-left or bottom-right pixel belongs to it.
            If Not topleft.Equals(hwnd) And Not Pony.WindowFromPoint(windowBnds.Right - 1, windowBnds.Bottom - 1).Equals(hwnd) Then 'ignore windows that aren't visible at or near either of their corners for any reason (covered, closing, other)
                Return 1
            End If

            allPossibleWindows.Add(hwnd)
        End If

        ' To continue enumeration
        Return 1
    End Function


    Private allPossibleWindows As New List(Of Integer)

    Public Sub New(ByVal _xSpeed As Integer, ByVal _ySpeed As Integer, ByRef _imageRight As Image, ByRef _imageLeft As Image, ByRef owner As Pony, ByVal _chance As Integer)
        MyBase.New(_xSpeed, _ySpeed, _imageRight, _imageLeft, owner, _chance)
    End Sub

    Public Overrides Sub initialize()
        MyBase.initialize()
        hasEnded = False
        toleration = ySpeed * 2

        allPossibleWindows.Clear()

        ' EnumWindows returns only after the callbacks finish, so the candidate list is complete
        ' here.
        EnumWindows(del, 0)

        If allPossibleWindows.Count = 0 Then
            hasEnded = True
            Return
        End If

        Dim generator = New System.Random()

        windowPtr = allPossibleWindows.Item(generator.Next(allPossibleWindows.Count))
        Pony.GetWindowRect(windowPtr, windowBnds)
        ' Random.Next(n) yields 0 to n-1; for example, width 300 and pony width 100 give offsets 0
        ' to 199.
        windowOffset = generator.Next(windowBnds.Right - windowBnds.Left - ponyImageRight.Width)

        ' Ends the action if the top-edge pixel above the landing spot's center belongs to another
        ' window.
        If Not windowPtr.Equals(Pony.WindowFromPoint(windowBnds.Left + windowOffset + ponyImageRight.Width / 2, windowBnds.Top)) Then
            hasEnded = True
        End If

    End Sub

    Public Overrides Sub update()
        If hasEnded Then
            Return
        End If

        ' GetWindowRect returns 0 on failure. The action also ends when neither corner pixel
        ' belongs to the window.
        If Pony.GetWindowRect(windowPtr, windowBnds) = 0 Or (Not Pony.WindowFromPoint(windowBnds.Left, windowBnds.Top).Equals(windowPtr) And Not Pony.WindowFromPoint(windowBnds.Right - 1, windowBnds.Bottom - 1).Equals(windowPtr)) Then 'recheck the window's pointer and disregard the target as lost if it switched places in the window rectangle list, or if it is completely hidden from sight, like minimized processes. DO NOT remove it from the rectangle list here.
            hasEnded = True
            Return
        End If

        xDestination = windowBnds.Left + windowOffset
        ' Puts the pony's bottom edge level with the window's top.
        yDestination = windowBnds.Top - ponyImageRight.Height

        distance = Math.Sqrt((((ownerPony.Location.X) - xDestination) ^ 2) + (((ownerPony.Location.Y) - yDestination) ^ 2))

        ' The pony lands early if the window has moved too high or shrunk below twice the pony's
        ' width.
        If distance < toleration Or windowBnds.Top < ponyImageRight.Height Or windowBnds.Right - windowBnds.Left < ponyImageRight.Width * 2 Then
            ownerPony.SetDesktopLocation(windowBnds.Left + windowOffset, windowBnds.Top - ponyImageRight.Height + 8)
            ownerPony.windowPointer = windowPtr
            Pony.GetWindowRect(ownerPony.windowPointer, ownerPony.windowBounds)
            hasEnded = True
        Else
            realXSpeed = ((ownerPony.Location.X - xDestination) / distance * -xSpeed)
            If (ownerPony.Location.X - xDestination) < 0 Then 'checks if destination is to the right of the pony's center position
                ownerPony.lookingRight = True
            Else
                ownerPony.lookingRight = False
            End If
            realYSpeed = ((ownerPony.Location.Y - yDestination) / distance * -ySpeed)
        End If
    End Sub

    ''' <summary>
    ''' The text format is "x speed, y speed, right image, left image" with an optional fifth chance
    ''' value. Any other part count returns Nothing.
    ''' </summary>
    Public Shared Function fromString(ByRef str As String, ByRef path As String, ByRef pony As Pony) As PonyActionGotoRandomWindow
        Dim parts() As String = str.Split(",")

        If parts.Length = 5 Then
            Return New PonyActionGotoRandomWindow(parts(0), parts(1), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(2).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(3).Trim), pony, parts(4))
        ElseIf parts.Length = 4 Then
            Return New PonyActionGotoRandomWindow(parts(0), parts(1), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(2).Trim), CachedImageLoader.load(path & System.IO.Path.DirectorySeparatorChar & parts(3).Trim), pony, 0)
        Else
            Return Nothing
        End If
    End Function

End Class
