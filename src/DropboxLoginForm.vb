' Runs a Dropbox OAuth2 sign-in. On load the form opens the authorization address in the system
' browser, while a local HTTP listener started in the constructor waits for the browser to be
' redirected back. ProcessHTTPRequest handles each request that arrives. It either exchanges a
' "code" query value for tokens or reads an "access_token" cookie, checks the returned state
' against the one given to the constructor, and stores the token, refresh token, account id and
' expiry in fields. Setting DialogResult in these handlers ends the dialog, and callers then read
' the results through the Get methods. Closing the form logs a silent error if no token was
' stored, then stops the listener.
Imports Dropbox.Api

Public NotInheritable Class DropboxLoginForm

#Region "Costruttore"


    ''' <summary>
    ''' Dichiara una nuova istanza della classe
    ''' </summary>
    Public Sub New(AuthorizationUri As Uri, AuthorizationState As String, RedirectUri As String)
        MyBase.New()

        Me.InitializeComponent()

        ' Every callback's state must equal this value exactly (ordinal or plain string equality)
        ' before any token from it is kept.
        mAuthorizationUri = AuthorizationUri
        mAuthorizationState = AuthorizationState
        mRedirectURI = RedirectUri

        ' The listener binds to the fixed mLocalHostURL prefixes, not to the caller's RedirectUri,
        ' so redirects reach ProcessHTTPRequest only when they target one of those prefixes.
        ' Starting it here, before Load opens the browser, means it is already listening when the
        ' redirect arrives.
        mHTTP_Listener = New HttpRequestServer(mLocalHostURL, AddressOf ProcessHTTPRequest)
        mHTTP_Listener.StartListening()


    End Sub

#End Region

#Region "Proprietà"

    Private mAuthorizationUri As Uri = Nothing
    Private mAuthorizationState As String = String.Empty
    Private mAccessToken As String
    Private mAccountId As String
    Private mVerificationLog As String = String.Empty
    Private mNavigationLog As String = String.Empty
    ''' <summary>
    ''' Starts True and is cleared only where a token is stored; FormClosing reads it to decide
    ''' whether to log a missing-token error.
    ''' </summary>
    Private mIsAccessTokenMissing As Boolean = True
    Private mRefreshToken As String = String.Empty
    ''' <summary>
    ''' The default is always replaced by the constructor argument; this value is the one sent with
    ''' the code exchange.
    ''' </summary>
    Private mRedirectURI As String = "http://localhost:8000/"
    Private mHTTP_Listener As HttpRequestServer = Nothing
    ''' <summary>
    ''' Prefixes handed to the listener; these decide which incoming requests reach
    ''' ProcessHTTPRequest.
    ''' </summary>
    Private mLocalHostURL As String() = {"http://localhost:8000/"}
    ''' <summary>
    ''' Counts state mismatches on the cookie path and is never reset. Mismatches seen at 0, 1, 2
    ''' and 3 raise it to 4 and ask the user to retry; the fifth mismatch cancels the dialog.
    ''' </summary>
    Private mCounter As Integer = 0
    ''' <summary>
    ''' Nullable, and stays Nothing until a token response supplies a value.
    ''' </summary>
    Private mExpiresAt As Date?

#End Region

#Region "Metodi"

#Disable Warning IDE1006 ' Convenzioni di denominazione
    Private Sub DropboxLoginForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
