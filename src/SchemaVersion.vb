''' <summary>
''' The schema version is the program's version, kept with the install id in the agent's settings.
''' </summary>
Friend NotInheritable Class SchemaVersion

    Friend Shared Function GetCurrentVersion() As String
        Return Application.ProductVersion
    End Function

    ''' <summary>
    ''' "0.0" when no version was ever stored, so any build counts as newer.
    ''' </summary>
    Friend Function GetDatabaseVersion() As String
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393303734), "0.0", StringResources.GetString(-393309971))
    End Function

    Friend Shared Sub SaveCurrentVersion()
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393303734), GetCurrentVersion(), StringResources.GetString(-393309971))
    End Sub

End Class
