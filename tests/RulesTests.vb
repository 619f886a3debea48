Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Threading

Public Class MoneyMathTests

    <Fact>
    Public Sub PercentagesFollowTheCasesOfTheComments()
        ' 10 plus 22% is 12.2; 122 with its 22% taken out is 122 / 1.22 = 100; 75 after a 25%
        ' discount restores to 75 / 0.75 = 100.
        Assert.Equal(12.2D, MoneyMath.AddPercentRounded(10D, 22D))
        Assert.Equal(100D, MoneyMath.RemovePercentRounded(122D, 22D))
        Assert.Equal(100D, MoneyMath.ReversePercentDiscount(75D, 25D))
        ' Going from 80 to 60 is a 25% discount; a base of zero gives 0 instead of dividing by
        ' zero.
        Assert.Equal(25D, MoneyMath.SafeDiscountRate(80D, 60D))
        Assert.Equal(0D, MoneyMath.SafeDiscountRate(0D, 60D))
    End Sub

    <Fact>
    Public Sub RoundingLiftsHalvesUpward()
        ' Halves go up: 1.2345 becomes 1.235, 2.345 becomes 2.35 and 1.005 becomes 1.01, where
        ' banker's rounding would give 1.234, 2.34 and 1.00.
        Assert.Equal(1.235D, MoneyMath.RoundToThreeDecimals(1.2345D))
        Assert.Equal(2.35D, MoneyMath.RoundToDecimalPlaces(2.345D, 2))
        Assert.Equal(1.01D, MoneyMath.RoundToCents(1.005D))
        Assert.Equal(1.01D, MoneyMath.RoundHalfAwayFromZero(1.005D, 2))
    End Sub

    ''' <summary>
    ''' Nearest lifts 1.225 to 1.25, Up lifts 1.21 to 1.25, and Down drops 1.27 to 1.25 and 1.2499
    ''' to 1.20; None leaves 1.27 as it is.
    ''' </summary>
    <Theory>
    <InlineData(MoneyMath.RoundingMode.None, 1.27, 1.27)>
    <InlineData(MoneyMath.RoundingMode.NearestFiveCents, 1.225, 1.25)>
    <InlineData(MoneyMath.RoundingMode.UpFiveCents, 1.21, 1.25)>
    <InlineData(MoneyMath.RoundingMode.DownFiveCents, 1.27, 1.25)>
    <InlineData(MoneyMath.RoundingMode.DownFiveCents, 1.2499, 1.2)>
    Public Sub FiveCentRoundingFollowsItsMode(ByVal mode As MoneyMath.RoundingMode, ByVal value As Double, ByVal expected As Double)
        ' Attribute arguments cannot be Decimal, so the cases come in as Double and CDec converts
        ' them before the call and the comparison.
        Assert.Equal(CDec(expected), MoneyMath.ApplyRounding(CDec(value), mode))
    End Sub

End Class

Public Class EditorUtilitiesTests

    <Fact>
    Public Sub ModeTextRoundTripsAndUnknownTextIsOther()
        ' Every enum value must survive a round trip through its text.
        For Each mode As AppEnvironment.OperatingMode In [Enum].GetValues(GetType(AppEnvironment.OperatingMode))
            Assert.Equal(mode, EditorUtilities.TextToMode(EditorUtilities.ModeToText(mode)))
        Next
        ' Text that matches no mode maps to Other instead of throwing.
        Assert.Equal(AppEnvironment.OperatingMode.Other, EditorUtilities.TextToMode("nessuno"))
    End Sub

    ''' <summary>
    ''' Parses under the given culture and restores the previous one in Finally, so later tests keep
    ''' their culture even if parsing throws.
    ''' </summary>
    Private Shared Function ParseUnder(ByVal culture As String, ByVal text As String) As DevExpress.XtraEditors.Controls.ConvertEditValueEventArgs
        Dim previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Try
            Dim args As New DevExpress.XtraEditors.Controls.ConvertEditValueEventArgs(text)
            EditorUtilities.ParseCurrencyEdit(args)
            Return args
        Finally
            Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Function

    <Fact>
    Public Sub CurrencyTextIsReadWithEitherSeparator()
        ' Under it-IT, "12.50" still gives 12.5, while "1.234,5" reads the dot as a thousands
        ' separator and gives 1234.5.
        Assert.Equal(12.5D, DirectCast(ParseUnder("it-IT", "12.50").Value, Decimal))
        Assert.Equal(1234.5D, DirectCast(ParseUnder("it-IT", "1.234,5").Value, Decimal))
        Assert.Equal(12.5D, DirectCast(ParseUnder("en-US", "12.50").Value, Decimal))
        ' Handled is set when the text was converted; blank text leaves it False.
        Assert.True(ParseUnder("en-US", "12.50").Handled)
        Assert.False(ParseUnder("it-IT", "  ").Handled)
    End Sub

    <Fact>
    Public Sub DirectoryIsWritableOnlyWhenAFileCanBeWrittenThere()
        ' A GUID name makes sure the folder does not exist yet.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' A missing folder counts as not writable; once it is created, it counts as writable.
        Assert.False(EditorUtilities.IsDirectoryWritable(folder))
        Directory.CreateDirectory(folder)
        Assert.True(EditorUtilities.IsDirectoryWritable(folder))
    End Sub

