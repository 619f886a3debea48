' Provides the application's identity values, its license check, Windows startup registration, and
' the layout of folders, files and connection strings for its data. Every text comes from
' StringResources by numeric key, so paths built by different methods agree only where they reuse
' the same key. Local data paths branch on GetCustomDataFolder: a non-blank value from the legacy
' settings replaces the personal documents folder, and the data root, the document subfolders and
' the database file all derive from that choice. GetDefaultDataPath and GetBackupFolder always
' stay under the personal folder. Company databases live under the roaming application data folder
' instead.
Imports System.IO
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Resources
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Threading
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports DevExpress.Xpo.DB
Imports Dropbox.Api
Imports Dropbox.Api.Files

Friend NotInheritable Class AppEnvironment

    Friend Shared Function GetApplicationName() As String
        Return StringResources.GetString(-393311536)
    End Function

    ''' <summary>
    ''' The Guid constructor throws FormatException if the resource text is not a valid GUID;
    ''' GetUpdateGuid behaves the same way.
    ''' </summary>
    Friend Shared Function GetApplicationId() As Guid
        Return New Guid(StringResources.GetString(-393309905))
    End Function

    Friend Shared Function ReadSettingValue() As String
        Return SettingsProvider.GetCompanySettings().getValue(StringResources.GetString(-393309956), String.Empty, StringResources.GetString(-393309971))
    End Function

    Public Shared Function GetReleaseChannel() As String
        Return StringResources.GetString(-393309997)
    End Function

    ''' <summary>
    ''' The result is True only for Valid, Trial or Free. For those states it returns
    ''' IsAlwaysEnabled, which is True, and for any other state it returns allowed, which is False.
    ''' Any exception becomes False.
    ''' </summary>
    Friend Shared Function CheckLicenseState(state As LicenseState) As Boolean
        Try
            Dim allowed As Boolean = state = LicenseState.Valid OrElse state = LicenseState.Trial OrElse state = LicenseState.Free
            If allowed Then
                Return IsAlwaysEnabled()
            End If
            Return allowed
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Shared Function GetStartupFilePath() As String
        Return Path.Combine(Application.StartupPath, StringResources.GetString(-393310031))
    End Function

    ''' <summary>
    ''' This is a constant True that CheckLicenseState forwards, so changing it would turn off every
    ''' allowed license state.
    ''' </summary>
    Friend Shared Function IsAlwaysEnabled() As Boolean
        Return True
    End Function

    Public Shared Function NeverEnabled() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Opens the current user's key read-only and reports whether the named value exists. A value
    ''' with any content counts, even one that points to another executable.
    ''' </summary>
    Friend Shared Function IsStartupRegistered() As Boolean
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StringResources.GetString(-393310047), False)
            If key.GetValue(StringResources.GetString(-393310083)) Is Nothing Then
                Return False
            End If
            Return True
        End Using
    End Function

    ''' <summary>
    ''' Adds or removes the value that IsStartupRegistered checks. Enabling stores
    ''' Application.ExecutablePath, so a moved executable keeps the old path until this runs again.
    ''' Disabling passes False to DeleteValue, so an already absent value is not an error.
    ''' Exceptions in either branch are caught and shown in a modal error box with a shared caption
    ''' and nothing is rethrown, so callers cannot tell success from failure.
    ''' </summary>
    Friend Shared Sub SetStartupRegistration(enabled As Boolean)
        If enabled Then
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StringResources.GetString(-393310047), True)
                    key.SetValue(StringResources.GetString(-393310083), Application.ExecutablePath)
                    key.Close()
                End Using
            Catch ex As Exception
                XtraMessageBox.Show(StringResources.GetString(-393310113), StringResources.GetString(-393310190), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        Else
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StringResources.GetString(-393310047), True)
                    key.DeleteValue(StringResources.GetString(-393310083), False)
                End Using
            Catch ex As Exception
                XtraMessageBox.Show(StringResources.GetString(-393309200), StringResources.GetString(-393310190), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The personal documents folder plus two resource segments. GetDefaultDataPath and
    ''' GetBackupFolder build directly on it and ignore any custom folder.
    ''' </summary>
    Friend Shared Function GetPersonalDataFolder() As String
        Return Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), StringResources.GetString(-393311493), StringResources.GetString(-393309259))
    End Function

    ''' <summary>
    ''' Reads from the legacy settings store, unlike ReadSettingValue, which uses the company
    ''' settings. A blank result means the personal folder is used.
    ''' </summary>
    Friend Shared Function GetCustomDataFolder() As String
        Return LegacySettingsStore.GetSettings().getValue(StringResources.GetString(-393309266), String.Empty, StringResources.GetString(-393309971))
    End Function

    Friend Shared Function GetDefaultDataPath() As String
        Return Path.Combine(GetPersonalDataFolder(), StringResources.GetString(-393311566))
    End Function

    ''' <summary>
    ''' A non-blank custom folder wins over the personal folder. The setting is read twice, once for
    ''' the test and once for the value returned.
    ''' </summary>
    Friend Shared Function GetDataFolder() As String
        If Not String.IsNullOrWhiteSpace(GetCustomDataFolder()) Then
            Return GetCustomDataFolder()
        Else
            Return GetPersonalDataFolder()
        End If
    End Function

    ''' <summary>
    ''' Uses the same branch as GetDataFolder plus one segment, so with no custom folder the result
    ''' equals GetDefaultDataPath. GetDatabaseFilePath builds on this root.
    ''' </summary>
    Friend Shared Function GetDataRootPath() As String
        If Not String.IsNullOrWhiteSpace(GetCustomDataFolder()) Then
            Return Path.Combine(GetCustomDataFolder(), StringResources.GetString(-393311566))
        Else
            Return Path.Combine(GetPersonalDataFolder(), StringResources.GetString(-393311566))
        End If
    End Function

    ''' <summary>
    ''' Adds two more segments under whichever base wins. GetDocumentPath then adds one folder per
    ''' DocumentType below this path.
    ''' </summary>
    Friend Shared Function GetDataSubfolderPath() As String
        If Not String.IsNullOrWhiteSpace(GetCustomDataFolder()) Then
            Return Path.Combine(GetCustomDataFolder(), StringResources.GetString(-393307430), StringResources.GetString(-393309293))
        Else
            Return Path.Combine(GetPersonalDataFolder(), StringResources.GetString(-393307430), StringResources.GetString(-393309293))
        End If
    End Function

    ''' <summary>
    ''' Appends the resource extension when it is missing and places the file in a folder named
    ''' after the enum member. For example, fileName A with DocumentType.FATTURA ends as this
    ''' subfolder path, then FATTURA, then A plus the extension. The EndsWith test is
    ''' case-sensitive, so a differently cased extension gets the extension added again. A Nothing
    ''' fileName throws at EndsWith. Only the folder is created, along with any missing parents; the
    ''' file itself is not.
    ''' </summary>
    Friend Shared Function GetDocumentPath(fileName As String, documentType As DocumentType) As String
        If Not fileName.EndsWith(StringResources.GetString(-393309306)) Then
            fileName &= StringResources.GetString(-393309306)
        End If
        Dim folder As String = Path.Combine(GetDataSubfolderPath(), documentType.ToString())
        Dim filePath As String = Path.Combine(folder, fileName)
        If Not Directory.Exists(folder) Then
            Directory.CreateDirectory(folder)
        End If
        Return filePath
    End Function

    Public Shared Function GetBackupFolder() As String
        Return Path.Combine(GetPersonalDataFolder(), StringResources.GetString(-393309302))
    End Function

    Friend Shared Function GetDatabaseFileName() As String
        Return StringResources.GetString(-393309339)
    End Function

    ''' <summary>
    ''' Points at the database under the data root, so it follows the custom-folder setting. The
    ''' other two arguments are passed to AccessConnectionProvider unchanged.
    ''' </summary>
    Friend Shared Function GetAccessConnectionString() As String
        Return AccessConnectionProvider.GetConnectionString(GetDatabaseFilePath(), String.Empty, StringResources.GetString(-393309346))
    End Function

    Friend Shared Function GetDatabaseFilePath() As String
        Return Path.Combine(GetDataRootPath(), GetDatabaseFileName())
    End Function

    ''' <summary>
    ''' The current user's roaming application data folder plus one segment. The company databases
    ''' and the per-user folders sit below it.
    ''' </summary>
    Friend Shared Function GetApplicationDataFolder() As String
        Return Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), StringResources.GetString(-393309391))
    End Function

    Friend Shared Function GetCompanyDataFolder() As String
        Return Path.Combine(GetApplicationDataFolder(), StringResources.GetString(-393309416))
    End Function

    Friend Shared Function GetSharedDataFolder() As String
        Return Path.Combine(GetCompanyDataFolder(), StringResources.GetString(-393309428))
    End Function

    ''' <summary>
    ''' A blank name falls back to the same segment that GetSharedDataFolder appends, so
    ''' GetConnectionStringFor(Nothing) connects to the file at GetSharedDataFolder(). Any other
    ''' name is resolved relative to the company folder, and a rooted name replaces that base, as
    ''' Path.Combine does.
    ''' </summary>
    Friend Shared Function GetConnectionStringFor(databaseName As String) As String
        If String.IsNullOrWhiteSpace(databaseName) Then
            databaseName = StringResources.GetString(-393309428)
        End If
        Return AccessConnectionProvider.GetConnectionString(Path.Combine(GetCompanyDataFolder(), databaseName))
    End Function

    ''' <summary>
    ''' This path and GetSecondaryConnectionString read the same resource key separately, as do the
    ''' two tertiary methods. A key changed in one method of a pair must be changed in the other.
    ''' </summary>
    Friend Shared Function GetSecondaryDatabasePath() As String
        Return Path.Combine(GetCompanyDataFolder(), StringResources.GetString(-393309455))
    End Function

    Friend Shared Function GetSecondaryConnectionString() As String
        Return AccessConnectionProvider.GetConnectionString(Path.Combine(GetCompanyDataFolder(), StringResources.GetString(-393309455)))
    End Function

    Friend Shared Function GetTertiaryDatabasePath() As String
        Return Path.Combine(GetCompanyDataFolder(), StringResources.GetString(-393309471))
    End Function

    Friend Shared Function GetTertiaryConnectionString() As String
        Return AccessConnectionProvider.GetConnectionString(Path.Combine(GetCompanyDataFolder(), StringResources.GetString(-393309471)))
    End Function

    ''' <summary>
    ''' A Nothing, empty or whitespace name yields the parent folder that holds each user's folder.
    ''' </summary>
    Friend Shared Function GetUserFolder(userName As String) As String
        If String.IsNullOrWhiteSpace(userName) Then
            Return Path.Combine(GetApplicationDataFolder(), StringResources.GetString(-393309476))
        Else
            Return Path.Combine(GetApplicationDataFolder(), StringResources.GetString(-393309476), userName)
        End If
    End Function

    ''' <summary>
    ''' Passes a resource default as the fallback value. SetStoredDataFolder writes with the same
    ''' first and third arguments, and GetStoredDataFilePath and GetStoredBackupPath derive from
    ''' whatever this returns.
    ''' </summary>
    Friend Shared Function GetStoredDataFolder() As String
        Dim settings = SettingsProvider.GetCompanySettings()
        Dim folder As String = StringResources.GetString(-393309501)
        folder = settings.getValue(StringResources.GetString(-393309510), folder, StringResources.GetString(-393309476))
        Return folder
    End Function

    Friend Shared Sub SetStoredDataFolder(folder As String)
        SettingsProvider.GetCompanySettings().setValue(StringResources.GetString(-393309510), folder, StringResources.GetString(-393309476))
    End Sub

    Friend Shared Function GetStoredDataFilePath() As String
        Return Path.Combine(GetStoredDataFolder(), StringResources.GetString(-393309546))
    End Function

    Friend Shared Function GetStoredBackupPath() As String
        Return Path.Combine(GetStoredDataFolder(), StringResources.GetString(-393309563))
    End Function

    ''' <summary>
    ''' Drops the first five characters of the version text. With no caption it appends a fixed
    ''' suffix; otherwise it formats the trimmed version and the caption into a resource pattern. A
    ''' 12-character version text keeps its last 7 characters. The text must be at least five
    ''' characters long, because a negative length makes Right throw.
    ''' </summary>
    Public Shared Function BuildWindowTitle(caption As String) As String
        If String.IsNullOrWhiteSpace(caption) Then
            Return Right(SettingsProvider.GetVersionText(), Len(SettingsProvider.GetVersionText()) - 5) & StringResources.GetString(-393309580)
        Else
            Return String.Format(StringResources.GetString(-393309574), Right(SettingsProvider.GetVersionText(), Len(SettingsProvider.GetVersionText()) - 5), caption)
        End If
    End Function

    ''' <summary>
    ''' Trims the version text the same way as BuildWindowTitle, but uses its own suffix and pattern
    ''' resources.
    ''' </summary>
    Public Shared Function BuildAboutText(caption As String) As String
        If String.IsNullOrWhiteSpace(caption) Then
            Return Right(SettingsProvider.GetVersionText(), Len(SettingsProvider.GetVersionText()) - 5) & StringResources.GetString(-393309609)
        Else
            Return String.Format(StringResources.GetString(-393309631), Right(SettingsProvider.GetVersionText(), Len(SettingsProvider.GetVersionText()) - 5), caption)
        End If
    End Function

    Public Shared Function GetNullText() As String
        Return StringResources.GetString(-393309971)
    End Function

    Friend Shared Function GetDefaultFormat() As String
        Return StringResources.GetString(-393309638)
    End Function

    ''' <summary>
    ''' Follows the calling thread's culture, for example a comma under it-IT and a period under
    ''' en-US.
    ''' </summary>
    Public Shared Function GetCurrencyDecimalSeparator() As String
        Return Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    End Function

    ''' <summary>
    ''' Resource text followed by GetDecimalPlaces, so with the current constant it ends in 2.
    ''' </summary>
    Public Shared Function GetVersionLabel() As String
        Return StringResources.GetString(-393309676) & GetDecimalPlaces().ToString()
    End Function

    Public Shared Function GetDecimalPlaces() As Integer
        Return 2
    End Function

    Public Shared Function GetMaxItems() As Integer
        Return 10
    End Function

    ''' <summary>
    ''' Builds an absolute path under the startup folder and turns it into a file URI. The Uri
    ''' constructor accepts it because StartupPath is rooted.
    ''' </summary>
    Public Shared Function GetHelpUri() As Uri
        Dim helpPath As String = Path.Combine(Application.StartupPath, StringResources.GetString(-393309668), StringResources.GetString(-393309689))
        Return New Uri(helpPath)
    End Function

    Public Shared Function GetUpdateGuid() As Guid
        Return New Guid(StringResources.GetString(-393308688))
    End Function

    ''' <summary>
    ''' GetDocumentPath uses each member's name as a folder name through ToString, so renaming a
    ''' member moves where its documents are written.
    ''' </summary>
    Friend Enum DocumentType
        ARTICOLI = 0
        FATTURA = 1
        CLIENTI = 2
        DDT = 3
        BUONO = 4
        INFORMATIVA = 5
        STATIS = 6
        SCONTRINO = 7
        PREVENTIVO = 8
        CONTRATTO = 9
        SCONTRINO_DI_CORTESIA = 10
        GIFT_CARD = 11
    End Enum

    ''' <summary>
    ''' Values are set explicitly and no member has the value 5, so casting 5 to this type gives an
    ''' unnamed value.
    ''' </summary>
    Friend Enum OperatingMode
        Other = 0
        Type1 = 1
        Type2 = 2
        Type3 = 3
        Type4 = 4
        Type6 = 6
        Type7 = 7
    End Enum

End Class
