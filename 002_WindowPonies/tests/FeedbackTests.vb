Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The feedback form's jobs, sending to the mail server stand-in of stubs/smtp, which the test
''' starts on this machine.
''' </summary>
Public Class FeedbackTests

    ''' <summary>
    ''' The mail server script sits five folders above the test output, under stubs/smtp.
    ''' </summary>
    Private Shared ReadOnly StandIn As String = Path.GetFullPath(Path.Combine(OutputFolder, "..", "..", "..", "..", "..", "stubs", "smtp", "smtp_standin.py"))

    Private Shared Function StartMailServer(folder As String) As Process
        ' Starts the script with python3, telling it to write each mail it receives into folder.
        ' It then polls port 25 every 100 ms, up to 100 times (about 10 s), and the first accepted
        ' connection means the server is ready. If no connection succeeds, the process is killed
        ' and a TimeoutException is raised.
        Dim server = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"""{StandIn}"" --folder ""{folder}"" --host localhost") With {.UseShellExecute = False})
        For attempt = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", 25)
                End Using
                Return server
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        server.Kill()
        Throw New TimeoutException("the mail server stand-in did not start")
    End Function

    ''' <summary>
    ''' Shows a feedback form with a name, an email and a message filled in. The send tests start
    ''' from this state and change single fields.
    ''' </summary>
    Private Shared Function Filled() As FeedbackForm
        Dim form As New FeedbackForm()
        form.Show()
        form.nameTB.Text = "Tess"
        form.emailTB.Text = "tess@mail.example"
        form.messageTB.Text = "Lovely ponies"
        Return form
    End Function

    <Fact>
    Public Sub Send_delivers_the_name_email_message_and_chosen_file()
        Test(Sub()
                 Dim received = Path.Combine(WorkFolder(), "received")
                 Dim server = StartMailServer(received)
                 Try
                     Dim form = Filled()
                     Dim note = Path.Combine(Environment.CurrentDirectory, "note.txt")
                     File.WriteAllText(note, "attached words")
                     form.OpenFileDialog1.FileName = note
                     ' The file dialog, answered OK, keeps the preset file name, which the form
                     ' copies into attachmentTB.
                     AnswerDialogs(AddressOf form.selectFileButton.PerformClick, DialogResult.OK)
                     Assert.Equal(note, form.attachmentTB.Text)

                     ' A successful send shows a single success dialog and closes the form.
                     Assert.Equal({"success"}, AnswerDialogs(AddressOf form.sendButton.PerformClick, DialogResult.OK))
                     Assert.True(form.IsDisposed)
                     ' Exactly one .eml file must arrive. It carries the subject, the fields, the
                     ' file name, and the attachment as base64 of its ASCII bytes.
                     Dim mail = File.ReadAllText(Directory.GetFiles(received, "*.eml").Single())
                     Assert.Contains("Subject: Feedback from Tess", mail)
                     Assert.Contains("name: Tess", mail)
                     Assert.Contains("Email: tess@mail.example", mail)
                     Assert.Contains("Lovely ponies", mail)
                     Assert.Contains("note.txt", mail)
                     Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("attached words")), mail)
                 Finally
                     server.Kill()
                     server.WaitForExit()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub Send_refuses_an_empty_message_and_an_anonymous_No_and_shows_a_failed_send()
        Test(Sub()
                 Dim form = Filled()
                 ' An empty message raises an error and nothing is sent.
                 form.messageTB.Text = ""
                 Assert.Equal({"error"}, AnswerDialogs(AddressOf form.sendButton.PerformClick, DialogResult.OK))
                 form.messageTB.Text = "Lovely ponies"
                 ' Anonymous as the email makes the form ask first. Answering No sends nothing and
                 ' leaves the status text unchanged.
                 form.emailTB.Text = "Anonymous"
                 Assert.Equal({"no email"}, AnswerDialogs(AddressOf form.sendButton.PerformClick, DialogResult.No))
                 Assert.Equal("nothing sent yet", form.statusLabel.Text)

                 ' No server listens now, so the send fails, says so and keeps the form.
                 Assert.Equal({"no email", "error"}, AnswerDialogs(AddressOf form.sendButton.PerformClick, DialogResult.Yes))
                 ' Answering Yes goes on to a send that fails because no server is running. The
                 ' status shows error and the form stays open, so the test disposes it itself.
                 Assert.Equal("error", form.statusLabel.Text)
                 Assert.False(form.IsDisposed)
                 form.Dispose()
             End Sub)
    End Sub
End Class
