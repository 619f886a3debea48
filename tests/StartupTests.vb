Imports System.IO

Public Class StartupTests

    ''' <summary>
    ''' The first start's dialogs, each declined, then the main window, closed.
    ''' </summary>
    Private Shared Sub StartAndClose(ParamArray before As Ui.Answer())
        Dim answers As New List(Of Ui.Answer)(before)
        answers.Add(Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAbort.PerformClick()))
        answers.Add(Ui.Box("OK"))
        answers.Add(Ui.Window(Of DropboxLoginForm2)(Sub(f) f.btnAbort.PerformClick()))
        answers.Add(Ui.Window(Of BackupForm)(Sub(f) f.Close()))
        Ui.Run(AddressOf Startup.Main, answers.ToArray())
    End Sub

    <Fact>
    Public Sub FirstStartCreatesDatabaseAndStoresInstallIdAndVersion()
        Sandbox.Reset()
        StartAndClose()
        Assert.True(File.Exists(DatabasePaths.DatabaseFilePath()))
        Assert.True(Guid.TryParse(Sandbox.Setting(-393309956), Nothing))
        Assert.Equal(SchemaVersion.GetCurrentVersion(), Sandbox.Setting(-393303734))
    End Sub

End Class
