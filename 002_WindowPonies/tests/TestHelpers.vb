Imports System.IO
Imports System.Reflection

''' <summary>Steps of the WindowPonies tests: a pony folder, and a clean slate after each test.</summary>
Friend Module TestHelpers

    ''' <summary>Runs body on the UI thread, then closes every pony it left open.</summary>
    Friend Sub Test(body As Action)
        Ui(body, AddressOf CloseAllPonies)
    End Sub

    ''' <summary>Writes ponies/name/Pony.ini under the current folder, with the shipped art beside it.</summary>
    Friend Function MakePony(name As String, ParamArray lines() As String) As String
        Dim folder = Path.Combine("ponies", name)
        Directory.CreateDirectory(folder)
        For Each art In Directory.GetFiles(Path.Combine(OutputFolder, "ponies", "Fluttershy"), "*.png")
            File.Copy(art, Path.Combine(folder, Path.GetFileName(art)), True)
        Next
        File.WriteAllLines(Path.Combine(folder, "Pony.ini"), lines)
        Return folder
    End Function

    ''' <summary>Shows a pony read from folder, as MainForm launches one.</summary>
    Friend Function Launch(folder As String) As Pony
        Dim p As New Pony(folder)
        p.Visible = True
        Return p
    End Function

    Private ReadOnly windows As New List(Of Form)

    ''' <summary>Opens a plain borderless window at the given screen bounds, closed after the test.</summary>
    Friend Function OpenWindow(bounds As Rectangle) As Form
        Dim window As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual}
        window.Show()
        window.Bounds = bounds
        windows.Add(window)
        Pump(150)
        Return window
    End Function

    ''' <summary>Closes every pony and window still open, so the shared lists start empty.</summary>
    Friend Sub CloseAllPonies()
        For Each window In windows
            window.Dispose()
        Next
        windows.Clear()
        For Each f In Application.OpenForms.OfType(Of MainForm).ToList()
            f.Dispose()
        Next
        While Pony.allPonies.Count > 0
            Pony.allPonies(0).Close()
        End While
        Pony.collisionIgnoringWindows.Clear()
        Pony.disableSpeaking = False
        Pony.disableCursorChasing = False
        Pony.disableInteractions = False
        Pony.enableMultiscreen = False
    End Sub

    ''' <summary>A Random whose draws are set by the test.</summary>
    Friend Class FixedRandom
        Inherits Random
        Friend value As Integer

        Public Overrides Function [Next](maxValue As Integer) As Integer
            Return value
        End Function
    End Class

    Friend Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function
End Module