End Class

Public Class AppEnvironmentTests

    <Fact>
    Public Sub DataPathsFollowACustomFolderAndFallBackToThePersonalOne()
        ' After Reset no custom folder is stored, so the data folder is the personal one.
        Sandbox.Reset()
        Assert.Equal(AppEnvironment.GetPersonalDataFolder(), AppEnvironment.GetDataFolder())
        Dim custom As String = "/tmp/synoTro-tests/custom"
        ' Stores a blank value and then the custom path; the assertions that follow see only the
        ' last one.
        For Each value As String In {"   ", custom}
            LegacySettingsStore.GetSettings().setValue(StringResources.GetString(-393309266), value, StringResources.GetString(-393309971))
        Next
        Assert.Equal(custom, AppEnvironment.GetDataFolder())
        ' The root path is the custom folder plus a resource name and the subfolder sits under the
        ' custom folder, but the backup folder stays under the personal one.
        Assert.Equal(Path.Combine(custom, StringResources.GetString(-393311566)), AppEnvironment.GetDataRootPath())
        Assert.StartsWith(custom, AppEnvironment.GetDataSubfolderPath())
        Assert.StartsWith(AppEnvironment.GetPersonalDataFolder(), AppEnvironment.GetBackupFolder())
        ' Going back to a blank value sends the root path back to the personal folder, so blank
        ' counts as unset.
        LegacySettingsStore.GetSettings().setValue(StringResources.GetString(-393309266), "   ", StringResources.GetString(-393309971))
        Assert.Equal(Path.Combine(AppEnvironment.GetPersonalDataFolder(), StringResources.GetString(-393311566)), AppEnvironment.GetDataRootPath())
    End Sub

    <Fact>
    Public Sub DocumentPathAddsTheSuffixOnceAndCreatesTheTypeFolder()
        Sandbox.Reset()
        Dim suffix As String = StringResources.GetString(-393309306)
        Dim added As String = AppEnvironment.GetDocumentPath("F1", AppEnvironment.DocumentType.FATTURA)
        ' The path is the data subfolder, then the type's name, then the name with the suffix
        ' added.
        Assert.Equal(Path.Combine(AppEnvironment.GetDataSubfolderPath(), "FATTURA", "F1" & suffix), added)
        ' A name that already ends with the suffix does not get it twice.
        Assert.Equal(added, AppEnvironment.GetDocumentPath("F1" & suffix, AppEnvironment.DocumentType.FATTURA))
        ' Building the path also creates the type folder.
        Assert.True(Directory.Exists(Path.GetDirectoryName(added)))
    End Sub

End Class

Public Class SmtpSettingsTests

    <Fact>
    Public Sub SettingsAreStoredAsTextAndBlankCredentialsAsEmpty()
        Sandbox.Reset()
        Assert.False(SmtpSettings.IsMailConfigured())
        SmtpSettings.SetSmtpHost("smtp.example.org")
        SmtpSettings.SetSmtpPort(587)
        SmtpSettings.SetSmtpSecurity(SmtpSecurityMode.tls)
        SmtpSettings.SetSmtpAuthType(SmtpAuthType.LOGIN)
        SmtpSettings.SetSmtpUsername("   ")
        SmtpSettings.SetSmtpPassword(" ")

        ' Settings are written as key=value lines in settings.ini; the port is stored as its
        ' number and the two enum settings as the integers 1 and 2.
        Dim stored As String() = File.ReadAllLines(Path.Combine(DatabasePaths.ApplicationFolder(), "settings.ini"))
        Assert.Contains(StringResources.GetString(-393302876) & "=587", stored)
        Assert.Contains(StringResources.GetString(-393302865) & "=1", stored)
        Assert.Contains(StringResources.GetString(-393302895) & "=2", stored)
        Assert.Equal("smtp.example.org", SmtpSettings.GetSmtpHost())
        Assert.Equal(587, SmtpSettings.GetSmtpPort())
        Assert.Equal(SmtpSecurityMode.tls, SmtpSettings.GetSmtpSecurity())
        Assert.Equal(SmtpAuthType.LOGIN, SmtpSettings.GetSmtpAuthType())
        ' Credentials made only of whitespace read back as empty strings.
        Assert.Equal(String.Empty, SmtpSettings.GetSmtpUsername())
        Assert.Equal(String.Empty, SmtpSettings.GetSmtpPassword())
        ' With host and port set, mail counts as configured even though username and password are
        ' empty.
        Assert.True(SmtpSettings.IsMailConfigured())
    End Sub

    <Fact>
    Public Sub MailerAndPublicKeyStopAtTheRefusedUnlock()
        Sandbox.Reset()
        SmtpSettings.SetSmtpHost("smtp.example.org")
        ' With only a host set, CreateMailer returns Nothing.
        Assert.Null(SmtpSettings.CreateMailer())
        ' rsa starts as a real object, so the Null assertion proves that LoadPublicKey returned
        ' Nothing after its single box.
        Dim rsa As Chilkat.Rsa = New Chilkat.Rsa()
        Dim captions As New List(Of String)
        Ui.Run(Sub() rsa = LicenseCrypto.LoadPublicKey(), Ui.Box("OK", captions))
        Assert.Null(rsa)
        Assert.Equal({StringResources.GetString(-393306549)}, captions)
    End Sub