#Enable Warning IDE1006 ' Convenzioni di denominazione

        ' Passing the URI string to Process.Start opens it with the system's default handler for
        ' web addresses.
        System.Diagnostics.Process.Start(mAuthorizationUri.ToString)

    End Sub

    ''' <summary>
    ''' Returns the HTML the listener sends back to the browser and, as a side effect, may fill the
    ''' token fields and set DialogResult.
    ''' </summary>
    Private Function ProcessHTTPRequest(request As Net.HttpListenerRequest) As String

        Dim callbackCode As String = request.QueryString.Get("code")

        ' The code-exchange path runs only for a non-blank code with a matching state. In every
        ' other case, including a failed exchange, control falls through to the cookie checks
        ' below.
        If Not String.IsNullOrWhiteSpace(callbackCode) Then

            Dim CallbackState As String = request.QueryString.Get("state")

            If String.Equals(CallbackState, mAuthorizationState, StringComparison.Ordinal) Then

                Try

                    ' .Result blocks this handler until the exchange completes, and any failure
                    ' surfaces here as an exception caught below.
                    Dim response As OAuth2Response = DropboxOAuth2Helper.ProcessCodeFlowAsync(callbackCode, DropboxLoginForm2.GetAppKey(), Startup.GetProductName(), mRedirectURI, Nothing, Nothing).Result

                    mAccessToken = response.AccessToken
                    mRefreshToken = response.RefreshToken
                    mAccountId = response.Uid
                    mExpiresAt = response.ExpiresAt
                    mIsAccessTokenMissing = False
                    ' Setting DialogResult on the modal form is what makes it close, with OK as
                    ' the outcome.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK

                    Return GetSuccessHtml()

                Catch ex As Exception

                    ' The failure is only logged silently; the browser's reply is then chosen by
                    ' the cookie checks that follow.
                    Dim errorHandler As New synoTro.clsErrorHandler(FaildRetriveTokenMessageConst, ex, GenericTitleMessageConst)
                    errorHandler.handleErrorSilently()

                    If Debugger.IsAttached Then Debugger.Break()

                End Try

            End If

        End If

        ' if cookies are present the authorization was already performed and it is managed by a different block
        If request.Cookies.Count = 0 Then

            ' A request with no cookies, such as a failed exchange or a request without a code,
            ' gets the retry page and leaves DialogResult unchanged.
            ProcessHTTPRequest = GetMustReopenHtml()

        Else

            Dim cookie As Net.Cookie
            ' The cookies are only written to debug output and affect nothing else.
            For Each cookie In request.Cookies

                Debug.Print(cookie.ToString())

            Next

            If request.Cookies("access_token") Is Nothing Then

                ' this is the case that the user closes the browser before completind the authentication process
                ProcessHTTPRequest = GetMustReopenHtml()

            Else

                Dim cookieAccessToken As String = request.Cookies("access_token").Value

                ' The access_token and the request's state are appended as a fragment, so the URL
                ' can be read by the same parser used for fragment replies.
                Dim tokenResult = DropboxOAuth2Helper.ParseTokenFragment(New Uri(request.Url.ToString() & "#access_token=" & cookieAccessToken & "&state=" & request.QueryString.Get("state")))

                ' A mismatch either asks for another attempt or, once mCounter has reached 4, logs
                ' the state pair, cancels the dialog and returns the failure page.
                If tokenResult.State <> mAuthorizationState Then

                    ' Bad state....
                    If mCounter >= 4 Then

                        Dim errorHandler As New synoTro.clsErrorHandler(tabMessageConst, Nothing, GenericTitleMessageConst) With {
                        .Log = String.Format(ErrorMessageConst, request.Url, vbCrLf)
                        }

                        errorHandler.Log += tokenResult.State & " is not equal to " & mAuthorizationState
                        errorHandler.Log += tokenResult.ToString

                        errorHandler.handleError(True)

                        Me.DialogResult = Windows.Forms.DialogResult.Cancel

                        ProcessHTTPRequest = GetFailedHtml()

                    Else

                        mCounter += 1

                        ProcessHTTPRequest = GetMustReopenHtml()

                    End If


                Else

                    ' Same fields as the code-exchange path, so callers read both outcomes the
                    ' same way.
                    mAccessToken = tokenResult.AccessToken
                    mRefreshToken = tokenResult.RefreshToken
                    mAccountId = tokenResult.Uid
                    mExpiresAt = tokenResult.ExpiresAt
                    mIsAccessTokenMissing = False
                    Me.DialogResult = Windows.Forms.DialogResult.OK

                    ProcessHTTPRequest = GetSuccessHtml()

                End If

            End If

        End If

    End Function

    Private Function GetFailedHtml() As String

        ' Every page is built in the same order: HTMLResponse opens the document and the dialog
        ' div, the specific heading and paragraph follow, and HTMLMessages closes the div, body
        ' and html. Swapping these parts would produce broken markup.
        Dim htmlResponseValidate As New Text.StringBuilder(HTMLResponse)

        htmlResponseValidate.AppendLine()
        htmlResponseValidate.AppendLine("<h1>Autorizzazione negata.</h1>")
        htmlResponseValidate.AppendLine("<p>Purtroppo pare che questa autorizzazione sia fallita se riscontri questo in maniera ripetuta servizio potrai contattare l'assistenza per sistemare il problema.</p>")
        htmlResponseValidate.AppendLine(HTMLMessages)

        Return htmlResponseValidate.ToString

    End Function
    Private Function GetSuccessHtml() As String

        Dim htmlResponseValidate As New Text.StringBuilder(HTMLResponse)

        htmlResponseValidate.AppendLine()
        htmlResponseValidate.AppendLine("<h1>Autenticazione complete!</h1>")
        htmlResponseValidate.AppendLine("<p> Hai fornito il token al client e ora puoi iniziare a chiamare l'API. </p>")
        htmlResponseValidate.AppendLine(HTMLMessages)


        Return htmlResponseValidate.ToString

    End Function

    Private Function GetMustReopenHtml() As String

        Dim htmlResponseValidate As New Text.StringBuilder(HTMLResponse)

        htmlResponseValidate.AppendLine()
        htmlResponseValidate.AppendLine("<h1>Devi riautorizzare</h1>")
        htmlResponseValidate.AppendLine("<p> Devi riautorizzare a causa di un errore nell'autorizzazione  </p>")
        htmlResponseValidate.AppendLine("<p> Chiudi il browser e procedi con l'autorizzazione dell'app sul client  </p>")
        htmlResponseValidate.AppendLine(HTMLMessages)


        Return htmlResponseValidate.ToString


    End Function

