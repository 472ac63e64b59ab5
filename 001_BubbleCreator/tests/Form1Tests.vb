Imports System.IO

''' <summary>
''' BubbleCreator's jobs through its main window, shown over a current folder that holds the
''' shipped placeholder skin.
''' </summary>
Public Class Form1Tests

    ' The shipped skin: a 10x10 corner with a border of (100, 50, 150), a 30x30 cutie mark and a
    ' 20x15 pointer.
    Private Shared ReadOnly Border As Color = Color.FromArgb(100, 50, 150)
    ''' <summary>
    ''' Colours of the shipped cutie mark and pointer pictures. Tests find those pictures in a
    ''' rendered preview by an exact pixel match on these colours.
    ''' </summary>
    Private Shared ReadOnly CutieMark As Color = Color.FromArgb(240, 160, 0)
    Private Shared ReadOnly Pointer As Color = Color.FromArgb(0, 160, 240)

    ''' <summary>
    ''' Copies each file of the shipped plain skin from the output folder into skins/&lt;name&gt;
    ''' under the current folder, skipping any file name listed in leaveOut. Leaving a file out
    ''' makes a skin folder that lacks that picture.
    ''' </summary>
    Private Shared Sub AddSkin(name As String, ParamArray leaveOut() As String)
        Dim folder = Path.Combine("skins", name)
        Directory.CreateDirectory(folder)
        For Each gif In Directory.GetFiles(Path.Combine(OutputFolder, "skins", "plain"))
            If Not leaveOut.Contains(Path.GetFileName(gif)) Then File.Copy(gif, Path.Combine(folder, Path.GetFileName(gif)))
        Next
    End Sub

    ''' <summary>Shows the window over a folder with the shipped skin, then runs body.</summary>
    Private Shared Sub WithWindow(body As Action(Of Form1))
        ' Declared outside the lambda so that the cleanup lambda can reach it. The ?. in that
        ' lambda skips Dispose when the window was never created.
        Dim form As Form1 = Nothing
        Ui(Sub()
               WorkFolder()
               AddSkin("plain")
               form = New Form1()
               form.Show()
               body(form)
           End Sub, Sub() form?.Dispose())
    End Sub

    Private Shared Function Preview(form As Form1) As Bitmap
        ' Each call renders again from the window's current text, font, skin and offsets, so a
        ' test reads a fresh image after every change.
        form.updateButton.PerformClick()
        Return CType(form.previewPB.Image, Bitmap)
    End Function

    ''' <summary>The first point, row by row, that has exactly colour c; Nothing when none has.</summary>
    Private Shared Function Find(image As Bitmap, c As Color, Optional byColumn As Boolean = False) As Point?
        ' With byColumn set, the outer loop walks columns, so the hit is the leftmost pixel of
        ' that colour (the topmost within its column) rather than the topmost one overall.
        For a = 0 To If(byColumn, image.Width, image.Height) - 1
            For b = 0 To If(byColumn, image.Height, image.Width) - 1
                Dim p = If(byColumn, New Point(a, b), New Point(b, a))
                If image.GetPixel(p.X, p.Y).ToArgb() = c.ToArgb() Then Return p
            Next
        Next
        ' Returns Nothing through Point?, so Assert.Null and Assert.NotNull can test whether the
        ' colour appears anywhere at all.
        Return Nothing
    End Function

    <Fact>
    Public Sub The_skin_list_holds_only_folders_with_all_three_pictures()
        Ui(Sub()
               WorkFolder()
               AddSkin("plain")
               ' nopointer lacks pointer.gif, so plain is the only folder that qualifies, and it
               ' comes preselected at index 0.
               AddSkin("nopointer", "pointer.gif")
               Using form As New Form1()
                   form.Show()
                   Assert.Equal({"plain"}, form.skinCB.Items.Cast(Of String)())
                   Assert.Equal(0, form.skinCB.SelectedIndex)
               End Using
           End Sub)
    End Sub

    <Fact>
    Public Sub Start_reports_a_missing_skins_folder_and_an_empty_one_and_Update_Preview_asks_for_a_skin()
        Ui(Sub()
               WorkFolder()
               ' Round 1 runs with no skins folder at all. Round 2 runs with a skins folder whose
               ' only subfolder is empty. In both rounds, showing the window and clicking Update
               ' Preview each raise one error dialog, answered OK, and no picture is drawn.
               For Each round In {1, 2}
                   Using form As New Form1()
                       Assert.Equal({"error"}, AnswerDialogs(AddressOf form.Show, DialogResult.OK))
                       Assert.Equal(0, form.skinCB.Items.Count)
                       Assert.Equal({"error"}, AnswerDialogs(AddressOf form.updateButton.PerformClick, DialogResult.OK))
                       Assert.Null(form.previewPB.Image)
                   End Using
                   Directory.CreateDirectory(Path.Combine("skins", "empty"))
               Next
           End Sub)
    End Sub

    <Fact>
    Public Sub Choosing_a_skin_loads_its_pictures()
        WithWindow(Sub(form)
                       ' wide starts as a copy of plain, then gets a 60x30 cutie mark in place of
                       ' the 30x30 one.
                       AddSkin("wide")
                       Using wide As New Bitmap(60, 30)
                           wide.Save(Path.Combine("skins", "wide", "cutiemark.gif"), Imaging.ImageFormat.Gif)
                       End Using
                       ' The skin list is built when the window starts, before this folder
                       ' existed, so the new skin is added to it by hand.
                       form.skinCB.Items.Add("wide")
                       Dim before = Preview(form).Width
                       form.skinCB.SelectedItem = "wide"
                       ' Only the mark widened, from 30 to 60, so the preview grows by exactly 60
                       ' - 30 = 30.
                       Assert.Equal(before + 30, Preview(form).Width)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Preview_fits_the_message_font_and_skin()
        WithWindow(Sub(form)
                       form.messageTB.Text = "A rather long message for one bubble"
                       Dim measured As SizeF
                       ' Measures with the font the window's font dialog holds, so the expected
                       ' width follows whatever font is current.
                       Using g = Graphics.FromImage(New Bitmap(1, 1))
                           measured = g.MeasureString(form.messageTB.Text, form.FontDialog1.Font)
                       End Using
                       Dim image = Preview(form)
                       ' Text, one corner, the cutie mark and a 4 px margin across; the cutie mark
                       ' is taller than text and corner, so it sets the height with the pointer.
                       Assert.Equal(CInt(measured.Width) + 10 + 30 + 4, image.Width)
                       ' The height is 30 for the mark, plus 15 for the pointer, plus 8 for
                       ' margins, giving 53.
                       Assert.Equal(30 + 15 + 8, image.Height)
                       ' Pixel (20, 0) on the top edge lies on the border, while the corner pixel
                       ' (0, 0) is left fully transparent with alpha 0.
                       Assert.Equal(Border.ToArgb(), image.GetPixel(20, 0).ToArgb())
                       Assert.Equal(0, image.GetPixel(0, 0).A)

                       ' A pointer taller than the corner still leaves the cutie mark its margins
                       ' above the pointer.
                       AddSkin("tall")
                       ' A 20x25 pointer, 10 px taller than the shipped one, replaces pointer.gif
                       ' in a copy of the plain skin.
                       Using tall As New Bitmap(20, 25)
                           tall.Save(Path.Combine("skins", "tall", "pointer.gif"), Imaging.ImageFormat.Gif)
                       End Using
                       form.skinCB.Items.Add("tall")
                       form.skinCB.SelectedItem = "tall"
                       ' The height grows by exactly the 10 extra pointer pixels: 30 + 25 + 8 =
                       ' 63.
                       Assert.Equal(30 + 25 + 8, Preview(form).Height)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Select_Font_opens_the_font_dialog_and_its_font_sizes_the_preview()
        WithWindow(Sub(form)
                       form.messageTB.Text = "Hi"
                       Dim small = Preview(form).Height
                       ' The font is set before the click, so the dialog, answered OK, keeps it
                       ' and nothing has to be chosen inside the dialog.
                       form.FontDialog1.Font = New Font(FontFamily.GenericSansSerif, 36)
                       Assert.Equal(1, AnswerDialogs(AddressOf form.selectFontButton.PerformClick, DialogResult.OK).Count)
                       Assert.Equal(36, form.FontDialog1.Font.SizeInPoints)
                       ' 36-point text is taller than the 30 px mark, so the height must now grow
                       ' by more than 30 over the small-font preview.
                       Assert.True(Preview(form).Height > small + 30)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Text_takes_the_border_colour_shifted_and_clamped_or_black()
        WithWindow(Sub(form)
                       ' Large bold text gives enough solid text pixels to be found by exact
                       ' colour.
                       form.messageTB.Text = "MMMM"
                       form.FontDialog1.Font = New Font(FontFamily.GenericSansSerif, 36, FontStyle.Bold)
                       Assert.NotNull(Find(Preview(form), Border))
                       ' Each channel of (100, 50, 150) is moved by -60 and clamped to 0..255.
                       ' That gives (40, -10, 90), which becomes (40, 0, 90).
                       form.brightnessNUD.Value = -60
                       Dim darker = Preview(form)
                       Assert.NotNull(Find(darker, Color.FromArgb(40, 0, 90)))
                       ' While the border colour is in use, no text pixel is black.
                       Assert.Null(Find(darker, Color.Black))

                       ' +200 gives (300, 250, 350), which is clamped to (255, 250, 255).
                       form.brightnessNUD.Value = 200
                       Assert.NotNull(Find(Preview(form), Color.FromArgb(255, 250, 255)))

                       form.borderColorCB.Checked = False
                       ' With the checkbox off, the text is drawn black whatever the brightness
                       ' value.
                       Assert.NotNull(Find(Preview(form), Color.Black))
                   End Sub)
    End Sub

    <Fact>
    Public Sub The_checkbox_switches_the_brightness_box()
        WithWindow(Sub(form)
                       form.borderColorCB.Checked = False
                       ' Unticking disables both the number box and its label. Ticking again
                       ' enables the box.
                       Assert.False(form.brightnessNUD.Enabled)
                       Assert.False(form.brightnessLabel.Enabled)
                       form.borderColorCB.Checked = True
                       Assert.True(form.brightnessNUD.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Offsets_move_the_pointer_and_the_cutie_mark()
        WithWindow(Sub(form)
                       Dim image = Preview(form)
                       ' Scanning by column finds the pointer's leftmost pixel. Scanning by row
                       ' finds the mark's top-left pixel.
                       Dim pointerAt = Find(image, Pointer, True).Value
                       Dim markAt = Find(image, CutieMark).Value
                       ' In the shipped layout, the pointer starts 10 + 30 px left of the right
                       ' edge, and its top sits 15 + 2 px above the bottom edge. The mark's
                       ' top-left corner sits at the 4 px margin.
                       Assert.Equal(New Point(image.Width - 10 - 30, image.Height - 15 - 2), pointerAt)
                       Assert.Equal(New Point(4, 4), markAt)

                       form.pointerOffsetNUD.Value = 12
                       form.cutiemarkXNUD.Value = 3
                       form.cutiemarkYNUD.Value = 2
                       image = Preview(form)
                       ' Pointer offset 12 moves the pointer 12 px right and nowhere else. Mark X
                       ' 3 and Y 2 move the mark from (4, 4) to (7, 6).
                       Assert.Equal(pointerAt + New Size(12, 0), Find(image, Pointer, True).Value)
                       Assert.Equal(New Point(7, 6), Find(image, CutieMark).Value)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Save_Image_writes_the_preview_as_a_png()
        WithWindow(Sub(form)
                       Dim image = Preview(form)
                       ' An upper-case .PNG extension must still be accepted as a PNG name.
                       Dim file = Path.Combine(Environment.CurrentDirectory, "bubble.PNG")
                       form.SaveFileDialog1.FileName = file
                       ' The save dialog is answered OK, and the last dialog raised reports
                       ' Success.
                       Assert.Equal("Success", AnswerDialogs(AddressOf form.saveButton.PerformClick, DialogResult.OK).Last())
                       Using saved As New Bitmap(file)
                           Assert.Equal(image.Size, saved.Size)
                           ' One inner pixel and the transparent corner must both survive the
                           ' round trip, so the written file keeps alpha.
                           Assert.Equal(image.GetPixel(20, 20).ToArgb(), saved.GetPixel(20, 20).ToArgb())
                           Assert.Equal(image.GetPixel(0, 0).ToArgb(), saved.GetPixel(0, 0).ToArgb())
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub Save_Image_refuses_without_a_preview_or_a_png_name()
        WithWindow(Sub(form)
                       ' Before any preview exists, saving raises only an error dialog.
                       Assert.Equal({"error"}, AnswerDialogs(AddressOf form.saveButton.PerformClick, DialogResult.OK))
                       Preview(form)
                       form.SaveFileDialog1.FileName = Path.Combine(Environment.CurrentDirectory, "bubble.jpg")
                       ' A .jpg name is refused with a format error dialog, and no file is
                       ' written.
                       Assert.Equal("format error", AnswerDialogs(AddressOf form.saveButton.PerformClick, DialogResult.OK).Last())
                       Assert.False(File.Exists("bubble.jpg"))
                   End Sub)
    End Sub
End Class
