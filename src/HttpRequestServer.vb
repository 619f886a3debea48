Imports System.Threading
Imports System.Net

''' <summary>
''' Wraps HttpListener. Each request's body is the UTF-8 text returned by the responder function.
''' </summary>
Public NotInheritable Class HttpRequestServer

    Private ReadOnly _listener As HttpListener
    Private ReadOnly _responderMethod As Func(Of HttpListenerRequest, String)
    Private _inFlight As Integer


    Public Sub New(prefixes As String(), method As Func(Of HttpListenerRequest, String))

        If Not HttpListener.IsSupported Then
            Throw New NotSupportedException(StringResources.GetString(-393305749))
        End If

        ' URI prefixes are required, for example  
        ' "http://localhost:8080/index/".
        If prefixes Is Nothing OrElse prefixes.Length = 0 Then
            Throw New ArgumentException(StringResources.GetString(-393305834))
        End If

        ' A responder method is required
        If method Is Nothing Then
            Throw New ArgumentException(StringResources.GetString(-393305851))
        End If


        ' Create a listener And add the prefixes.
        _listener = New HttpListener()
        For Each s In prefixes
            _listener.Prefixes.Add(s)
        Next

        _responderMethod = method

        ' Starting here makes prefix registration errors surface at construction, not when
        ' listening begins.
        _listener.Start()
    End Sub


    ' Loop here to begin processing of new requests.
    Public Sub StartListening()

        ' The outer work item blocks in GetContext. Each context gets its own work item, so a slow
        ' responder does not hold up accepting the next request.
        ThreadPool.QueueUserWorkItem(
            Sub(o)
                Try
                    While _listener.IsListening
                        ThreadPool.QueueUserWorkItem(
                            Sub(c)
                                Dim ctx = TryCast(c, HttpListenerContext)
                                Interlocked.Increment(_inFlight)
                                Try
                                    Dim rstr = _responderMethod(ctx.Request)
                                    Dim buf = System.Text.Encoding.UTF8.GetBytes(rstr)
                                    ' The length is set before writing because headers are sent
                                    ' with the first write.
                                    ctx.Response.ContentLength64 = buf.Length
                                    ctx.Response.OutputStream.Write(buf, 0, buf.Length)
                                Catch ex As Exception
                                    ' The failure is recorded, and a client that has no reply yet
                                    ' gets a server error status.
                                    Dim errorHandler As New clsErrorHandler("HttpRequestServer", ex)
                                    errorHandler.handleErrorSilently()
                                    If ctx.Response.ContentLength64 = 0 Then ctx.Response.StatusCode = 500
                                Finally
                                    ' Closing in Finally ends every response.
                                    ctx.Response.OutputStream.Close()
                                    Interlocked.Decrement(_inFlight)
                                End Try
                            End Sub, _listener.GetContext())
                    End While
                Catch
                    ' Ignore ex.
                End Try
            End Sub)
    End Sub

    ''' <summary>
    ''' Stop makes the pending GetContext throw, which ends the accept loop through its outer catch.
    ''' It also aborts the responses still being written, so it waits, off the caller's thread, up
    ''' to two seconds for them: a responder may itself close the dialog that stops this listener
    ''' (under Mono, closing events run on the thread that sets DialogResult).
    ''' </summary>
    Public Sub StopListening()
        Task.Run(Sub()
                     SpinWait.SpinUntil(Function() _inFlight = 0, 2000)
                     _listener.[Stop]()
                     _listener.Close()
                 End Sub)
    End Sub

End Class
