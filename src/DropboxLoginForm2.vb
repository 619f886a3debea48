' Runs a Dropbox OAuth2 authorization-code login from a Windows Forms dialog. Clicking the admin
' button hides this form and opens a DropboxLoginForm with the authorize URI, nonce and localhost
' redirect. On OK it copies the access token, user id, refresh token and expiry into fields and
' closes with OK. Callers read the results through the getters after ShowDialog returns.
Imports Dropbox.Api

Public NotInheritable Class DropboxLoginForm2

    Private _strUserId As String
    Private _strAccessToken As String

    Private _strRefreshToken As String
    ''' <summary>
    ''' Stays Nothing until a login succeeds.
    ''' </summary>
    Private _timeScadenzaToken As Date?

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub btnAdmin_Click(sender As Object, e As EventArgs) Handles btnAdmin.Click
        Me.Hide()

        Const appKey As String = "YOUR_DROPBOX_APP_KEY"
        Const redirectUri As String = "http://localhost:8000/"
        '
        Dim Nonce As String = Guid.NewGuid().ToString("N")
        Dim authorizeUri As Uri = DropboxOAuth2Helper.GetAuthorizeUri(OAuthResponseType.Code, appKey, redirectUri, Nonce, tokenAccessType:=TokenAccessType.Online)

        Using Autentica As New DropboxLoginForm(authorizeUri, Nonce, redirectUri)

            ' On cancel, the fields keep their earlier values and this form remains hidden but
            ' open.
            If Autentica.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                _strAccessToken = Autentica.GetAccessToken()
                _strUserId = Autentica.GetUserId()
                _strRefreshToken = Autentica.GetRefreshToken()
                _timeScadenzaToken = Autentica.GetExpiresAt()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End Using
    End Sub

    Public Function getAccessToken() As String
        Return _strAccessToken
    End Function

    Public Sub setAccessToken(value As String)
        _strAccessToken = value
    End Sub

    Public Function getUserId() As String
        Return _strUserId
    End Function

    Public Sub setUserId(value As String)
        _strUserId = value
    End Sub

    Friend Function getRefreshToken() As String
        Return _strRefreshToken
    End Function

    Friend Function getScadenzaToken() As Date?
        Return _timeScadenzaToken
    End Function

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Must match the key constant in btnAdmin_Click.
    ''' </summary>
    Friend Shared Function GetAppKey() As String
        Const appKey As String = "YOUR_DROPBOX_APP_KEY"

        Return appKey
    End Function

End Class
