Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Steps that the tests of both programs share: one UI thread for every window, a message loop
''' for a while, a fresh current folder, and the answer to the modal dialogs the code opens.
''' </summary>
Friend Module UiHelpers

    Friend ReadOnly OutputFolder As String = Path.GetDirectoryName(GetType(UiHelpers).Assembly.Location)

    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private uiThread As Threading.Thread

    ''' <summary>
    ''' Runs body on the one thread that owns every window of the tests, as each program has one UI
    ''' thread, then cleanup; an exception in body is thrown again here.
    ''' </summary>
    Friend Sub Ui(body As Action, Optional cleanup As Action = Nothing)
        SyncLock work
            If uiThread Is Nothing Then
                uiThread = New Threading.Thread(Sub()
                                                    For Each item In work.GetConsumingEnumerable()
                                                        item()
                                                    Next
                                                End Sub) With {.IsBackground = True}
                uiThread.SetApartmentState(Threading.ApartmentState.STA)
                uiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done As New Threading.ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         If cleanup IsNot Nothing Then cleanup()
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Friend Sub Pump(milliseconds As Integer, Optional until As Func(Of Boolean) = Nothing)
        Dim stopAt = DateTime.Now.AddMilliseconds(milliseconds)
        While DateTime.Now < stopAt AndAlso (until Is Nothing OrElse Not until())
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>A new empty folder, made the current folder as the programs expect.</summary>
    Friend Function WorkFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "bubbles-ponies-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Return folder
    End Function

    ''' <summary>
    ''' Runs action and answers each modal dialog it opens with answer; returns the dialogs'
    ''' captions in order.
    ''' </summary>
    Friend Function AnswerDialogs(action As Action, answer As DialogResult) As List(Of String)
        Dim captions As New List(Of String)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.Modal Then
                                            captions.Add(f.Text)
                                            ' A file dialog takes its name only through its own button.
                                            If answer = DialogResult.OK AndAlso f.AcceptButton IsNot Nothing Then
                                                f.AcceptButton.PerformClick()
                                            Else
                                                f.DialogResult = answer
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Try
            action()
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
        Return captions
    End Function
End Module
