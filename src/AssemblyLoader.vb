' Loads assemblies embedded as manifest resources and keeps the managed ones in a shared
' dictionary keyed by full name. LoadEmbeddedAssembly first tries loading straight from the
' resource bytes. Only when that fails does it write the bytes to the temp folder, reusing an
' existing file whose SHA-1 hash matches, then load from disk, falling back to native LoadLibrary.
' ExtractResourceToTemp uses the same temp-file step without loading, and GetLoadedAssembly reads
' the dictionary.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Public NotInheritable Class AssemblyLoader

    <DllImport("kernel32.dll", EntryPoint:="LoadLibrary")>
    Private Shared Function LoadLibrary(fileName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Created on the first LoadEmbeddedAssembly call; until then GetLoadedAssembly treats it as
    ''' empty.
    ''' </summary>
    Private Shared loadedAssemblies As Dictionary(Of String, Assembly) = Nothing

    Public Shared Sub LoadEmbeddedAssembly(resourceName As String, fileName As String)
        If loadedAssemblies Is Nothing Then
            loadedAssemblies = New Dictionary(Of String, Assembly)()
        End If
        Dim loaded As Assembly = Nothing
        Dim executing As Assembly = Assembly.GetExecutingAssembly()
        Dim tempFile As String
        Dim buffer As Byte() = Nothing
        Using stream As Stream = executing.GetManifestResourceStream(resourceName)
            If stream Is Nothing Then
                Throw New Exception(resourceName & StringResources.GetString(-393310725))
            End If
            buffer = New Byte(CInt(stream.Length) - 1) {}
            stream.Read(buffer, 0, CInt(stream.Length))
            ' A successful in-memory load returns here, so the temp-file path below runs only when
            ' Load or Add throws. Add throws for a FullName already recorded, so a repeated call
            ' also takes the file path.
            Try
                loaded = Assembly.Load(buffer)
                loadedAssemblies.Add(loaded.FullName, loaded)
                Return
            Catch ex As Exception
            End Try
        End Using
        Dim fileIsCurrent As Boolean = False
        tempFile = String.Empty
        ' Both hashes go through the same hex conversion and removal of the same resource
        ' substring, so equal content gives equal strings. A matching file is kept, so it is not
        ' rewritten on every run.
        Using sha1 As New SHA1CryptoServiceProvider()
            Dim resourceHash As String = BitConverter.ToString(sha1.ComputeHash(buffer)).Replace(StringResources.GetString(-393310770), String.Empty)
            tempFile = Path.GetTempPath() & fileName
            If File.Exists(tempFile) Then
                Dim existing As Byte() = File.ReadAllBytes(tempFile)
                Dim fileHash As String = BitConverter.ToString(sha1.ComputeHash(existing)).Replace(StringResources.GetString(-393310770), String.Empty)
                If resourceHash = fileHash Then
                    fileIsCurrent = True
                Else
                    fileIsCurrent = False
                End If
            Else
                fileIsCurrent = False
            End If
        End Using
        If Not fileIsCurrent Then
            File.WriteAllBytes(tempFile, buffer)
        End If
        ' If LoadFile or Add throws, the file goes to LoadLibrary instead. Its returned handle is
        ' discarded, and nothing is recorded in the dictionary.
        Try
            loaded = Assembly.LoadFile(tempFile)
            loadedAssemblies.Add(loaded.FullName, loaded)
        Catch ex As Exception
            LoadLibrary(tempFile)
        End Try
    End Sub

    ''' <summary>
    ''' Reads and hash-checks the resource like LoadEmbeddedAssembly but returns the temp path
    ''' without loading it. The file is written only when it is missing or its hash differs.
    ''' </summary>
    Friend Shared Function ExtractResourceToTemp(resourceName As String, fileName As String) As String
        Dim executing As Assembly = Assembly.GetExecutingAssembly()
        Dim tempFile As String
        Dim buffer As Byte() = Nothing
        Using stream As Stream = executing.GetManifestResourceStream(resourceName)
            If stream Is Nothing Then
                Throw New Exception(resourceName & StringResources.GetString(-393310725))
            End If
            buffer = New Byte(CInt(stream.Length) - 1) {}
            stream.Read(buffer, 0, CInt(stream.Length))
        End Using
        tempFile = String.Empty
        Using sha1 As New SHA1CryptoServiceProvider()
            Dim resourceHash As String = BitConverter.ToString(sha1.ComputeHash(buffer)).Replace(StringResources.GetString(-393310770), String.Empty)
            tempFile = Path.GetTempPath() & fileName
            If File.Exists(tempFile) Then
                Dim existing As Byte() = File.ReadAllBytes(tempFile)
                Dim fileHash As String = BitConverter.ToString(sha1.ComputeHash(existing)).Replace(StringResources.GetString(-393310770), String.Empty)
                If resourceHash = fileHash Then
                    Return tempFile
                End If
            End If
            File.WriteAllBytes(tempFile, buffer)
            Return tempFile
        End Using
    End Function

    ''' <summary>
    ''' Matches the key exactly against the recorded FullName. Returns Nothing when nothing has been
    ''' loaded or the name is unknown.
    ''' </summary>
    Public Shared Function GetLoadedAssembly(fullName As String) As Assembly
        If loadedAssemblies Is Nothing OrElse loadedAssemblies.Count = 0 Then
            Return Nothing
        ElseIf loadedAssemblies.ContainsKey(fullName) Then
            Return loadedAssemblies(fullName)
        Else
            Return Nothing
        End If
    End Function

End Class
