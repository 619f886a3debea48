Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Runs the program's UI work on one STA thread kept for all the tests (Mono's WinForms posts every
''' await's continuation to the first UI thread) and answers, in order, the windows it opens: each
''' answer waits for a window it matches, acts on it and is done.
''' </summary>
Friend NotInheritable Class Ui

    Friend Class Answer
        Friend ReadOnly Matches As Func(Of Form, Boolean)
        Friend ReadOnly Act As Action(Of Form)

        Friend Sub New(ByVal matches As Func(Of Form, Boolean), ByVal act As Action(Of Form))
            Me.Matches = matches
            Me.Act = act
        End Sub
    End Class

    ''' <summary>
    ''' A message box, answered with the button of that text (OK, Yes, Abort...).
    ''' </summary>
    Friend Shared Function Box(ByVal button As String, Optional ByVal seen As List(Of String) = Nothing) As Answer
        Return New Answer(Function(f) f.GetType().Name = "MessageBoxForm",
                          Sub(f)
                              If seen IsNot Nothing Then seen.Add(f.Text)
                              f.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                          End Sub)
    End Function

    Friend Shared Function Window(Of T As Form)(ByVal act As Action(Of T)) As Answer
        Return New Answer(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Function

    Private Shared ReadOnly queue As New BlockingCollection(Of Action)
    Private Shared uiThread As Thread

    ''' <summary>
    ''' Runs the work and fails when it throws, when it outlasts the timeout, or when an answer was
    ''' never used.
    ''' </summary>
    Friend Shared Sub Run(ByVal work As Action, ParamArray answers As Answer())
        If uiThread Is Nothing Then
            uiThread = StartThread(Sub()
                                       For Each item As Action In queue.GetConsumingEnumerable()
                                           item()
                                       Next
                                   End Sub)
        End If
        Execute(work, answers, AddressOf queue.Add)
    End Sub

    ''' <summary>
    ''' The same on a thread of its own, for work that ends the program's message loops with
    ''' Application.Exit (Mono then leaves that thread's queue quitting).
    ''' </summary>
    Friend Shared Sub RunAlone(ByVal work As Action, ParamArray answers As Answer())
        Execute(work, answers, Sub(body) StartThread(body))
    End Sub

    Private Shared Function StartThread(ByVal body As Action) As Thread
        Dim thread As New Thread(Sub() body()) With {.IsBackground = True}
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Return thread
    End Function

    Private Shared Sub Execute(ByVal work As Action, ByVal answers As Answer(), ByVal start As Action(Of Action))
        Dim pending As New Queue(Of Answer)(answers)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        start(
            Sub()
                Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler timer.Tick,
                    Sub()
                        If pending.Count = 0 Then Return
                        Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso pending.Peek().Matches(f))
                        If top IsNot Nothing Then
                            ' Posted, so the tick ends at once: a busy timer does not tick again.
                            Dim answer As Answer = pending.Dequeue()
                            top.BeginInvoke(New MethodInvoker(
                                Sub()
                                    Try
                                        answer.Act(top)
                                    Catch ex As Exception
                                        failure = ex
                                    End Try
                                End Sub))
                        End If
                    End Sub
                timer.Start()
                Try
                    work()
                Catch ex As Exception
                    failure = ex
                Finally
                    timer.Dispose()
                    done.Set()
                End Try
            End Sub)
        If Not done.Wait(TimeSpan.FromSeconds(90)) Then
            Throw New TimeoutException("The UI work did not end; answers left: " & pending.Count)
        End If
        If failure IsNot Nothing Then Throw New Exception("The UI work failed", failure)
        Assert.True(pending.Count = 0, "Windows that never came: " & pending.Count)
    End Sub

    ''' <summary>
    ''' Lets the window's own timers and events run for a while without blocking it.
    ''' </summary>
    Friend Shared Sub Pump(ByVal milliseconds As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

End Class
