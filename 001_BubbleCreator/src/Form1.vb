' Builds a speech bubble picture from a chosen skin folder and a typed message, shows it in the
' preview and saves it as PNG. On load, the names of skin folders that hold all three GIFs are
' listed, and picking one loads its pointer, cutiemark and corner images. The other three corners
' are rotated copies of the one corner image, and that image's pixels also supply the fill and
' border colours. The update button measures the text, sizes a bitmap, then paints the fill,
' corners, border strips, pointer, cutiemark and text, and clears small blocks at the outer
' corners. A skin must be loaded before update, and a preview must exist before save.
Imports System.Drawing.Imaging
Public Class Form1

#Region "Globals"
    Dim pointer As Bitmap
    Dim cutiemark As Bitmap
    Dim cornerTL, cornerTR, cornerBL, cornerBR As Bitmap
	''' <summary>
	''' The layout uses these unrotated sizes for all four corners, and a 90 or 270 degree turn
	''' swaps width and height, so those copies line up with these offsets when the corner image is
	''' square.
	''' </summary>
	Dim cornerHeight As Integer
	Dim cornerWidth As Integer
	Dim bgColor As Color
	Dim borderColor As Color

#End Region

#Region "Events"
	Private Sub updateButton_Click(sender As System.Object, e As System.EventArgs) Handles updateButton.Click
		'/////////////////////
		'START HARDCORE MATH
		'/////////////////////
		' This should be equivalent to the Birth of Jesus
		' ............. at least it made me cry...........
		'Plan B for sanity:
		'replace the border... or simply get the color from there (seems to work as long as it's one color only o.O )

		If IsNothing(pointer) Then
			MessageBox.Show("You should select a Skin before creating a Speech Bubble.", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End If

		'Message
		Dim tmp As New Bitmap(1, 1)
		' The 1x1 bitmap only supplies a Graphics to measure the text with the chosen font before
		' the real size is known.
		Dim g As Graphics = Graphics.FromImage(tmp)
		Dim msgSize As SizeF = g.MeasureString(messageTB.Text, FontDialog1.Font)
		' Assigning the SizeF parts to Integer rounds them, so 57.6 becomes 58.
		Dim height As Integer = msgSize.Height
		Dim width As Integer = msgSize.Width

		'Pointer + Corners height
		height += pointer.Height + cornerHeight + 4
		' The body grows by the pointer strip below it; the width adds one corner, the cutiemark
		' and 4 pixels of padding.
		width += cornerWidth + cutiemark.Width + 4

		'Cutiemark
		If height < cutiemark.Height + pointer.Height + 8 Then
			' For example, a cutiemark 40 high with a pointer 12 high gives at least 60, leaving 4
			' pixels above and below the cutiemark.
			height = cutiemark.Height + pointer.Height + 8
		End If

		'make sure a minimal width
		If width < cutiemark.Width + cornerWidth * 2 Then
			' This happens only when the text width plus 4 is less than one corner width: with
			' empty text and 10-wide corners, cutiemark + 14 < cutiemark + 20, so width becomes
			' cutiemark + 20.
			width = cutiemark.Width + cornerWidth * 2 + CInt(msgSize.Width)

		End If

		g.Dispose()
		tmp.Dispose()
		' This bitmap becomes the preview image at the end, so it is not disposed here.
		tmp = New Bitmap(width, height)
		g = Graphics.FromImage(tmp)

		'now the EVIL MATHS
		Dim x1, y1, x2, y2, x3, y3, x4, y4, x5, y5 As Integer
		x1 = 0
		y1 = 0
		x2 = tmp.Width - cornerWidth
		y2 = 0
		x3 = 0
		' The bottom corners sit at the bottom of the body, which ends one pointer height above
		' the image bottom.
		y3 = tmp.Height - cornerHeight - pointer.Height
		x4 = tmp.Width - cornerWidth
		y4 = tmp.Height - cornerHeight - pointer.Height

		' Height 60, corner 10 and pointer 12 give y4 = 38 and y5 = 46, so the pointer covers the
		' body's last 2 rows (46-47) where the bottom border lies.
		x5 = x4 - 30 + pointerOffsetNUD.Value
		y5 = y4 + cornerHeight - 2

		'cutiemark
		Dim cmX, cmY, cmEndX, msgGlobalY As Integer
		' The cutiemark sits 4 pixels inside the top left plus the user offsets, and the text
		' starts at its right edge, cmEndX.
		cmX = x1 + 4 + cutiemarkXNUD.Value
		cmY = y1 + 4 + cutiemarkYNUD.Value
		cmEndX = cmX + cutiemark.Width
		' This centres the text within the body only: with image height 60, pointer 12 and text
		' 20, y = 24 - 10 = 14.
		msgGlobalY = CInt((tmp.Height - pointer.Height) / 2 - CInt(msgSize.Height) / 2)

		'background
		g.FillRectangle(New SolidBrush(bgColor), x1, y1, x2 - x1 + cornerWidth, y3 - y1 + cornerHeight)

		'the weird cornerTest
		g.DrawImage(cornerTL, x1, y1)
		g.DrawImage(cornerTR, x2, y2)
		g.DrawImage(cornerBL, x3, y3)
		g.DrawImage(cornerBR, x4, y4)

		'the border
		Dim redraw As New SolidBrush(borderColor)
		' These are 2-pixel strips along the top, bottom, left and right edges between the
		' corners, in the colour sampled from the corner so they match its border.
		g.FillRectangle(redraw, x1 + cornerWidth, y1, x2 - cornerWidth - x1, 2)
		g.FillRectangle(redraw, x3 + cornerWidth, y3 + cornerHeight - 2, x4 - cornerWidth - x3, 2)
		g.FillRectangle(redraw, x1, y1 + cornerHeight, 2, y3 - cornerHeight - y1)
		g.FillRectangle(redraw, x2 + cornerWidth - 2, y2 + cornerHeight, 2, y4 - cornerHeight - y2)

		'the pointer
		g.DrawImage(pointer, x5, y5)

		'the cutiemark
		g.DrawImage(cutiemark, cmX, cmY)

		'make transparent
		makeDoublesTransparent(x1, y1, tmp)
		' Each corner gets five 2x2 blocks in an L shape (the corner block, two along the side and
		' two along the edge) to round off the square outer corner.
		makeDoublesTransparent(x1, y1 + 2, tmp)
		makeDoublesTransparent(x1, y1 + 4, tmp)
		makeDoublesTransparent(x1 + 2, y1, tmp)
		makeDoublesTransparent(x1 + 4, y1, tmp)

		' x2 + cornerWidth - 2 is the last two columns of the image.
		makeDoublesTransparent(x2 + cornerWidth - 2, y2, tmp)
		makeDoublesTransparent(x2 + cornerWidth - 2, y2 + 2, tmp)
		makeDoublesTransparent(x2 + cornerWidth - 2, y2 + 4, tmp)
		makeDoublesTransparent(x2 + cornerWidth - 2 - 2, y2, tmp)
		makeDoublesTransparent(x2 + cornerWidth - 2 - 4, y2, tmp)

		makeDoublesTransparent(x3, y3 + cornerHeight - 2, tmp)
		makeDoublesTransparent(x3, y3 + cornerHeight - 2 - 2, tmp)
		makeDoublesTransparent(x3, y3 + cornerHeight - 4 - 2, tmp)
		makeDoublesTransparent(x3 + 2, y3 + cornerHeight - 2, tmp)
		makeDoublesTransparent(x3 + 4, y3 + cornerHeight - 2, tmp)

		makeDoublesTransparent(x4 + cornerWidth - 2, y4 + cornerHeight - 2, tmp)
		makeDoublesTransparent(x4 + cornerWidth - 2, y4 + cornerHeight - 2 - 2, tmp)
		makeDoublesTransparent(x4 + cornerWidth - 2, y4 + cornerHeight - 2 - 4, tmp)
		makeDoublesTransparent(x4 + cornerWidth - 2 - 2, y4 + cornerHeight - 2, tmp)
		makeDoublesTransparent(x4 + cornerWidth - 2 - 4, y4 + cornerHeight - 2, tmp)

		If borderColorCB.Checked Then
			' The text colour is the border colour with each channel moved by the brightness
			' value, so a negative value darkens it.
			g.DrawString(messageTB.Text, FontDialog1.Font, New SolidBrush(getDarkerColor(borderColor, brightnessNUD.Value)), cmEndX, msgGlobalY)
		Else
			g.DrawString(messageTB.Text, FontDialog1.Font, New SolidBrush(Color.Black), cmEndX, msgGlobalY)
		End If

		g.Dispose()
		redraw.Dispose()
		' The old preview bitmap is disposed before the new one takes its place.
		If Not IsNothing(previewPB.Image) Then previewPB.Image.Dispose()
		previewPB.Image = tmp
	End Sub

	Private Sub selectFontButton_Click(sender As System.Object, e As System.EventArgs) Handles selectFontButton.Click
		FontDialog1.ShowDialog(Me)
	End Sub

	Private Sub BorderColorCB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles borderColorCB.CheckedChanged
		brightnessLabel.Enabled = borderColorCB.Checked
		brightnessNUD.Enabled = borderColorCB.Checked
	End Sub

	Private Sub skinCB_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles skinCB.SelectedIndexChanged
		updateSkin()
	End Sub

	Private Sub saveButton_Click(sender As System.Object, e As System.EventArgs) Handles saveButton.Click
		If IsNothing(previewPB.Image) Then
			MessageBox.Show("You should create a Speech Bubble before trying to save it.", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End If
		If (SaveFileDialog1.ShowDialog()) = Windows.Forms.DialogResult.OK Then
			' The check is on the lowercased name, so ".PNG" is accepted too.
			If Not SaveFileDialog1.FileName.ToLower.EndsWith(".png") Then
				MessageBox.Show("Speech Bubbles can only be saved as "".png""", _
								"format error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			Else
				previewPB.Image.Save(SaveFileDialog1.FileName, ImageFormat.Png)
				SaveFileDialog1.FileName = ""
				MessageBox.Show("Saving successful", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End If

	End Sub

	Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		' The "skins" paths here and in updateSkin are relative, so they resolve against the
		' current directory, not this folder.
		SaveFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
		Dim tmp() As String
		If IO.Directory.Exists("skins") Then
			For Each folder As String In IO.Directory.EnumerateDirectories("skins")
				If IO.File.Exists(folder & IO.Path.DirectorySeparatorChar & "corner.gif") And IO.File.Exists(folder & IO.Path.DirectorySeparatorChar & "cutiemark.gif") And IO.File.Exists(folder & IO.Path.DirectorySeparatorChar & "pointer.gif") Then
					' The last path segment is the skin's folder name.
					tmp = folder.Split({IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar})
					skinCB.Items.Add(tmp(tmp.Length - 1))
				End If
			Next

			If skinCB.Items.Count > 0 Then
				skinCB.SelectedIndex = 0
				' Setting SelectedIndex can also raise SelectedIndexChanged, which calls
				' updateSkin; then the second call disposes and reloads the same bitmaps.
				updateSkin()
			Else
				MessageBox.Show("No Skins found", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
		Else
			MessageBox.Show("No Skin folder found", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
	End Sub

#End Region

#Region "Functions"

	''' <summary>
	''' Clears a 2x2 block whose top left is (x, y); x + 1 and y + 1 must lie inside img or SetPixel
	''' throws.
	''' </summary>
	Private Sub makeDoublesTransparent(ByRef x As Integer, ByRef y As Integer, ByVal img As Bitmap)
		img.SetPixel(x, y, Color.Transparent)
		img.SetPixel(x + 1, y, Color.Transparent)
		img.SetPixel(x + 1, y + 1, Color.Transparent)
		img.SetPixel(x, y + 1, Color.Transparent)

	End Sub

	''' <summary>
	''' Adds factor to each colour channel, clamps to 0-255 and keeps alpha: (200, 100, 30) with -50
	''' gives (150, 50, 0).
	''' </summary>
	Private Function getDarkerColor(ByRef col As Color, ByRef factor As Integer) As Color

		Dim r, g, b As Integer
		r = col.R
		g = col.G
		b = col.B

		r = r + factor
		If r < 0 Then
			r = 0
		ElseIf r > 255 Then
			r = 255
		End If

		g = g + factor
		If g < 0 Then
			g = 0
		ElseIf g > 255 Then
			g = 255
		End If

		b = b + factor
		If b < 0 Then
			b = 0
		ElseIf b > 255 Then
			b = 255
		End If

		Return Color.FromArgb(col.A, r, g, b)

	End Function

	Private Sub updateSkin()
		' The old bitmaps are disposed first; on the first call all are Nothing.
		For Each old As Bitmap In {pointer, cutiemark, cornerTL, cornerTR, cornerBL, cornerBR}
			If Not IsNothing(old) Then old.Dispose()
		Next
		pointer = New Bitmap("skins" & IO.Path.DirectorySeparatorChar & skinCB.SelectedItem.ToString & IO.Path.DirectorySeparatorChar & "pointer.gif")
		cutiemark = New Bitmap("skins" & IO.Path.DirectorySeparatorChar & skinCB.SelectedItem.ToString & IO.Path.DirectorySeparatorChar & "cutiemark.gif")
		cornerTL = New Bitmap("skins" & IO.Path.DirectorySeparatorChar & skinCB.SelectedItem.ToString & IO.Path.DirectorySeparatorChar & "corner.gif")
		' Cloning gives each corner its own bitmap, so rotating one leaves the others unchanged.
		cornerTR = cornerTL.Clone()
		cornerBL = cornerTL.Clone()
		cornerBR = cornerTL.Clone()
		'the weird cornerTest
		cornerHeight = cornerTL.Height
		cornerWidth = cornerTL.Width
		' The colours are read before any rotation: the fill from the corner's inner bottom right
		' pixel, the border from its top right pixel on the top edge.
		bgColor = cornerTL.GetPixel(cornerWidth - 1, cornerHeight - 1)
		borderColor = cornerTL.GetPixel(cornerWidth - 1, 0)
		cornerTR.RotateFlip(RotateFlipType.Rotate90FlipNone)
		cornerBL.RotateFlip(RotateFlipType.Rotate270FlipNone)
		cornerBR.RotateFlip(RotateFlipType.Rotate180FlipNone)
	End Sub
#End Region

End Class