End Class

Public Class LicenseCryptoTests

    <Fact>
    Public Sub HashesAreTheSha256OfTheFileAndOfTheText()
        ' Builds the expected value with the framework's SHA256 over the UTF-8 bytes of "abc",
        ' formatting each byte with the resource format string and joining the results.
        Dim expected As String = String.Concat(System.Security.Cryptography.SHA256.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes("abc")).Select(Function(b) b.ToString(StringResources.GetString(-393309718))))
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "abc")
        Assert.Equal(expected, LicenseCrypto.ComputeTextHash("abc"))
        ' The file and text hashes match because WriteAllText writes UTF-8 without a byte order
        ' mark.
        Assert.Equal(expected, LicenseCrypto.ComputeFileHash(file))
        Assert.NotEqual(expected, LicenseCrypto.ComputeTextHash("abd"))
    End Sub

    <Fact>
    Public Sub DecryptTextAnswersMissingOrUnreadablePartsWithItsErrorAndEmpty()
        ' Empty input returns an empty string without a box; the two malformed inputs below each
        ' show one ERRORE_DECODIFICA box and also return an empty string.
        Dim results As New List(Of String) From {LicenseCrypto.DecryptText(String.Empty)}
        Dim captions As New List(Of String)
        Ui.Run(Sub()
                   results.Add(LicenseCrypto.DecryptText("1|2|3"))
                   results.Add(LicenseCrypto.DecryptText("xx|yy"))
               End Sub, Ui.Box("OK", captions), Ui.Box("OK", captions))
        Assert.Equal({"", "", ""}, results)
        Assert.Equal({"ERRORE_DECODIFICA", "ERRORE_DECODIFICA"}, captions)
    End Sub

End Class

Public Class HttpRequestServerTests

    <Fact>
    Public Sub EachRequestGetsTheRespondersText()
        ' The responder returns Nothing for "nobody", which the server answers with status 500.
        Dim server As New HttpRequestServer({"http://localhost:8123/"}, Function(request) If(request.QueryString("name") = "nobody", Nothing, "hello " & request.QueryString("name")))
        server.StartListening()
        Try
            Using client As New WebClient()
                Assert.Equal("hello anna", client.DownloadString("http://localhost:8123/?name=anna"))
                Assert.Equal("hello bob", client.DownloadString("http://localhost:8123/?name=bob"))
                ' WebClient throws a WebException on an error status, and the exception's Response
                ' carries that status.
                Dim failure As WebException = Assert.Throws(Of WebException)(Function() client.DownloadString("http://localhost:8123/?name=nobody"))
                Assert.Equal(HttpStatusCode.InternalServerError, DirectCast(failure.Response, HttpWebResponse).StatusCode)
            End Using
        Finally
            ' Stopping in Finally frees port 8123 even when an assertion fails.
            server.StopListening()
        End Try
    End Sub

    <Fact>
    Public Sub PrefixesAndResponderAreRequired()
        ' An empty prefix array and a null responder are both rejected with ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() New HttpRequestServer(New String() {}, Function(request) "x"))
        Assert.Throws(Of ArgumentException)(Function() New HttpRequestServer({"http://localhost:8124/"}, Nothing))
    End Sub

End Class

Public Class AssemblyLoaderTests

    <Fact>
    Public Sub MissingResourceIsReportedByName()
        ' Any exception type is accepted, but its message must begin with the resource name.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() AssemblyLoader.LoadEmbeddedAssembly("missing.dll", "missing.dll"))
        Assert.StartsWith("missing.dll", ex.Message)
        ' A failed load leaves nothing registered under that name.
        Assert.Null(AssemblyLoader.GetLoadedAssembly("missing.dll"))
    End Sub

End Class
