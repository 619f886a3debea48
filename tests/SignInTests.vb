Imports System.Net

Public Class SignInTests

    ''' <summary>
    ''' "Amministrazione" opens the sign-in dialog; Mono can't start a browser for its address, so
    ''' the error box is ignored and the test requests the address as the browser would.
    ''' </summary>
    <Fact>
    Public Sub SignInRefusesAWrongStateThenStoresTheCodes()
        Sandbox.Install()
        Dim pages As New List(Of String)
        Dim signIn As Ui.Answer = Ui.Window(Of DropboxLoginForm)(
            Sub(f)
                Dim address As Uri = DirectCast(GetType(DropboxLoginForm).GetField("mAuthorizationUri", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Uri)
                Dim wrongState As String = address.AbsoluteUri.Substring(0, address.AbsoluteUri.IndexOf("&state=")) & "&state=wrong"
                Task.Run(Sub()
                             Using client As New WebClient()
                                 pages.Add(client.DownloadString(wrongState))
                                 pages.Add(client.DownloadString(address))
                             End Using
                         End Sub)
            End Sub)

        Using session As New DevExpress.Xpo.Session()
            Ui.Run(Sub() Startup.RunSetupDialog(New SettingsStore(session)),
                   Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAdmin.PerformClick()),
                   Ui.Box("Ignore"),
                   signIn)
        End Using

        Assert.Contains("<h1>Devi riautorizzare</h1>", pages(0))
        Assert.Contains("<h1>Autenticazione complete!</h1>", pages(1))
        Dim store As New SettingsStore(New DevExpress.Xpo.Session())
        Assert.StartsWith("dbid:", store.getValueSetting(StringResources.GetString(-393303584), String.Empty))
        Assert.Equal(32, store.getValueSetting(StringResources.GetString(-393303600), String.Empty).Length)
        Assert.Equal(Startup.GetPrimaryCode(), store.getValueSetting(StringResources.GetString(-393303584), String.Empty))
    End Sub

    <Fact>
    Public Sub ClosingTheSetupDialogAsksToChooseOneOfTheTwo()
        Sandbox.Install()
        Dim captions As New List(Of String)
        Using session As New DevExpress.Xpo.Session()
            Ui.Run(Sub() Startup.RunSetupDialog(New SettingsStore(session)),
                   Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAbort.PerformClick()),
                   Ui.Box("OK", captions))
        End Using
        Assert.Equal({"Installazione non completata!"}, captions)
    End Sub

End Class
