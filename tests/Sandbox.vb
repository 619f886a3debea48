Imports System.IO

''' <summary>
''' Each test starts from an empty home (the runsettings point HOME and the Dropbox stand-in's
''' folder under /tmp/synoTro-tests) with no data layer set.
''' </summary>
Friend NotInheritable Class Sandbox

    Friend Shared ReadOnly DropboxRoot As String = Environment.GetEnvironmentVariable("DROPBOX_STANDIN_ROOT")

    Friend Shared Sub Reset()
        For Each folder As String In {Environment.GetEnvironmentVariable("HOME"), DropboxRoot}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        DevExpress.Xpo.XpoDefault.DataLayer = Nothing
        ' The program's handler of UI-thread errors, once, as Startup.Main registers it.
        Dim handler = DirectCast([Delegate].CreateDelegate(GetType(Threading.ThreadExceptionEventHandler), GetType(Startup).GetMethod("UIThreadException", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)), Threading.ThreadExceptionEventHandler)
        For i As Integer = 1 To 10
            RemoveHandler Application.ThreadException, handler
        Next
        AddHandler Application.ThreadException, handler
    End Sub

    ''' <summary>
    ''' The agent's database as the first start leaves it, set as the default data layer.
    ''' </summary>
    Friend Shared Sub Install()
        Reset()
        Startup.RecreateDatabase(DatabasePaths.DatabaseConnectionString())
        DevExpress.Xpo.XpoDefault.DataLayer = DevExpress.Xpo.XpoDefault.GetDataLayer(DatabasePaths.DatabaseConnectionString(), DevExpress.Xpo.DB.AutoCreateOption.None)
    End Sub

    Friend Shared Function Setting(ByVal key As Integer) As String
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(key), String.Empty, StringResources.GetString(-393309971))
    End Function

End Class

''' <summary>
''' The shop program's files that a backup takes: its database, L*.LOG files in two log folders
''' and a printed PDF.
''' </summary>
Friend NotInheritable Class ShopData

    Friend Shared Function Create(ByVal databaseBytes As Byte()) As String
        Directory.CreateDirectory(AppEnvironment.GetDataRootPath())
        File.WriteAllBytes(AppEnvironment.GetDatabaseFilePath(), databaseBytes)
        For Each folder As String In {"Cassa1", "Cassa2"}
            Directory.CreateDirectory(Path.Combine(AppEnvironment.GetDataSubfolderPath(), folder))
            File.WriteAllText(Path.Combine(AppEnvironment.GetDataSubfolderPath(), folder, "L" & folder & ".LOG"), "log of " & folder)
        Next
        File.WriteAllText(Path.Combine(AppEnvironment.GetDataSubfolderPath(), "Z.LOG"), "not a log folder")
        File.WriteAllText(Path.Combine(PrintFolders.GetBaseFolder(), "FATTURA1.PDF"), "%PDF-1.4")
        Return AppEnvironment.GetDatabaseFilePath()
    End Function

End Class
