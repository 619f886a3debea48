Imports System.Net

Public Class SignInTests

    ''' <summary>
    ''' "Amministrazione" opens the sign-in dialog; Mono can't start a browser for its address, so
    ''' the error box is ignored and the browser's requests are made, off the UI thread, with the
    ''' authorize address.
    ''' </summary>
    Private Shared Sub SignIn(ByVal browse As Action(Of Uri, WebClient))
        Sandbox.Install()
        Dim signIn As Ui.Answer = Ui.Window(Of DropboxLoginForm)(
            Sub(f)
                ' Reads the private authorize address from the dialog through reflection.
                Dim address As Uri = DirectCast(GetType(DropboxLoginForm).GetField("mAuthorizationUri", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Uri)
                ' Task.Run moves the requests off the UI thread so the dialog's message loop keeps
                ' running while they wait for replies.
                Task.Run(Sub()
                             Using client As New WebClient()
                                 browse(address, client)
                             End Using
                         End Sub)
            End Sub)

        Using session As New DevExpress.Xpo.Session()
            ' The answers come in order: the admin button on the setup dialog, Ignore on the error
            ' box, then the sign-in dialog.
            Ui.Run(Sub() Startup.RunSetupDialog(New SettingsStore(session)),
                   Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAdmin.PerformClick()),
                   Ui.Box("Ignore"),
                   signIn)
        End Using
    End Sub

    <Fact>
    Public Sub SignInRefusesAWrongStateAndRecordsAFailedExchangeThenStoresTheCodes()
        Dim pages As New List(Of String)
        SignIn(Sub(address, client)
                   ' The first request cuts the address at &state= and adds a wrong state, the
                   ' second prefixes the code with "unknown", and the third sends the address
                   ' unchanged.
                   pages.Add(client.DownloadString(address.AbsoluteUri.Substring(0, address.AbsoluteUri.IndexOf("&state=")) & "&state=wrong"))
                   pages.Add(client.DownloadString(address.AbsoluteUri.Replace("code=", "code=unknown")))
                   pages.Add(client.DownloadString(address))
               End Sub)

        ' Both the wrong state and the unknown code get the reauthorize page; only the unchanged
        ' address completes.
        Assert.Contains("<h1>Devi riautorizzare</h1>", pages(0))
        Assert.Contains("<h1>Devi riautorizzare</h1>", pages(1))
        Assert.Contains("<h1>Autenticazione complete!</h1>", pages(2))
        Using session As New DevExpress.Xpo.Session()
            ' The failed code exchange is recorded as an innerLog row that mentions invalid_grant.
            Assert.Contains(New DevExpress.Xpo.XPCollection(Of synoTro.nfbka_db.innerLog)(session, Nothing), Function(entry) entry.descrizione.Contains("invalid_grant"))
        End Using
        Dim store As New SettingsStore(New DevExpress.Xpo.Session())
        ' The stored user id starts with "dbid:", the token is 32 characters long, and GetUserId
        ' returns the same stored id.
        Assert.StartsWith("dbid:", store.getValueSetting(StringResources.GetString(-393303584), String.Empty))
        Assert.Equal(32, store.getValueSetting(StringResources.GetString(-393303600), String.Empty).Length)
        Assert.Equal(Startup.GetUserId(), store.getValueSetting(StringResources.GetString(-393303584), String.Empty))
    End Sub

    <Fact>
    Public Sub ACookieReplyWithTheStateStoresItsToken()
        Dim page As String = Nothing
        SignIn(Sub(address, client)
                   ' The cookie carries the token, and the request goes to port 8000 with the
                   ' query starting at "state=", which drops any parameters before it.
                   client.Headers.Add(HttpRequestHeader.Cookie, "access_token=cookietoken")
                   page = client.DownloadString("http://localhost:8000/?" & address.Query.Substring(address.Query.IndexOf("state=")))
               End Sub)

        Assert.Contains("<h1>Autenticazione complete!</h1>", page)
        Assert.Equal("cookietoken", New SettingsStore(New DevExpress.Xpo.Session()).getValueSetting(StringResources.GetString(-393303600), String.Empty))
    End Sub

    <Fact>
    Public Sub ClosingTheSetupDialogAsksToChooseOneOfTheTwo()
        Sandbox.Install()
        Dim captions As New List(Of String)
        Using session As New DevExpress.Xpo.Session()
            ' Aborting the setup dialog shows a box whose caption is collected.
            Ui.Run(Sub() Startup.RunSetupDialog(New SettingsStore(session)),
                   Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAbort.PerformClick()),
                   Ui.Box("OK", captions))
        End Using
        Assert.Equal({"Installazione non completata!"}, captions)
    End Sub

End Class
