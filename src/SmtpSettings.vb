' Reads and writes the SMTP host, port, security mode, authentication type and credentials through
' the settings store, and builds a Chilkat MailMan from them. Each getter and setter pair shares
' one resource key, and every accessor passes the same third argument. CreateMailer is the
' consumer. It first checks IsMailConfigured, then unlocks the component with the key from
' GetMailComponentKey, then copies the host, port, auth method name and security flags onto the
' mailer, plus the credentials when a username is stored. Callers get Nothing when configuration
' is missing or unlocking fails, so they must check the result before sending.
Imports Chilkat
Imports synoTro.nfbka_db
Imports caltevex.com

Partial Friend NotInheritable Class SmtpSettings

#Region "SETTING SMTP"

    ''' <summary>
    ''' chiave di sblocco del componente mail
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function GetMailComponentKey() As String
        ' The key comes from string resources, and CreateMailer passes it to UnlockComponent
        ' before setting anything else on the MailMan.
        Return StringResources.GetString(-393302580)
    End Function

    ''' <summary>
    ''' resituisce l'oggetto mailman Impostato setto le credenziali prese dalle impostazioni
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function CreateMailer() As MailMan
        Dim oMailman As MailMan


        ' A missing host or port is reported to the user through clsErrorHandler and yields
        ' Nothing, so no mailer is ever built without both values.
        If (Not IsMailConfigured()) Then
            Dim oErr As New clsErrorHandler(StringResources.GetString(-393302621), Nothing, StringResources.GetString(-393302643))
            oErr.handleError(True)
            Return Nothing
        End If

        oMailman = New Chilkat.MailMan

        'prima di qualsiasi azione questo deve essere chiamato
        Dim success As Boolean = oMailman.UnlockComponent(GetMailComponentKey())
        ' An unlock failure also returns Nothing, but unlike the configuration check above,
        ' nothing is reported.
        If success = False Then
            Return Nothing
        End If

        'Imposto il server smtp
        oMailman.SmtpHost = GetSmtpHost()
        'Imposto la porta
        oMailman.SmtpPort = GetSmtpPort()

        'Imposto il metodo di auth
        oMailman.SmtpAuthMethod = ToAuthMethodName(GetSmtpAuthType())

        ' Only tls and ssl change the mailer. A stored tls sets StartTLS and leaves SmtpSsl
        ' untouched, while none_porta25 or any other value leaves both at their MailMan defaults.
        Select Case GetSmtpSecurity()

            Case SmtpSecurityMode.none_porta25

            Case SmtpSecurityMode.tls
                oMailman.StartTLS = True
            Case SmtpSecurityMode.ssl
                oMailman.SmtpSsl = True

            Case Else

        End Select
        ' Credentials are applied only when a non-blank username is stored; otherwise the password
        ' is never read, so a password saved without a username has no effect here.
        If (Not String.IsNullOrWhiteSpace(GetSmtpUsername())) Then
            oMailman.SmtpUsername = GetSmtpUsername()
            oMailman.SmtpPassword = GetSmtpPassword()

        End If

        Return oMailman


    End Function

    ''' <summary>
    ''' Determina se le impostazioni di accesso SMTP sono state configurate
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function IsMailConfigured() As Boolean
        ' Returns True only when both host and port are non-blank text; the Integer port is
        ' converted to text for the check.
        Dim result As Boolean = False

        'Check SMTP host
        If (String.IsNullOrWhiteSpace(GetSmtpHost())) Then
            Return result
        End If

        'check smtpPort
        If (String.IsNullOrWhiteSpace(GetSmtpPort())) Then
            Return result
        End If

        Return True

    End Function

#Region "Impostazioni Salvate"
    Friend Shared Function GetSmtpHost() As String

        ' An unset host reads back as String.Empty, which makes IsMailConfigured return False.
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393302836), String.Empty, StringResources.GetString(-393302863))

    End Function

    Friend Shared Sub SetSmtpHost(ByVal value As String)
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393302836), value, StringResources.GetString(-393302863))
    End Sub
    Friend Shared Function GetSmtpPort() As Integer

        ' Falls back to 25 when no port is stored.
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393302876), 25, StringResources.GetString(-393302863))

    End Function

    Friend Shared Sub SetSmtpPort(ByVal value As Integer)
        ' The port is saved as text under the same key that GetSmtpPort reads.
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393302876), CStr(value), StringResources.GetString(-393302863))

    End Sub

    Friend Shared Function GetSmtpSecurity() As SmtpSecurityMode
        ' Defaults to none_porta25, so with no stored mode CreateMailer sets neither TLS nor SSL.
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393302865), SmtpSecurityMode.none_porta25, StringResources.GetString(-393302863))

    End Function


    Friend Shared Sub SetSmtpSecurity(ByVal value As SmtpSecurityMode)
        ' CStr on the enum stores its numeric value as text.
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393302865), CStr(value), StringResources.GetString(-393302863))

    End Sub

    Friend Shared Function GetSmtpAuthType() As SmtpAuthType
        ' Defaults to noauth when nothing is stored.
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393302895), SmtpAuthType.noauth, StringResources.GetString(-393302863))
    End Function

    Friend Shared Sub SetSmtpAuthType(ByVal value As SmtpAuthType)
        SettingsProvider.GetSettings().setValue(StringResources.GetString(-393302895), CStr(value), StringResources.GetString(-393302863))
    End Sub


    ''' <summary>
    ''' Maps the stored auth type to the method name assigned to MailMan.SmtpAuthMethod; noauth and
    ''' any unlisted value get the same resource string.
    ''' </summary>
    Friend Shared Function ToAuthMethodName(ByVal value As SmtpAuthType) As String

        Dim result As String
        Select Case value
            Case SmtpAuthType.noauth
                result = StringResources.GetString(-393302908)
            Case SmtpAuthType.PLAIN
                result = StringResources.GetString(-393302897)

            Case SmtpAuthType.LOGIN
                result = StringResources.GetString(-393302914)
            Case SmtpAuthType.CRAM_MD5
                result = StringResources.GetString(-393302942)
            Case SmtpAuthType.XOAUTH2
                result = StringResources.GetString(-393302955)
            Case Else
                result = StringResources.GetString(-393302908)

        End Select


        Return result
    End Function


#Region "credenziali smtp"
    Friend Shared Function GetSmtpUsername() As String
        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393302951), String.Empty, StringResources.GetString(-393302863))
    End Function

    Friend Shared Sub SetSmtpUsername(ByVal value As String)
        Dim oSettings As DNSettings = SettingsProvider.GetSettings()

        ' Blank or Nothing input is saved as String.Empty, so CreateMailer sees no username and
        ' skips the credentials.
        If (String.IsNullOrWhiteSpace(value)) Then
            value = String.Empty
        End If
        oSettings.setValue(StringResources.GetString(-393302951), value, StringResources.GetString(-393302863))
    End Sub
    Friend Shared Function GetSmtpPassword() As String

        Return SettingsProvider.GetSettings().getValue(StringResources.GetString(-393302964), String.Empty, StringResources.GetString(-393302863))

    End Function

    Friend Shared Sub SetSmtpPassword(ByVal value As String)

        Dim oSettings As DNSettings = SettingsProvider.GetSettings()

        ' Same normalisation as for the username: whitespace-only or Nothing passwords are stored
        ' as empty.
        If (String.IsNullOrWhiteSpace(value)) Then
            value = String.Empty
        End If
        oSettings.setValue(StringResources.GetString(-393302964), value, StringResources.GetString(-393302863))

    End Sub

#End Region
#End Region


#End Region
End Class