#Disable Warning IDE1006 ' Convenzioni di denominazione
    ''' <summary>
    ''' Runs on every close, whatever the DialogResult. It logs silently when no token was stored,
    ''' and only afterwards stops the listener.
    ''' </summary>
    Private Sub DropboxLoginForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
#Enable Warning IDE1006 ' Convenzioni di denominazione

        If mIsAccessTokenMissing Then

            Dim errorHandler As New synoTro.clsErrorHandler(tabMessageConst, Nothing) With {
                            .Log = String.Format(NoAccessTokenErrorMessageConst, vbCrLf, mVerificationLog, mNavigationLog)
                                    }

            errorHandler.handleErrorSilently()

        End If

        Try

            ' Errors from stopping the listener are discarded so that they cannot interrupt
            ' closing.
            mHTTP_Listener.StopListening()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Handles navigation in an embedded browser. Every URL is appended to mVerificationLog, and
    ''' only URLs starting with mRedirectURI (case ignored) are parsed for a token fragment. This
    ''' path stores only the access token and account id, not the refresh token or expiry.
    ''' </summary>
    Private Sub WebBrowser_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs)

        mVerificationLog &= e.Url.ToString & vbCrLf

        If Not e.Url.ToString.StartsWith(mRedirectURI, StringComparison.OrdinalIgnoreCase) Then

            mVerificationLog &= "Browser Navigating: " & e.Url.ToString()

            Exit Sub

        End If


        Try

            mVerificationLog &= "Browser Navigating: " & e.Url.ToString()

            Dim tokenResult = DropboxOAuth2Helper.ParseTokenFragment(e.Url)

            ' On a state mismatch the error is shown, the redirect page is not loaded, and the
            ' dialog is cancelled without storing anything.
            If tokenResult.State <> mAuthorizationState Then

                Dim errorHandler As New synoTro.clsErrorHandler(tabMessageConst, Nothing, GenericTitleMessageConst) With {
                            .Log = HTMLAuthorizationFail & e.Url.ToString & vbCrLf
                        }

                errorHandler.Log &= tokenResult.ToString

                errorHandler.handleError(True)

                e.Cancel = True
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

                Exit Sub

            End If

            mAccessToken = tokenResult.AccessToken
            mAccountId = tokenResult.Uid

            ' Cancelling keeps the browser from loading the redirect address after its fragment
            ' has been read.
            e.Cancel = True
            mIsAccessTokenMissing = False
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception

            ' Any parse failure clears both values and ends the dialog with Abort rather than
            ' Cancel.
            Dim errorHandler As New synoTro.clsErrorHandler(FaildRetriveTokenMessageConst, ex, GenericTitleMessageConst)

            errorHandler.handleError(True)

            mAccessToken = String.Empty
            mAccountId = String.Empty

            e.Cancel = True
            Me.DialogResult = Windows.Forms.DialogResult.Abort

        End Try

    End Sub

    Public Function GetAccessToken() As String

        Return mAccessToken

    End Function

    Public Sub SetAccessToken(Value As String)

        mAccessToken = Value

    End Sub
    Public Function GetUserId() As String

        Return mAccountId

    End Function

    Public Sub SetUserId(Value As String)

        mAccountId = Value

    End Sub

    Public Function GetRefreshToken() As String

        Return mRefreshToken

    End Function

    Public Function GetExpiresAt() As Date?
        Return mExpiresAt
    End Function
    ''' <summary>
    ''' Mirrors WebBrowser_Navigating for the completed navigation, but logs to mNavigationLog and
    ''' cannot cancel loading. It too stores only the access token and account id.
    ''' </summary>
    Private Sub WebBrowser_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs)

        mNavigationLog &= e.Url.ToString & vbCrLf

        If Not e.Url.ToString.StartsWith(mRedirectURI, StringComparison.OrdinalIgnoreCase) Then

            mNavigationLog &= "Browser Navigating: " & e.Url.ToString()

            Exit Sub

        End If

        Try

            mNavigationLog &= "Browser Navigating: " & e.Url.ToString()

            Dim tokenResult = DropboxOAuth2Helper.ParseTokenFragment(e.Url)

            If tokenResult.State <> mAuthorizationState Then

                Dim errorHandler As New synoTro.clsErrorHandler(tabMessageConst, Nothing, GenericTitleMessageConst) With {
                        .Log = String.Format(ErrorMessageConst, e.Url, vbCrLf)
                    }

                errorHandler.Log &= tokenResult.ToString

                errorHandler.handleError(True)

                ' No token is stored here, so mIsAccessTokenMissing stays True and FormClosing
                ' will also log the missing token.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Sub

            End If

            mAccessToken = tokenResult.AccessToken
            mAccountId = tokenResult.Uid

            mIsAccessTokenMissing = False
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception

            Dim errorHandler As New synoTro.clsErrorHandler(FaildRetriveTokenMessageConst, ex, GenericTitleMessageConst)

            errorHandler.handleError(True)

            mAccessToken = String.Empty
            mAccountId = String.Empty

            Me.DialogResult = Windows.Forms.DialogResult.Abort

        End Try
    End Sub
#End Region

    Private Sub ConnectionsCheckTimer_Tick(sender As Object, e As EventArgs) Handles ConnectionsCheckTimer.Tick
        ' Ends the dialog with OK on the first tick, whether or not a token arrived, so callers
        ' must still check the returned token.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

#Region "Oggetti Riservati"

    Private Const tabMessageConst As String = "Errore"
    Private Const ErrorMessageConst As String = "Errore: {0}"
    Private Const GenericTitleMessageConst As String = "Autorizzazione Dropbox"
    ''' <summary>
    ''' {0} is the line break, {1} the verification log and {2} the navigation log, as filled in
    ''' FormClosing.
    ''' </summary>
    Private Const NoAccessTokenErrorMessageConst As String = "Errore: Access Token mancante {0}Verifier: {1} {0}Navigator {2}"
    Private Const HTMLAuthorizationFail As String = "Browser Navigato - ATTENZIONE: Riautorizzazione dell'App - Aneddoto: {0}"
    Private Const FaildRetriveTokenMessageConst As String = "Impossibile recuperare il token di accesso"

    ''' <summary>
    ''' Opening half of every reply page; it leaves the dialog div, body and html open for
    ''' HTMLMessages to close.
    ''' </summary>
    Private Const HTMLResponse As String = "
        <!DOCTYPE html>
        <html lang=""en"">
        <head>
            <meta charset=""utf-8"">
            <title>
            Dropbox L2C Aut.
            </title>

            <style type=""text/css"">
    /* Vertically centers the content */
        html, body {
            height: 100%;
            display: table;
            margin: auto;
        }

        .dialog {

            display: table-cell;
            vertical-align: middle;

        }
        h1  {
          width: 100%;
          text-align: center;
          border-bottom: 1px solid #000;
          line-height: 0.1em;
          margin: 10px 0 20px;
        } 

        h1 span { 
           background:#7e909d; 
           padding:0 10px;
           color: #D6DBDF;
        }

    </style>

    </head>

    <body>
        <div class=""dialog"" role=""main"">

    "
    ''' <summary>
    ''' Closing half of every reply page, appended after the page-specific heading and text.
    ''' </summary>
    Private Const HTMLMessages As String = "    
     <p> Questa pagina può essere chiusa senza pericolo </p>
        </div>
    </body>
    </html>    
    "

#End Region

End Class
