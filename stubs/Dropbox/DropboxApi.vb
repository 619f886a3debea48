' Stand-in for the Dropbox.Api package, written for this project from its callers. Dropbox can't
' be had here: uploads land under the local folder named by the environment variable
' DROPBOX_STANDIN_ROOT (default: a folder in the temp path), and the OAuth helper approves at once.
Imports System.IO

Namespace Dropbox.Api

    Public Class DropboxClient
        Implements IDisposable

        Public ReadOnly Property Files As Dropbox.Api.Files.FilesUserRoutes

        ''' <summary>
        ''' The token, app key and secret are ignored here, while the real client sends the token
        ''' with every call, so a bad token never fails in this stub.
        ''' </summary>
        Public Sub New(ByVal oauth2AccessToken As String, ByVal appKey As String, ByVal appSecret As String)
            Files = New Dropbox.Api.Files.FilesUserRoutes()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ApiException(Of TError)
        Inherits Exception

        Public ReadOnly Property ErrorResponse As TError

        Public Sub New(ByVal errorResponse As TError)
            MyBase.New(errorResponse.ToString())
            Me.ErrorResponse = errorResponse
        End Sub
    End Class

    Public Enum OAuthResponseType
        Token
        Code
    End Enum

    Public Enum TokenAccessType
        Legacy
        Online
        Offline
    End Enum

    Public Class OAuth2Response
        Public Property AccessToken As String
        Public Property RefreshToken As String
        Public Property Uid As String
        Public Property State As String
        Public Property ExpiresAt As Date?

        Public Overrides Function ToString() As String
            Return "uid=" & Uid & " state=" & State
        End Function
    End Class

    Public NotInheritable Class DropboxOAuth2Helper

        ''' <summary>
        ''' The codes given out and the redirect address each was given for.
        ''' </summary>
        Private Shared ReadOnly issuedCodes As New Dictionary(Of String, String)

        ''' <summary>
        ''' The user approves at once: the address is the redirect address with a new code and the
        ''' state, as the browser would be sent there. It is also written to standard output, for
        ''' opening it where no browser can be started.
        ''' </summary>
        Public Shared Function GetAuthorizeUri(ByVal responseType As OAuthResponseType, ByVal clientId As String, ByVal redirectUri As String, Optional ByVal state As String = Nothing, Optional ByVal tokenAccessType As TokenAccessType = TokenAccessType.Legacy) As Uri
            ' The responseType, clientId and tokenAccessType arguments are ignored, and a code is
            ' issued even for the Token type. The real helper builds the address of Dropbox's
            ' authorize page from all of them.
            Dim code As String = Guid.NewGuid().ToString("N")
            SyncLock issuedCodes
                issuedCodes(code) = redirectUri
            End SyncLock
            Dim address As New Uri(redirectUri & "?code=" & code & "&state=" & Uri.EscapeDataString(If(state, String.Empty)))
            Console.WriteLine("Dropbox stand-in: authorize at " & address.AbsoluteUri)
            Return address
        End Function

        ''' <summary>
        ''' Only a code given by GetAuthorizeUri for the same redirect address is exchanged, once.
        ''' </summary>
        Public Shared Function ProcessCodeFlowAsync(ByVal code As String, ByVal appKey As String, ByVal appSecret As String, ByVal redirectUri As String, ByVal client As Net.Http.HttpClient, ByVal codeVerifier As String) As Task(Of OAuth2Response)
            ' The appKey, appSecret, client and codeVerifier arguments are ignored and no request
            ' is sent. RefreshToken stays unset even where the real token endpoint gives one for
            ' offline access.
            Return Task.Run(Function()
                                SyncLock issuedCodes
                                    Dim issuedFor As String = Nothing
                                    If Not issuedCodes.TryGetValue(code, issuedFor) OrElse issuedFor <> redirectUri Then
                                        Throw New InvalidOperationException("invalid_grant: the code is not valid for this redirect address")
                                    End If
                                    issuedCodes.Remove(code)
                                End SyncLock
                                Return New OAuth2Response With {
                                    .AccessToken = Guid.NewGuid().ToString("N"),
                                    .Uid = "dbid:" & Guid.NewGuid().ToString("N").Substring(0, 16),
                                    .ExpiresAt = DateTime.Now.AddHours(4)}
                            End Function)
        End Function

        ''' <summary>
        ''' Reads access_token, state, uid and expires_in from the address's fragment.
        ''' </summary>
        Public Shared Function ParseTokenFragment(ByVal redirectedUri As Uri) As OAuth2Response
            Dim values As New Dictionary(Of String, String)
            For Each part As String In redirectedUri.Fragment.TrimStart("#"c).Split("&"c)
                Dim pair As String() = part.Split(New Char() {"="c}, 2)
                If pair.Length = 2 Then values(pair(0)) = Uri.UnescapeDataString(pair(1))
            Next
            If Not values.ContainsKey("access_token") Then Throw New ArgumentException("The address has no access_token.")
            Dim response As New OAuth2Response With {.AccessToken = values("access_token")}
            If values.ContainsKey("state") Then response.State = values("state")
            If values.ContainsKey("uid") Then response.Uid = values("uid")
            If values.ContainsKey("expires_in") Then response.ExpiresAt = DateTime.Now.AddSeconds(CDbl(values("expires_in")))
            Return response
        End Function

    End Class

