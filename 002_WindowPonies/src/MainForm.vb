' Runs the launcher window for desktop ponies. It restores settings from a binary file, lists each
' subfolder of "ponies" that holds a Pony.ini as a checkbox, and opens a Pony window for every
' chosen name. Settings live in the form's fields: readSavedSetting fills them before the
' constructor builds the controls, the checkbox handlers copy changes into both the fields and
' Pony's shared flags, and writeSavedSettings stores the fields when the form closes. The read and
' write methods must use the same field order, because the file stores values without names.
Imports System.IO
Imports System.Text

Public Class MainForm

    Dim disableSpeaking As Boolean
    Dim disableCursorChasing As Boolean
    Dim disableInteractions As Boolean
    Dim enableMultiscreen As Boolean
    Dim autostartEnabled As Boolean
    Dim checkedPonies As New List(Of String)

    ''' <summary>
    ''' Tells the check-all button what its next click does: True checks every box, False unchecks
    ''' them.
    ''' </summary>
    Dim allchecked As Boolean = True

    Public Sub New()
        InitializeComponent()
        ' Must run first, because the autostart block and the checkbox setup below both read the
        ' fields it fills.
        readSavedSetting()
        'if autostart is enabled, display the saved ponies
        If autostartEnabled And Pony.allPonies.Count = 0 Then
            For Each ponyName In checkedPonies
                ' A saved name whose folder is gone is reported, and the loop moves on to the next
                ' name.
                If IO.Directory.Exists("ponies" & Path.DirectorySeparatorChar & ponyName) Then
                    Dim p As New Pony("ponies" & Path.DirectorySeparatorChar & ponyName)
                    p.Visible = True
                Else
                    MessageBox.Show("pony " & ponyName & " not found", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Next
        End If

        ' Returns full paths, so the folder name is split off below.
        Dim ponyFolders = My.Computer.FileSystem.GetDirectories(Environment.CurrentDirectory & Path.DirectorySeparatorChar & "ponies")
        ' Running vertical offset, so each checkbox sits below the previous one.
        Dim t = 0
        ' Setting Checked raises CheckedChanged only when the value changes, and that handler also
        ' pushes the value into Pony's shared flag.
        DisableCursorCB.Checked = disableCursorChasing
        DisableSpeakingCB.Checked = disableSpeaking
        disableInteractionsCB.Checked = disableInteractions
        multiscreenCB.Checked = enableMultiscreen
        If autostartEnabled Then
            autostartButton.Text = "disable autostart"
        Else
            autostartButton.Text = "enable autostart"

        End If


        For Each ponyFolder As String In ponyFolders

            ' Only folders holding a Pony.ini are offered.
            If (My.Computer.FileSystem.FileExists(ponyFolder & Path.DirectorySeparatorChar & "Pony.ini")) Then
                Dim cb As New CheckBox()
                ' The last path segment is the pony name, e.g. "...\ponies\Fluttershy" gives
                ' "Fluttershy". The same name is stored in checkedPonies and used to build the
                ' Pony path.
                Dim spl() As String = ponyFolder.Split(Path.DirectorySeparatorChar)
                cb.Text = spl(spl.Length - 1)
                cb.SetBounds(10, t, ponySelectionPanel.Width - cb.Width, cb.Height)
                t += cb.Height
                ' Restores the saved selection by matching folder names.
                If checkedPonies.Contains(cb.Text) Then
                    cb.Checked = True
                End If
                ponySelectionPanel.Controls.Add(cb)
            End If
        Next
    End Sub


    Public Sub readSavedSetting()
        Dim br As BinaryReader = Nothing
        Try
            ' OpenOrCreate creates an empty file on first run. The first ReadBoolean then reaches
            ' end of stream and throws, the catch deletes the file, and the fields keep their
            ' defaults. Fields read before any failure keep their read values.
            br = New BinaryReader(New FileStream("settings.windowponies", FileMode.OpenOrCreate))
            autostartEnabled = br.ReadBoolean()
            disableCursorChasing = br.ReadBoolean()
            disableSpeaking = br.ReadBoolean()
            disableInteractions = br.ReadBoolean()
            enableMultiscreen = br.ReadBoolean()
            ' Count prefix for the list of names. ReadString reads the length-prefixed strings
            ' that BinaryWriter.Write(String) produces.
            Dim l As Integer = br.ReadInt32()
            For i As Integer = 0 To l - 1
                checkedPonies.Add(br.ReadString())
            Next
            br.Close()
        Catch ex As Exception
            Try
                ' br is Nothing if opening the stream failed, so any error from Close is swallowed
                ' here.
                br.Close()
            Catch ex2 As Exception

            End Try
            If File.Exists("settings.windowponies") Then
                File.Delete("settings.windowponies")
            End If

        End Try

    End Sub

    Public Sub writeSavedSettings()
        Dim bw As BinaryWriter = Nothing
        Try
            ' FileMode.Create truncates any old file. The write order must match readSavedSetting
            ' exactly.
            bw = New BinaryWriter(New FileStream("settings.windowponies", FileMode.Create))
            bw.Write(autostartEnabled)
            bw.Write(disableCursorChasing)
            bw.Write(disableSpeaking)
            bw.Write(disableInteractions)
            bw.Write(enableMultiscreen)
            Dim l As Integer = checkedPonies.Count
            bw.Write(l)
            For i As Integer = 0 To l - 1
                bw.Write(checkedPonies(i))
            Next
            bw.Close()
        Catch ex As Exception
            Try
                bw.Close()
            Catch ex2 As Exception

            End Try
            ' Removes the file on failure, so the next start reads defaults.
            If File.Exists("settings.windowponies") Then
                File.Delete("settings.windowponies")
            End If

        End Try

    End Sub
    'pony time button
    Private Sub ponyTimeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ponyTimeButton.Click
        ' Each checked box opens a new Pony and is then unchecked, so a second press opens only
        ' newly checked ponies.
        For Each o In ponySelectionPanel.Controls
            If o.GetType() Is GetType(CheckBox) AndAlso o.checked Then
                o.checked = False
                Dim p As New Pony("ponies" & Path.DirectorySeparatorChar & o.Text)
                p.Visible = True
            End If
        Next
    End Sub

    Private Sub checkAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkAllButton.Click
        For Each o In ponySelectionPanel.Controls
            If o.GetType() Is GetType(CheckBox) Then
                Dim cb As CheckBox = o
                cb.Checked = allchecked
            End If
        Next
        ' With allchecked starting True, the first click checks all and shows "uncheck all", then
        ' the flag flips to False so the next click unchecks.
        If allchecked Then
            checkAllButton.Text = "uncheck all"
        Else
            checkAllButton.Text = "check all"
        End If
        checkAllButton.Update()
        allchecked = Not allchecked
    End Sub

    'saves the selected ponies in the checked ponies variable
    Private Sub saveSelectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveSelectionButton.Click

        ' Rebuilds the saved list from the current box states. It reaches the disk only when the
        ' form closes.
        checkedPonies.Clear()
        For Each o In ponySelectionPanel.Controls
            If o.GetType() Is GetType(CheckBox) AndAlso o.Checked Then
                checkedPonies.Add(o.Text)
            End If
        Next

        Dim sb As New StringBuilder
        sb.Append("You have saved the following pony selection: " & vbNewLine & vbNewLine)
        For Each Cpony As String In checkedPonies
            sb.Append(Cpony & vbNewLine)
        Next
        MessageBox.Show(sb.ToString(), "save successfull", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Autostart needs at least one saved pony, so saving an empty selection turns it off.
        If autostartEnabled And checkedPonies.Count = 0 Then
            autostartEnabled = False
            autostartButton.Text = "enable autostart"
            MessageBox.Show("Autostart has been automatically disabled because you have no ponies selected", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Each option handler updates two places: the form field, which is what gets saved, and Pony's
    ''' shared flag, which running ponies use.
    ''' </summary>
    Private Sub DisableSpeakingCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableSpeakingCB.CheckedChanged
        disableSpeaking = DisableSpeakingCB.Checked
        Pony.disableSpeaking = DisableSpeakingCB.Checked
    End Sub

    Private Sub DisableCursorCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableCursorCB.CheckedChanged
        disableCursorChasing = DisableCursorCB.Checked
        Pony.disableCursorChasing = DisableCursorCB.Checked
    End Sub

    Private Sub disableInteractionsCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disableInteractionsCB.CheckedChanged
        disableInteractions = disableInteractionsCB.Checked
        Pony.disableInteractions = disableInteractionsCB.Checked
    End Sub

    Private Sub multiscreenCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles multiscreenCB.CheckedChanged
        enableMultiscreen = multiscreenCB.Checked
        Pony.enableMultiscreen = multiscreenCB.Checked
    End Sub

    Private Sub autostartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autostartButton.Click
        'if it was disabled, enable it if ponies are saved
        If Not autostartEnabled Then
            ' Enabling needs both a Yes answer and a non-empty saved selection. Disabling needs no
            ' confirmation.
            If MessageBox.Show("If you enable autostart, your currently saved ponies will be automatically displayed when running the application." & _
                            vbNewLine & "Select the ponies you want and use the ""save selection"" button. If you want to display the menu," & _
                            " right-click on a pony and choose ""display menu""." & _
                            vbNewLine & vbNewLine & "Are you sure you want to enable autostart?", "autostart", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                If checkedPonies.Count = 0 Then
                    MessageBox.Show("You cannot enable autostart because you have no ponies saved. Select some and use the ""save selection"" button", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    autostartEnabled = True
                    MessageBox.Show("autostart enabled", "success", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Else 'if it was enabled, disable it
            autostartEnabled = False
            MessageBox.Show("autostart disabled", "success", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' Keeps the button label in step with the resulting state on every path.
        If autostartEnabled Then
            autostartButton.Text = "disable autostart"
        Else
            autostartButton.Text = "enable autostart"

        End If
    End Sub

    Private Sub feedbackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles feedbackButton.Click
        Dim fbf As New FeedbackForm()
        fbf.Visible = True
    End Sub

    Private Sub selectMane6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectMane6Button.Click
        For Each o In ponySelectionPanel.Controls
            ' Checks the six boxes with these exact folder names, leaves other boxes as they are,
            ' and ignores names that have no folder.
            If (o.GetType() Is GetType(CheckBox)) AndAlso (o.Text = "Rainbow Dash" Or o.Text = "Fluttershy" Or o.Text = "Pinkie Pie" Or o.Text = "Twilight Sparkle" Or o.Text = "Rarity" Or o.Text = "Applejack") Then
                o.Checked = True
            End If
        Next
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is the only point where settings are written to disk.
        writeSavedSettings()
    End Sub
End Class
