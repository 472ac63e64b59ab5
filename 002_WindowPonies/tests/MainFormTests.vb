Imports System.IO

''' <summary>The main menu's jobs, run from the program's start over a folder of ponies.</summary>
Public Class MainFormTests

    ''' <summary>
    ''' Read once, when the class loads, from the shipped pony's Pony.ini. MakePony reuses these
    ''' lines so each test pony gets a full ini under its own folder name.
    ''' </summary>
    Private Shared ReadOnly ShippedLines As String() = File.ReadAllLines(Path.Combine(OutputFolder, "ponies", "Fluttershy", "Pony.ini"))

    ''' <summary>A folder with the given ponies, and the menu shown over it.</summary>
    Private Shared Function Menu(ParamArray ponies() As String) As MainForm
        ' Builds a fresh working folder with one ponies subfolder per name, then creates and shows
        ' the menu over it.
        WorkFolder()
        For Each name In ponies
            MakePony(name, ShippedLines)
        Next
        Dim form As New MainForm()
        form.Show()
        Return form
    End Function

    Private Shared Function Boxes(form As MainForm) As List(Of CheckBox)
        ' One checkbox per offered pony, in the panel's control order.
        Return form.ponySelectionPanel.Controls.OfType(Of CheckBox)().ToList()
    End Function

    Private Shared Function Ticked(form As MainForm) As String()
        Return Boxes(form).Where(Function(b) b.Checked).Select(Function(b) b.Text).ToArray()
    End Function

    <Fact>
    Public Sub The_list_offers_each_folder_that_holds_a_Pony_ini()
        Test(Sub()
                 WorkFolder()
                 MakePony("Rarity", ShippedLines)
                 Directory.CreateDirectory(Path.Combine("ponies", "Empty"))
                 ' A folder holding only pony.txt must not be offered, because only folders with a
                 ' Pony.ini are.
                 File.WriteAllText(Path.Combine("ponies", "Empty", "pony.txt"), "")
                 Using form As New MainForm()
                     Assert.Equal({"Rarity"}, Boxes(form).Select(Function(b) b.Text))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub Check_all_uncheck_all_and_select_mane_6()
        Test(Sub()
                 Dim form = Menu("Fluttershy", "Rarity", "Zecora")
                 ' The button toggles. The first click ticks all three boxes and relabels itself
                 ' uncheck all. The second click unticks every box and restores check all.
                 form.checkAllButton.PerformClick()
                 Assert.Equal(3, Ticked(form).Length)
                 Assert.Equal("uncheck all", form.checkAllButton.Text)
                 form.checkAllButton.PerformClick()
                 Assert.Empty(Ticked(form))
                 Assert.Equal("check all", form.checkAllButton.Text)
                 form.selectMane6Button.PerformClick()
                 ' Of the three ponies, only the first two end up ticked by this button.
                 Assert.Equal({"Fluttershy", "Rarity"}, Ticked(form).OrderBy(Function(n) n))
             End Sub)
    End Sub

    <Fact>
    Public Sub Autostart_needs_a_saved_selection_and_an_empty_save_switches_it_off()
        Test(Sub()
                 Dim form = Menu("Fluttershy")
                 ' With no saved selection, answering Yes to the autostart prompt gives an error,
                 ' and autostart stays off.
                 Assert.Equal({"autostart", "error"}, AnswerDialogs(AddressOf form.autostartButton.PerformClick, DialogResult.Yes))
                 Assert.Equal("enable autostart", form.autostartButton.Text)

                 Boxes(form)(0).Checked = True
                 ' After a one-pony selection is saved, answering No to the prompt leaves
                 ' autostart off, while Yes turns it on.
                 Assert.Equal({"save successfull"}, AnswerDialogs(AddressOf form.saveSelectionButton.PerformClick, DialogResult.OK))
                 Assert.Equal({"autostart"}, AnswerDialogs(AddressOf form.autostartButton.PerformClick, DialogResult.No))
                 Assert.Equal({"autostart", "success"}, AnswerDialogs(AddressOf form.autostartButton.PerformClick, DialogResult.Yes))
                 Assert.Equal("disable autostart", form.autostartButton.Text)

                 Boxes(form)(0).Checked = False
                 ' Saving an empty selection reports success, then raises an error and switches
                 ' autostart back off.
                 Assert.Equal({"save successfull", "error"}, AnswerDialogs(AddressOf form.saveSelectionButton.PerformClick, DialogResult.OK))
                 Assert.Equal("enable autostart", form.autostartButton.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub The_toggles_set_the_shared_flags_of_Pony()
        Test(Sub()
                 Dim form = Menu("Fluttershy")
                 form.DisableSpeakingCB.Checked = True
                 form.DisableCursorCB.Checked = True
                 form.disableInteractionsCB.Checked = True
                 form.multiscreenCB.Checked = True
                 ' Each checkbox writes its own shared flag on Pony at once. Unticking a box
                 ' clears its flag again.
                 Assert.True(Pony.disableSpeaking And Pony.disableCursorChasing And Pony.disableInteractions And Pony.enableMultiscreen)
                 form.DisableSpeakingCB.Checked = False
                 Assert.False(Pony.disableSpeaking)
             End Sub)
    End Sub

    <Fact>
    Public Sub Settings_are_written_on_close_and_read_at_the_next_start_with_autostart()
        Test(Sub()
                 Dim form = Menu("Fluttershy", "Rarity")
                 Boxes(form)(1).Checked = True
                 AnswerDialogs(AddressOf form.saveSelectionButton.PerformClick, DialogResult.OK)
                 AnswerDialogs(AddressOf form.autostartButton.PerformClick, DialogResult.Yes)
                 form.DisableCursorCB.Checked = True
                 form.multiscreenCB.Checked = True
                 ' Closing the menu writes the settings. CloseAllPonies then clears the launched
                 ' ponies before the next start.
                 form.Close()
                 CloseAllPonies()

                 ' The new menu reads the settings back: the saved pony is ticked, the two chosen
                 ' flags are set and the other two are clear, and autostart is on. Because
                 ' autostart is on, the saved pony is launched at start.
                 Using again As New MainForm()
                     Assert.Equal({Boxes(again)(1).Text}, Ticked(again))
                     Assert.True(again.DisableCursorCB.Checked And again.multiscreenCB.Checked)
                     Assert.False(again.DisableSpeakingCB.Checked Or again.disableInteractionsCB.Checked)
                     Assert.Equal("disable autostart", again.autostartButton.Text)
                     Assert.Equal({Boxes(again)(1).Text}, Pony.allPonies.Select(Function(p) p.ponyName))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub A_short_settings_file_is_deleted_and_defaults_are_used()
        Test(Sub()
                 WorkFolder()
                 MakePony("Fluttershy", ShippedLines)
                 ' A one-byte settings file is too short. The menu deletes it and starts with
                 ' defaults: autostart off and no pony launched.
                 File.WriteAllBytes("settings.windowponies", {0})
                 Using form As New MainForm()
                     Assert.False(File.Exists("settings.windowponies"))
                     Assert.Equal("enable autostart", form.autostartButton.Text)
                     Assert.Empty(Pony.allPonies)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub Pony_Time_launches_each_ticked_pony()
        Test(Sub()
                 Dim form = Menu("Fluttershy", "Rarity")
                 Boxes(form)(0).Checked = True
                 ' Launches each ticked pony, shows it, and unticks the boxes afterwards.
                 form.ponyTimeButton.PerformClick()
                 Assert.Equal({Boxes(form)(0).Text}, Pony.allPonies.Select(Function(p) p.ponyName))
                 Assert.True(Pony.allPonies(0).Visible)
                 Assert.Empty(Ticked(form))
             End Sub)
    End Sub

    Private Shared Sub Choose(p As Pony, item As String)
        ' Calls the private handlers directly. A right click at (5, 5) on the picture opens the
        ' menu, then the named item is clicked and the menu is closed.
        CallPrivate(p, "PonyPicture_Click", p.PonyPicture, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Assert.True(p.RightClickMenu.Visible)
        CallPrivate(p, "RightClickMenu_ItemClicked", p.RightClickMenu, New ToolStripItemClickedEventArgs(p.RightClickMenu.Items(item)))
        p.RightClickMenu.Close()
    End Sub

    <Fact>
    Public Sub The_right_click_menu_quits_one_pony_all_ponies_or_shows_the_menu()
        Test(Sub()
                 Dim form = Menu("Fluttershy", "Rarity")
                 form.checkAllButton.PerformClick()
                 form.ponyTimeButton.PerformClick()
                 Dim first = Pony.allPonies(0)
                 ' Quit removes only the pony whose menu was used.
                 Choose(first, "Quit")
                 Assert.Equal(1, Pony.allPonies.Count)
                 Assert.DoesNotContain(first, Pony.allPonies)

                 Dim menus = Application.OpenForms.OfType(Of MainForm)().Count()
                 ' ShowMenu opens one more MainForm.
                 Choose(Pony.allPonies(0), "ShowMenu")
                 Assert.Equal(menus + 1, Application.OpenForms.OfType(Of MainForm)().Count())

                 Boxes(form).ForEach(Sub(b) b.Checked = True)
                 form.ponyTimeButton.PerformClick()
                 ' Ticking both boxes again launches two more ponies beside the one left, three in
                 ' all. QuitAll then removes every one.
                 Assert.Equal(3, Pony.allPonies.Count)
                 Choose(Pony.allPonies(0), "QuitAll")
                 Assert.Empty(Pony.allPonies)
             End Sub)
    End Sub

    <Fact>
    Public Sub A_pony_is_dragged_with_the_mouse()
        Test(Sub()
                 Dim form = Menu("Fluttershy")
                 form.checkAllButton.PerformClick()
                 form.ponyTimeButton.PerformClick()
                 Dim p = Pony.allPonies(0)
                 Pump(200)
                 ' The grab point is (5, 6) inside the picture. Moving the cursor to (300, 200)
                 ' puts the pony at (300 - 5, 200 - 6) = (295, 194).
                 CallPrivate(p, "ponyDragStart", p.PonyPicture, New MouseEventArgs(MouseButtons.Left, 1, 5, 6, 0))
                 Cursor.Position = New Point(300, 200)
                 CallPrivate(p, "ponyDragMove", p.PonyPicture, New MouseEventArgs(MouseButtons.None, 0, 5, 6, 0))
                 Assert.Equal(New Point(295, 194), p.Location)
                 ' While the drag lasts, the pony stays where the mouse put it, even after 200 ms.
                 Pump(200)
                 Assert.Equal(New Point(295, 194), p.Location)
                 CallPrivate(p, "ponyDragStop", p.PonyPicture, New MouseEventArgs(MouseButtons.Left, 1, 5, 6, 0))
                 ' Once released, the pony moves on its own again within 300 ms.
                 Pump(300)
                 Assert.NotEqual(New Point(295, 194), p.Location)
             End Sub)
    End Sub
End Class
