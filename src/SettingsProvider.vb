Imports caltevex.com

''' <summary>
''' The settings files: this agent's own, beside its database, and the shop program's, in the
''' company folder that AppEnvironment names.
''' </summary>
Friend NotInheritable Class SettingsProvider

    Friend Shared Function GetSettings() As DNSettings
        Return New DNSettings(IO.Path.Combine(DatabasePaths.ApplicationFolder(), "settings.ini"))
    End Function

    Friend Shared Function GetCompanySettings() As DNSettings
        Return New DNSettings(IO.Path.Combine(AppEnvironment.GetCompanyDataFolder(), "settings.ini"))
    End Function

    ''' <summary>
    ''' The version text; its first five characters are the prefix that BuildWindowTitle drops.
    ''' </summary>
    Friend Shared Function GetVersionText() As String
        Return "Ver. " & Application.ProductVersion
    End Function

End Class

''' <summary>
''' The shop program's older settings file, in the application data folder.
''' </summary>
Friend NotInheritable Class LegacySettingsStore

    Friend Shared Function GetSettings() As DNSettings
        Return New DNSettings(IO.Path.Combine(AppEnvironment.GetApplicationDataFolder(), "settings.ini"))
    End Function

End Class