End Namespace

Namespace Dropbox.Api.Files

    Public Class WriteMode
        Public Class Add
            Inherits WriteMode
            Public Shared ReadOnly Instance As New Add()
        End Class
    End Class

    Public Class FileMetadata
        Public Property PathDisplay As String
        Public Property Size As ULong
    End Class

    Public Class UploadSessionStartResult
        Public Property SessionId As String
    End Class

    Public Class UploadSessionCursor
        Public ReadOnly Property SessionId As String
        Public ReadOnly Property Offset As ULong

        Public Sub New(ByVal sessionId As String, ByVal offset As ULong)
            Me.SessionId = sessionId
            Me.Offset = offset
        End Sub
    End Class

    Public Class CommitInfo
        Public ReadOnly Property Path As String
        Public ReadOnly Property Mode As WriteMode
        Public ReadOnly Property Autorename As Boolean

        Public Sub New(ByVal path As String, Optional ByVal mode As WriteMode = Nothing, Optional ByVal autorename As Boolean = False, Optional ByVal clientModified As Date? = Nothing, Optional ByVal mute As Boolean = False, Optional ByVal propertyGroups As Object = Nothing, Optional ByVal strictConflict As Boolean = False)
            ' The clientModified, mute, propertyGroups and strictConflict arguments are dropped,
            ' so no later call sees them.
            Me.Path = path
            Me.Mode = If(mode, WriteMode.Add.Instance)
            Me.Autorename = autorename
        End Sub
    End Class

    Public Class UploadSessionOffsetError
        Public Property CorrectOffset As ULong
    End Class

    Public Class UploadSessionLookupError
        Public Class IncorrectOffset
            Inherits UploadSessionLookupError
            Public Property Value As UploadSessionOffsetError
        End Class

        Public ReadOnly Property AsIncorrectOffset As IncorrectOffset
            Get
                Return TryCast(Me, IncorrectOffset)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "incorrect_offset"
        End Function
    End Class

    Public Class FilesUserRoutes

        Private Shared Function RootFolder() As String
            Dim root As String = Environment.GetEnvironmentVariable("DROPBOX_STANDIN_ROOT")
            If String.IsNullOrWhiteSpace(root) Then root = Path.Combine(Path.GetTempPath(), "dropbox-standin")
            Return root
        End Function

        ''' <summary>
        ''' Add mode with autorename keeps an existing file and gives the new one the next free
        ''' name, "name (1).ext" and so on; without autorename a name in use is a conflict.
        ''' </summary>
        Private Shared Function Store(ByVal remotePath As String, ByVal autorename As Boolean, ByVal content As Stream) As FileMetadata
            Dim target As String = Path.Combine(RootFolder(), remotePath.TrimStart("/"c))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            Dim n As Integer = 0
            Dim candidate As String = target
            While File.Exists(candidate)
                If Not autorename Then Throw New IOException("path/conflict/file: " & remotePath)
                n += 1
                candidate = Path.Combine(Path.GetDirectoryName(target), Path.GetFileNameWithoutExtension(target) & " (" & n & ")" & Path.GetExtension(target))
            End While
            Using output As FileStream = File.Create(candidate)
                content.CopyTo(output)
            End Using
            Return New FileMetadata With {.PathDisplay = "/" & candidate.Substring(RootFolder().Length).TrimStart(Path.DirectorySeparatorChar), .Size = CULng(New FileInfo(candidate).Length)}
        End Function

        Public Function UploadAsync(ByVal path As String, ByVal mode As WriteMode, ByVal autorename As Boolean, ByVal clientModified As Date?, ByVal mute As Boolean, ByVal propertyGroups As Object, ByVal strictConflict As Boolean, ByVal contentHash As String, ByVal body As Stream) As Task(Of FileMetadata)
            ' The mode, clientModified, strictConflict and contentHash arguments are ignored, so
            ' every mode only adds. Without autorename, a taken name raises IOException instead of
            ' the real client's ApiException of UploadError.
            Return Task.Run(Function() Store(path, autorename, body))
        End Function

        ''' <summary>
        ''' The bytes of an open upload session wait in a file of their own, as on the server, and
        ''' land at the remote path only at finish.
        ''' </summary>
        Private Shared Function SessionFile(ByVal sessionId As String) As String
            Return Path.Combine(RootFolder(), ".upload-sessions", sessionId)
        End Function

        Public Function UploadSessionStartAsync(ByVal close As Boolean, ByVal sessionType As Object, ByVal contentHash As String, ByVal body As Stream) As Task(Of UploadSessionStartResult)
            ' The close and sessionType arguments are ignored, so a session started closed still
            ' takes appends here, which the real service refuses.
            Return Task.Run(Function()
                                Dim id As String = Guid.NewGuid().ToString("N")
                                Directory.CreateDirectory(Path.GetDirectoryName(SessionFile(id)))
                                Using output As FileStream = File.Create(SessionFile(id))
                                    body.CopyTo(output)
                                End Using
                                Return New UploadSessionStartResult With {.SessionId = id}
                            End Function)
        End Function

        ''' <summary>
        ''' An offset other than the bytes received so far is answered with the correct offset.
        ''' </summary>
        Private Shared Sub Append(ByVal cursor As UploadSessionCursor, ByVal body As Stream)
            ' An unknown session gives InvalidOperationException here, where the real client
            ' throws an ApiException carrying a not_found lookup error.
            If Not File.Exists(SessionFile(cursor.SessionId)) Then Throw New InvalidOperationException("not_found: upload session " & cursor.SessionId)
            Using output As FileStream = File.Open(SessionFile(cursor.SessionId), FileMode.Append)
                If CULng(output.Length) <> cursor.Offset Then
                    Throw New ApiException(Of UploadSessionLookupError)(New UploadSessionLookupError.IncorrectOffset With {.Value = New UploadSessionOffsetError With {.CorrectOffset = CULng(output.Length)}})
                End If
                body.CopyTo(output)
            End Using
        End Sub

        Public Function UploadSessionAppendV2Async(ByVal cursor As UploadSessionCursor, ByVal close As Boolean, ByVal contentHash As String, ByVal body As Stream) As Task
            Return Task.Run(Sub() Append(cursor, body))
        End Function

        Public Function UploadSessionFinishAsync(ByVal cursor As UploadSessionCursor, ByVal commit As CommitInfo, ByVal contentHash As String, ByVal body As Stream) As Task(Of FileMetadata)
            ' Only commit.Path and commit.Autorename count here, and the commit's mode is never
            ' checked.
            Return Task.Run(Function()
                                Append(cursor, body)
                                Dim metadata As FileMetadata
                                Using content As FileStream = File.OpenRead(SessionFile(cursor.SessionId))
                                    metadata = Store(commit.Path, commit.Autorename, content)
                                End Using
                                File.Delete(SessionFile(cursor.SessionId))
                                Return metadata
                            End Function)
        End Function

    End Class

End Namespace
