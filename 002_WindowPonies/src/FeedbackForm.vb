' Sends user feedback by email. The send handler checks the message and email fields, builds a
' mail message from the form's text boxes and delivers it over SMTP with SSL, using the host from
' the application settings. The file-picker handler fills the attachment path that the send
' handler reads. On failure the form shows the exception message and stays open.
Imports System.Net.Mail
Public Class FeedbackForm

    Private Sub sendButton_Click(sender As System.Object, e As System.EventArgs) Handles sendButton.Click
        Dim message As New MailMessage
        ' An empty message stops the handler before anything is sent, but text made only of spaces
        ' still passes.
        If messageTB.Text = "" Then
            MessageBox.Show("You should at least enter a bit text in the message field!", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Only the exact text "Anonymous" triggers this prompt, and any answer other than Yes
        ' cancels the send.
        If emailTB.Text = "Anonymous" Then
            If MessageBox.Show("Hey brony, looks like you haven't entered your email address." & ControlChars.NewLine & _
                               "That's absolutely okay, but I won't be able to write you back. Do you want to send anonymously?", _
                               "no email", _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
        End If

        Try
            statusLabel.Text = "sending..."
            ' The label is repainted now because Send blocks the UI thread, so the new text would
            ' not appear until Send returned.
            statusLabel.Update()

            With message
                .Subject = "Feedback from " & nameTB.Text
                .Body = "name: " & nameTB.Text & ControlChars.NewLine & _
                        "Email: " & emailTB.Text & ControlChars.NewLine & ControlChars.NewLine & _
                        messageTB.Text
                ' The sender address is fixed, and only its display name comes from the name box.
                ' The user's email appears only in the body.
                .From = New MailAddress("feedback.sender@mail.example", nameTB.Text)
                .To.Add(New MailAddress("feedback.inbox@mail.example"))
                If attachmentTB.Text <> "" Then
                    ' A path that cannot be opened makes the Attachment constructor throw, and the
                    ' Catch block below reports it.
                    .Attachments.Add(New Attachment(attachmentTB.Text))
                End If
            End With
            Using mailClient As New SmtpClient
                ' The host is read from the mailHost application setting on each send.
                mailClient.Host = Configuration.ConfigurationManager.AppSettings("mailHost")
                mailClient.Credentials = New System.Net.NetworkCredential("feedback.sender@mail.example", "YOUR_SMTP_PASSWORD")
                mailClient.EnableSsl = True
                mailClient.Send(message)
            End Using
            statusLabel.Text = "sending successfull"
            MessageBox.Show("Sending successfull. Thanks for your feedback brony!", "success", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The form closes only after Send has returned without an exception.
            Close()
        Catch ex As Exception
            statusLabel.Text = "error"
            MessageBox.Show(ex.Message, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Releases the attached file, on success and on failure alike. Mono's MailMessage.Dispose
            ' leaves the attachments open, so they are disposed first.
            message.Attachments.Dispose()
            message.Dispose()
        End Try
    End Sub

    Private Sub selectFileButton_Click(sender As System.Object, e As System.EventArgs) Handles selectFileButton.Click
        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            attachmentTB.Text = OpenFileDialog1.FileName
        End If
    End Sub
End Class
