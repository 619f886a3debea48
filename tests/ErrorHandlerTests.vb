''' <summary>
''' Checks the error handler's three paths. First, handleError shows a box and returns the button
''' that the scripted answer presses, and it records one innerLog row with the source and the
''' exception text. Second, handleErrorSilently writes a row only once Sandbox.Install has set a
''' data layer; the row's description joins the message and Log with CRLF. Third, an exception
''' thrown in a form's Load on the UI thread reaches the startup handler that Sandbox.Reset
''' registers, and answering that box with Abort ends Application.Run after exactly one box.
''' </summary>
Public Class ErrorHandlerTests

    <Fact>
    Public Sub HandleErrorReturnsTheChosenButtonAndRecordsTheError()
        Sandbox.Install()
        Dim result As DialogResult
        Ui.Run(Sub() result = New clsErrorHandler("source", New InvalidOperationException("boom")).handleError(False), Ui.Box("Retry"))
        Assert.Equal(DialogResult.Retry, result)
        Using session As New DevExpress.Xpo.Session()
            Dim entry As synoTro.nfbka_db.innerLog = New DevExpress.Xpo.XPCollection(Of synoTro.nfbka_db.innerLog)(session, Nothing).Single()
            Assert.Equal("source", entry.origine)
            Assert.Contains("boom", entry.descrizione)
        End Using
    End Sub

    <Fact>
    Public Sub SilentErrorIsOnlyRecordedOnceTheDataLayerIsSet()
        Sandbox.Reset()
        Call New clsErrorHandler("before", Nothing).handleErrorSilently()
        Sandbox.Install()
        Call New clsErrorHandler("after", Nothing, "message") With {.Log = "details"}.handleErrorSilently()
        Using session As New DevExpress.Xpo.Session()
            Dim entry As synoTro.nfbka_db.innerLog = New DevExpress.Xpo.XPCollection(Of synoTro.nfbka_db.innerLog)(session, Nothing).Single()
            Assert.Equal("after", entry.origine)
            Assert.Equal("message" & vbCrLf & "details", entry.descrizione)
        End Using
    End Sub

    ''' <summary>
    ''' Startup's handler of UI-thread errors shows the box; Abort ends the message loop.
    ''' </summary>
    <Fact>
    Public Sub UiThreadErrorShowsTheBoxAndAbortEndsTheProgram()
        Sandbox.Install()
        Dim captions As New List(Of String)
        Ui.RunAlone(Sub()
                        Dim window As New Form()
                        AddHandler window.Load, Sub() Throw New InvalidOperationException("boom")
                        Application.Run(window)
                    End Sub, Ui.Box("Abort", captions))
        Assert.Equal(1, captions.Count)
    End Sub

End Class
