' Application entry point: installs global exception handlers, applies DevExpress look and feel,
' then prepares the local database and session data before opening BackupForm. InitApp runs in a
' fixed order: error handler setup, embedded assembly load, data path check, database creation or
' schema upgrade through CheckAggiornadb, the default XPO data layer, reading the user id and
' access token, and first-run setup when the user id is blank. The shared fields keep that session
' state, such as the user id, token, config flag and main form, and the rest of the program
' reaches them through the Get/Set accessors. The two small profile classes at the end only pass
' different resource strings to ProfileBase.
Imports DevExpress.Utils.Svg
Imports DevExpress.XtraEditors
Imports caltevex.com
Imports System.Threading

Friend NotInheritable Class Startup

    Shared _configValid As Boolean
    Shared _userId As String
    Private _caption As String
    Shared _started As Boolean
    Shared _extraText As String
    Private _icon As Icon
    ''' <summary>
    ''' _oMain stays Nothing until SetMainForm is called; InitApp creates BackupForm without storing
    ''' it here.
    ''' </summary>
    Private Shared _oMain As BackupForm
    Shared _accessToken As String

    <STAThread>
    Public Shared Sub Main()
        ' The handlers are attached before any form exists. SetUnhandledExceptionMode must run
        ' before the first control is created, or WinForms throws.
        AddHandler Application.ThreadException, AddressOf UIThreadException
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppUnhandledException

        ' Each phase has its own Try, so a failed theme setup is reported and InitApp still runs.
        Try
            InizializzaDevEXpress()
        Catch ex As Exception
            Dim oError As New clsErrorHandler(StringResources.GetString(-393309116), ex, StringResources.GetString(-393309148))
            oError.handleError(True)
        End Try

        Try
            InitApp()

        Catch ex As Exception
            Dim oError As New clsErrorHandler(StringResources.GetString(-393308240), ex)
            oError.handleError(True)
        End Try
    End Sub

    Private Shared Sub InizializzaDevEXpress()


        '1--> Abilita ad ALTO DPI
        WindowsFormsSettings.SetDPIAware()

        '2--> mette il TEMA scuro
        DevExpress.UserSkins.BonusSkins.Register()
        DevExpress.Skins.SkinManager.EnableFormSkins()
        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("Office 2019 Black")

        '3- Rotellina fluida
        WindowsFormsSettings.AllowPixelScrolling = DevExpress.Utils.DefaultBoolean.True
        WindowsFormsSettings.ScrollUIMode = ScrollUIMode.Touch


        '4- Scala il font-dimensioni PER DEVEXPRESS controls
        Dim size As Single = 10
        Dim scaleFactor As Single = 1.5F

        WindowsFormsSettings.DefaultFont = New System.Drawing.Font("Segoe UI", size)
        WindowsFormsSettings.DefaultMenuFont = New System.Drawing.Font("Segoe UI", size)
        WindowsFormsSettings.TouchScaleFactor = scaleFactor

        'personalizzazioni finali
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

    End Sub

    Private Shared Sub InitApp()

        'configuro erroHandler x eccezioni
        AppState.ConfigureErrorHandler()

        Try
            ' A failure to load the embedded assembly is swallowed and startup continues.
            AssemblyLoader.LoadEmbeddedAssembly(StringResources.GetString(-393308346), StringResources.GetString(-393308397))
        Catch ex As Exception


        End Try


        ' Warns only when a data path value is configured but its folder is missing; an empty
        ' setting passes silently. The flag is lowered but startup continues.
        If (Not IO.Directory.Exists(AppEnvironment.GetDataRootPath()) AndAlso Not String.IsNullOrWhiteSpace(AppEnvironment.ReadSettingValue())) Then
            XtraMessageBox.Show("il path configurato per la cartella dati risulta inacessibile. E' possibile ricofigurarlo da 'Impostazioni' nella schermata inziale. NB: Prova ad inserirlo a mano nel path prima di uscire dal programma!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _configValid = False

        End If

        AppEnvironment.GetAccessConnectionString()

        Dim connStr As String = DatabasePaths.DatabaseConnectionString()
        Try
            ' False means database creation failed, so InitApp returns before Application.Run and
            ' the program ends. An exception, for example an unparseable version string inside
            ' CheckAggiornadb, is only shown and startup carries on.
            If (Not CheckAggiornadb(connStr)) Then
                Return
            End If
        Catch ex As Exception
            XtraMessageBox.Show(String.Format(StringResources.GetString(-393308598), StringResources.GetString(-393308662), ex.Message), StringResources.GetString(-393303565), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' With AutoCreateOption.None the default layer never creates tables, so the schema must
        ' already exist from CheckAggiornadb; the parameterless Session below works on this layer.
        DevExpress.Xpo.XpoDefault.DataLayer = DevExpress.Xpo.XpoDefault.GetDataLayer(connStr, DevExpress.Xpo.DB.AutoCreateOption.None)
        DevExpress.Xpo.XpoDefault.Session = Nothing

        Using uow As New DevExpress.Xpo.Session()

            '--- INIZIALIZZO LE VARIABILI DI SESSIONE IN BASE ALLE VARIABILI IMPOSTATE

            Dim oSettings As New SettingsStore(uow)                       'creo una istanza

            ' Both values are read through SettingsStore on this session and kept in shared fields
            ' for GetUserId and GetAccessToken.
            _userId = oSettings.getValueSetting(StringResources.GetString(-393303584), String.Empty)
            _accessToken = oSettings.getValueSetting(StringResources.GetString(-393303600), String.Empty)

            If (String.IsNullOrWhiteSpace(_userId)) Then
                ' e' il primo avvio: devo mostrare la schermata di configurazione
                RunSetupDialog(oSettings)

            End If

        End Using

        'VERIFICA IL TIPO_DI_APPLICAZIONE
        If (AppState.GetApplicationType() = 0) Then
            ' For application type 0 the login form is shown on every start, even right after
            ' RunSetupDialog showed it on a first run.
            Using oFA As New DropboxLoginForm2()
                oFA.ShowDialog()
            End Using
        End If



        ' Application.Run blocks until BackupForm closes and serves as the program's message loop.
        Application.Run(New BackupForm)
    End Sub


    Friend Shared Sub RunSetupDialog(ByVal oSettings As SettingsStore)
        ' Only an OK result saves anything, and each value is written to the store only when
        ' non-blank. The shared fields still take whatever the form returned, blanks included. Any
        ' other result shows a notice and startup continues.
        Using form As New DropboxLoginForm2()
            Dim result As DialogResult = form.ShowDialog()

            If result = DialogResult.OK Then

                _userId = form.getUserId()

                If (Not String.IsNullOrWhiteSpace(_userId)) Then

                    oSettings.updateValueSettingGen(StringResources.GetString(-393303584), _userId)

                End If

                _accessToken = form.getAccessToken()

                If (Not String.IsNullOrWhiteSpace(_accessToken)) Then

                    oSettings.updateValueSettingGen(StringResources.GetString(-393303600), _accessToken)

                End If
            Else
                XtraMessageBox.Show("Per utilizzare il programma dovrai scegliere una delle due possibilita'.", "Installazione non completata!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' This returns False only when creating the database fails. connectionString is not modified.
    ''' </summary>
    Private Shared Function CheckAggiornadb(ByRef connectionString As String) As Boolean
        ' A blank value under the marker key means a first run. The database is created, then a
        ' fresh GUID marker and the product version are stored, so the next start takes the other
        ' branch. If the user declines replacing an existing file in RecreateDatabase, the marker
        ' is still written.
        Dim oSettings As DNSettings = SettingsProvider.GetSettings()

        If (oSettings.getValue(StringResources.GetString(-393309956), String.Empty, StringResources.GetString(-393309971)) = String.Empty) Then
            Try
                RecreateDatabase(connectionString)
                oSettings.setValue(StringResources.GetString(-393309956), Guid.NewGuid().ToString(), StringResources.GetString(-393309971))
                oSettings.setValue(StringResources.GetString(-393303734), Application.ProductVersion, StringResources.GetString(-393309971))
            Catch ex As Exception
                Dim oError As New clsErrorHandler(StringResources.GetString(-393303752), ex, StringResources.GetString(-393303787))
                oError.handleError(True)
                Return False
            End Try
        Else
            ' If the marker exists but the file is gone, the database is rebuilt and True is
            ' returned at once, skipping the version check for this start.
            If (Not IO.File.Exists(DatabasePaths.DatabaseFilePath())) Then
                XtraMessageBox.Show(StringResources.GetString(-393303849), StringResources.GetString(-393303909), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Try
                    RecreateDatabase(connectionString)
                    Return True
                Catch ex As Exception
                    Dim oError As New clsErrorHandler(StringResources.GetString(-393303752), ex, StringResources.GetString(-393303787))
                    oError.handleError(True)
                    Return False
                End Try
            End If

            Dim oSchema As New SchemaVersion()
            ' Version.Parse compares numerically part by part. For example, current 1.2.0 against
            ' stored 1.1.9 triggers the upgrade, and equal versions skip it. An unparseable string
            ' throws out of this function to the handler in InitApp.
            If (Version.Parse(SchemaVersion.GetCurrentVersion()) > Version.Parse(oSchema.GetDatabaseVersion())) Then
                Try
                    ' A separate data layer that may create the database and schema is used only
                    ' for the upgrade and disposed afterwards. UpdateSchema covers the persistent
                    ' types in the assembly that contains innerLog.
                    Using dl As DevExpress.Xpo.IDataLayer = DevExpress.Xpo.XpoDefault.GetDataLayer(connectionString, DevExpress.Xpo.DB.AutoCreateOption.DatabaseAndSchema)
                        Using uow As New DevExpress.Xpo.Session(dl)
                            uow.UpdateSchema(GetType(synoTro.nfbka_db.innerLog).Assembly)
                            uow.CreateObjectTypeRecords()
                        End Using
                    End Using

                    Try
                        ' A failure to save the version is ignored, so the upgrade runs again on
                        ' the next start.
                        SchemaVersion.SaveCurrentVersion()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failed update is reported; startup goes on against the old schema.
                    Dim oError As New clsErrorHandler("CheckAggiornadb", ex)
                    oError.handleError(True)
                End Try
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' An existing file is replaced only after the user answers Yes, and it goes to the Recycle Bin
    ''' rather than being deleted permanently. Any other answer returns without touching the file or
    ''' creating the schema.
    ''' </summary>
    Friend Shared Sub RecreateDatabase(ByVal connectionString As String)

        'verifico la presenza della directory app data e in caso la creo.
        If (Not IO.Directory.Exists(DatabasePaths.ApplicationFolder())) Then
            IO.Directory.CreateDirectory(DatabasePaths.ApplicationFolder())
        End If

        If (IO.File.Exists(DatabasePaths.DatabaseFilePath())) Then
            If (XtraMessageBox.Show(StringResources.GetString(-393303938), StringResources.GetString(-393303056), MessageBoxButtons.YesNo, MessageBoxIcon.Error) <> DialogResult.Yes) Then
                Return
            End If
            My.Computer.FileSystem.DeleteFile(DatabasePaths.DatabaseFilePath(), Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If

        ' Unlike the default layer that InitApp sets later, this layer may create the database and
        ' schema.
        Using dl As DevExpress.Xpo.IDataLayer = DevExpress.Xpo.XpoDefault.GetDataLayer(connectionString, DevExpress.Xpo.DB.AutoCreateOption.DatabaseAndSchema)
            Using uow As New DevExpress.Xpo.Session(dl)
                uow.UpdateSchema(GetType(synoTro.nfbka_db.innerLog).Assembly)
                uow.CreateObjectTypeRecords()
            End Using
        End Using
    End Sub


    Private Shared Sub UIThreadException(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)
        ' Cancel is the starting value, so only an explicit Abort from the handler ends the
        ' program.
        Dim result As DialogResult = DialogResult.Cancel
        Try
            ' handleError(False) returns the user's choice. If the handler itself throws, a
            ' fallback AbortRetryIgnore box is shown and the program exits in Finally whatever the
            ' answer.
            result = New clsErrorHandler(StringResources.GetString(-393303088), t.Exception).handleError(False)
        Catch
            Try
                result = XtraMessageBox.Show(StringResources.GetString(-393303114), StringResources.GetString(-393303183), System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore, System.Windows.Forms.MessageBoxIcon.Hand)
            Finally
                Application.Exit()
            End Try
        End Try

        ' Exits the program when the user clicks Abort.
        If result = DialogResult.Abort Then
            Application.Exit()
        End If

    End Sub

    Private Shared Sub AppUnhandledException(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)

        Try
            ' The cast throws when ExceptionObject is not an Exception. That case, or any failure
            ' of the handler, leads to the fallback box and then Application.Exit.
            Dim ex As Exception = CType(args.ExceptionObject, Exception)
            Call New clsErrorHandler(StringResources.GetString(-393303088), ex).handleError(False)
        Catch handlerEx As Exception
            Try
                XtraMessageBox.Show("Fatal Non-UI Error" + handlerEx.ToString(), StringResources.GetString(-393303310), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.[Stop])
            Finally
                Application.Exit()
            End Try
        End Try
    End Sub

    Friend Shared Function GetMainForm() As BackupForm
        Return _oMain
    End Function
    Friend Shared Sub SetMainForm(ByVal oMain As BackupForm)
        _oMain = oMain
    End Sub
    Friend Shared Function GetAppIcon() As Icon
        ' Builds a new Icon from the embedded Logo.ico in BackupForm's assembly on every call.
        Return DevExpress.Utils.ResourceImageHelperCore.CreateIconFromResourcesEx("synoTro.Resources.Logo.ico", GetType(BackupForm).Assembly)
    End Function

    Public Shared Function GetUserId() As String
        Return _userId
    End Function
    Public Shared Sub SetUserId(ByVal value As String)
        _userId = value
    End Sub

    Public Shared Function GetAccessToken() As String
        Return _accessToken
    End Function
    Public Shared Sub SetAccessToken(ByVal value As String)
        _accessToken = value
    End Sub

    Public Shared Function GetConfigValid() As Boolean
        Return _configValid
    End Function
    Public Shared Sub SetConfigValid(ByVal value As Boolean)
        _configValid = value
    End Sub

    Public Shared Function GetExtraText() As String
        Return _extraText
    End Function
    Public Shared Sub SetExtraText(ByVal value As String)
        _extraText = value
    End Sub

    Public Shared Function GetStarted() As Boolean
        Return _started
    End Function
    Public Shared Sub SetStarted(ByVal value As Boolean)
        _started = value
    End Sub

    Friend Shared Function GetProductName() As String
        Return StringResources.GetString(-393303376)
    End Function
End Class


#Region "shared"

''' <summary>
''' Passes a resource string to ProfileBase; AlternateProfile differs only in the string it passes.
''' </summary>
Public NotInheritable Class DefaultProfile
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393313136))
    End Sub
End Class

Public NotInheritable Class AlternateProfile
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393314269))
    End Sub


End Class
#End Region
