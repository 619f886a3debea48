' Builds the database location from My Documents, resource-named folders and the resource-named
' file, and wraps that path in an Access connection string for XPO.
Imports DevExpress.Xpo.DB

Public NotInheritable Class DatabasePaths
    Friend Shared Function DatabaseConnectionString() As String
        ' The user name is empty and the password comes from the resources.
        Return AccessConnectionProvider.GetConnectionString(DatabaseFilePath(), String.Empty, My.Resources.Db_PASSWORD)

    End Function
    Friend Shared Function DataFolder() As String
        Return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), My.Resources.Db_MAIN_FOLDER_NAME, My.Resources.Db_DB_FOLDER)
    End Function

    Friend Shared Function ApplicationFolder() As String
        Return System.IO.Path.Combine(DataFolder(), My.Resources.Db_SUBFOLDER_NAME)
    End Function
    Friend Shared Function DatabaseFilePath() As String
        Return System.IO.Path.Combine(ApplicationFolder(), DatabaseFileName())
    End Function
    Friend Shared Function DatabaseFileName() As String
        Return My.Resources.Db_DB_NAME
    End Function

End Class
