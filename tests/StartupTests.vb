Imports System.IO
Imports System.Xml.Linq

Public Class StartupTests

    ''' <summary>
    ''' A start as the program runs it: the first-start dialog (when no user id is stored) and
    ''' the licence's login dialog, each declined, then the main window, closed.
    ''' </summary>
    Private Shared Sub StartAndClose(ByVal firstStart As Boolean, ParamArray before As Ui.Answer())
        ' The caller's answers go first, for boxes that appear before any dialog.
        Dim answers As New List(Of Ui.Answer)(before)
        ' On a first start, the setup dialog is aborted and its "not completed" box is answered;
        ' on every start, the licence login dialog is aborted and then the main window is closed.
        If firstStart Then
            answers.Add(Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAbort.PerformClick()))
            answers.Add(Ui.Box("OK"))
        End If
        answers.Add(Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAbort.PerformClick()))
        answers.Add(Ui.Window(Of BackupForm)(Sub(f) f.Close()))
        Ui.Run(AddressOf Startup.Main, answers.ToArray())
    End Sub

    Private Shared Function Tables() As IEnumerable(Of String)
        ' The database file is XML; table names come from each Table element's Name attribute.
        Return XDocument.Load(DatabasePaths.DatabaseFilePath()).Root.Elements("Table").Select(Function(t) t.Attribute("Name").Value)
    End Function

    <Fact>
    Public Sub FirstStartCreatesDatabaseAndStoresInstallIdAndVersion()
        Sandbox.Reset()
        ' Reset leaves no database, so Main has to create it.
        StartAndClose(True)
        Assert.True(File.Exists(DatabasePaths.DatabaseFilePath()))
        Assert.True(Guid.TryParse(Sandbox.Setting(-393309956), Nothing))
        Assert.Equal(SchemaVersion.GetCurrentVersion(), Sandbox.Setting(-393303734))
    End Sub

    <Fact>
    Public Sub LaterStartUpdatesAnOlderSchemaAndStoresTheNewVersion()
        Sandbox.Reset()
        StartAndClose(True)
        Dim installId As String = Sandbox.Setting(-393309956)
        Dim document As XDocument = XDocument.Load(DatabasePaths.DatabaseFilePath())
        ' Removing the log table and storing version "0.1" make the next start see an older
        ' schema.
        document.Root.Elements("Table").First(Function(t) t.Attribute("Name").Value = "log").Remove()
        document.Save(DatabasePaths.DatabaseFilePath())
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393303734), "0.1", StringResources.GetString(-393309971))

        ' No user id has been stored yet, so this start also shows the setup dialog.
        StartAndClose(True)

        Assert.Contains("log", Tables())
        Assert.Equal(SchemaVersion.GetCurrentVersion(), Sandbox.Setting(-393303734))
        ' The install id survives the update.
        Assert.Equal(installId, Sandbox.Setting(-393309956))
    End Sub

    <Fact>
    Public Sub FailedSchemaUpdateIsReported()
        Sandbox.Reset()
        StartAndClose(True)
        ' Text that is not a database makes the update fail; two boxes are answered, and the first
        ' caption ends with the method's name.
        File.WriteAllText(DatabasePaths.DatabaseFilePath(), "not a database")
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393303734), "0.1", StringResources.GetString(-393309971))
        Dim captions As New List(Of String)

        Ui.Run(AddressOf Startup.Main, Ui.Box("OK", captions), Ui.Box("OK", captions))

        Assert.EndsWith(" - CheckAggiornadb", captions(0))
    End Sub

    <Fact>
    Public Sub MissingDatabaseIsRebuiltAfterTheWarning()
        Sandbox.Reset()
        StartAndClose(True)
        ' With the database gone, the extra box answered before the dialogs is the
        ' missing-database warning.
        File.Delete(DatabasePaths.DatabaseFilePath())
        Dim warnings As New List(Of String)

        StartAndClose(True, Ui.Box("OK", warnings))

        Assert.Equal({StringResources.GetString(-393303909)}, warnings)
        ' The rebuilt database has its settings table again.
        Assert.Contains("settings", Tables())
    End Sub

    <Fact>
    Public Sub SecondStartWithStoredCodesOpensWithoutTheSetupDialog()
        Sandbox.Install()
        Dim store As New SettingsStore(New DevExpress.Xpo.Session())
        ' Stores the codes, an install id and the current version, so the start neither shows the
        ' setup dialog nor updates the schema.
        store.updateValueSettingGen(StringResources.GetString(-393303584), "dbid:account")
        store.updateValueSettingGen(StringResources.GetString(-393303600), "token")
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393309956), Guid.NewGuid().ToString(), StringResources.GetString(-393309971))
        SchemaVersion.SaveCurrentVersion()

        StartAndClose(False)

        ' Startup loads the stored codes.
        Assert.Equal("dbid:account", Startup.GetUserId())
        Assert.Equal("token", Startup.GetAccessToken())
    End Sub

End Class
