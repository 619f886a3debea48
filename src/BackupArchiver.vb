' Collects the database, the log files and the PDFs into a list of source paths paired with
' folders inside the archive, then writes them into one UTF-8, best-compression zip in a fresh
' temporary folder. SaveArchiveAsync drives the work: it builds the list through CreaFilesBCK,
' whose database step creates the working folder and sets the failure flag that the later steps
' and the save check. The zip is written on a background task, and its save progress is turned
' into percent values raised through ProgressChanged. After the save, the database copy and its
' working folder are removed and the list is emptied, while archivePath keeps the finished zip's
' location for GetArchivePath.
Imports System.IO

''' <summary>
''' BackupFailed is set True only when the database copy fails. It then stops the log step and the
''' archive save.
''' </summary>
Public NotInheritable Class BackupArchiver

    ''' <summary>
    ''' Each entry pairs a source file with the folder it gets inside the zip; the list is Nothing
    ''' until the first save and is emptied after each save.
    ''' </summary>
    Private filesToBackup As List(Of File_Commessa)
    Private archivePath As String
    ''' <summary>
    ''' Random temporary folder that holds the database copy; it is replaced on every list build and
    ''' deleted after the save.
    ''' </summary>
    Private workingDirectory As String = String.Empty
    Private BackupFailed As Boolean

    Friend Event ProgressChanged As ProgressChangedHandler

    ''' <summary>
    ''' Handlers get a whole-number percent computed in zipSaveProgress, and they run on the thread
    ''' doing the zip, not on the caller's thread.
    ''' </summary>
    Friend Delegate Sub ProgressChangedHandler(ByVal percent As Integer)

    Friend Sub AddProgressHandler(ByVal handler As ProgressChangedHandler)
        AddHandler ProgressChanged, handler
    End Sub

    ''' <summary>
    ''' The database step must run first, because it sets workingDirectory and BackupFailed, which
    ''' the later steps rely on.
    ''' </summary>
    Private Sub CreaFilesBCK()
        BackupFailed = False
        filesToBackup = New List(Of File_Commessa)
        processCurrentDB()
        processLogs()
        processPDFs()
    End Sub

    Private Sub processCurrentDB()
        workingDirectory = CreateTempWorkingFolder()

        ' CreateTempWorkingFolder only returns a path, so the folder itself is created here before
        ' the copy needs it.
        If Not System.IO.Directory.Exists(workingDirectory) Then
            System.IO.Directory.CreateDirectory(workingDirectory)
        End If

        Try
            ' Only a copy that was made is added. The second argument becomes the folder inside the
            ' archive.
            If System.IO.File.Exists(AppEnvironment.GetDatabaseFilePath()) Then
                ' The archive reads this copy rather than the live database file, and the copy is
                ' deleted after the save.
                System.IO.File.Copy(AppEnvironment.GetDatabaseFilePath(), Path.Combine(workingDirectory, AppEnvironment.GetDatabaseFileName()))
                filesToBackup.Add(New File_Commessa(Path.Combine(workingDirectory, AppEnvironment.GetDatabaseFileName()), "NegozioFacile2"))
            End If
        Catch ex As Exception
            Dim errHandler As New clsErrorHandler("CreaFilesBCK.creaDBFolder", ex, StringResources.GetString(-393309769))
            errHandler.handleError(True)
            ' No archive is written after this, because SaveArchiveAsync returns when
            ' BackupFailed is True.
            BackupFailed = True
            Exit Sub

        End Try
    End Sub

    Private Sub processLogs()
        Dim logDirs As String()
        Dim logDir As IO.DirectoryInfo
        Dim targetFile As IO.FileInfo
        Dim files As IO.FileInfo()
        Dim fileIdx As Integer
        Dim dirIdx As Integer

        If BackupFailed Then Exit Sub
        If Not Directory.Exists(AppEnvironment.GetDataSubfolderPath()) Then Exit Sub
        ' Only the direct subfolders are scanned, one level deep, so log files lying in the data
        ' subfolder itself are not taken.
        logDirs = Directory.GetDirectories(AppEnvironment.GetDataSubfolderPath())


        For dirIdx = 0 To logDirs.Length - 1
            logDir = New IO.DirectoryInfo(logDirs(dirIdx))
            files = logDir.GetFiles("L*.LOG")
            For fileIdx = 0 To files.Length - 1
                targetFile = files(fileIdx)
                ' Each subfolder gets its own archive folder, so L01.LOG in a subfolder named 2 is
                ' stored as LOG_2/L01.LOG.
                filesToBackup.Add(New File_Commessa(targetFile.FullName, "LOG_" & logDir.Name))
            Next
        Next
    End Sub

    Private Sub processPDFs()
        If Not Directory.Exists(PrintFolders.GetBaseFolder()) Then Exit Sub
        Dim dti As New DirectoryInfo(PrintFolders.GetBaseFolder())
        Dim files = dti.GetFiles("*.PDF")
        For Each fi In files
            ' PDFs are taken from the print base folder but not from its subfolders, and all of
            ' them go under one archive folder named by a string resource.
            filesToBackup.Add(New File_Commessa(fi.FullName, StringResources.GetString(-393309889)))
        Next
    End Sub

    Private Shared Function CreateTempWorkingFolder() As String
        Dim folderName As String = Path.GetRandomFileName()
        ' GetRandomFileName gives an 8.3-style name, and dropping the extension leaves the
        ' eight-character part as the folder name.
        folderName = Path.GetFileNameWithoutExtension(folderName)
        Return Path.Combine(Path.GetTempPath(), folderName)
    End Function

    Private Shared Function CreateTempArchivePath() As String
        ' The zip gets its own random folder, separate from workingDirectory, so the cleanup after
        ' the save leaves it in place.
        Return Path.Combine(CreateTempWorkingFolder(), Path.GetRandomFileName())
    End Function

    Friend Async Function SaveArchiveAsync() As Task
        ' The file list is built when it is missing or empty. A save empties it, so each call
        ' builds it anew.
        If filesToBackup Is Nothing Then CreaFilesBCK()
        If filesToBackup.Count = 0 Then CreaFilesBCK()
        If BackupFailed Then Return

        ' A new path is chosen on every call, which replaces any value given through
        ' SetArchivePath.
        archivePath = CreateTempArchivePath()
        If Not Directory.Exists(Path.GetDirectoryName(archivePath)) Then
            Directory.CreateDirectory(Path.GetDirectoryName(archivePath))
            Application.DoEvents()
        End If

        Dim processedCount As Integer = 0
        ' The zip is built and saved on a pool thread; if AddFile or Save throws, the exception
        ' comes out at this Await and the cleanup and Clear below are skipped.
        Await Task.Factory.StartNew(Sub()
                                        Using zip1 As New Ionic.Zip.ZipFile
                                            ' A threshold of -1 turns off DotNetZip's parallel
                                            ' deflate, so each entry is compressed on this one
                                            ' thread.
                                            zip1.ParallelDeflateThreshold = -1
                                            ' Entry names are written in UTF-8 in every case,
                                            ' which keeps non-ASCII file and folder names intact.
                                            zip1.AlternateEncoding = System.Text.Encoding.UTF8
                                            zip1.AlternateEncodingUsage = Ionic.Zip.ZipOption.Always
                                            zip1.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression

                                            AddHandler zip1.SaveProgress, AddressOf zipSaveProgress
                                            For Each tmpF In filesToBackup
                                                processedCount += 1
                                                zip1.AddFile(tmpF.newFileName, tmpF.AppName)
                                            Next
                                            zip1.Save(archivePath)
                                        End Using
                                    End Sub)

        Try
            ' The copy is deleted first because Directory.Delete without recursion removes only an
            ' empty folder; any failure here is ignored.
            File.Delete(Path.Combine(workingDirectory, AppEnvironment.GetDatabaseFileName()))
            Directory.Delete(workingDirectory)
        Catch ex As Exception
        End Try
        filesToBackup.Clear()
    End Function

    Private Sub zipSaveProgress(ByVal sender As Object, ByVal e As Ionic.Zip.SaveProgressEventArgs)
        If e.EventType = Ionic.Zip.ZipProgressEventType.Saving_EntryBytesRead Then

            ' The 1D makes the arithmetic Decimal so the fraction is not lost; with 50 of 200
            ' bytes done, 1/200 × 50 × 100 = 25, which CInt returns as 25.
            Dim progress As Integer = CInt(1D / e.TotalBytesToTransfer * e.BytesTransferred * 100L)

            RaiseEvent ProgressChanged(progress)

        End If

    End Sub

    ''' <summary>
    ''' The path is set at the start of each save, so it names a complete zip only once
    ''' SaveArchiveAsync has finished.
    ''' </summary>
    Friend Function GetArchivePath() As String
        Return archivePath
    End Function

    Friend Sub SetArchivePath(ByVal value As String)
        archivePath = value
    End Sub
End Class
