Imports System.IO
Imports Ionic.Zip

Public Class BackupTests

    ''' <summary>
    ''' Counts the log table's rows through a new session on the default data layer; Sync polls this
    ''' count to learn how many runs have finished.
    ''' </summary>
    Private Shared Function LogCount() As Integer
        Using session As New DevExpress.Xpo.Session()
            Return New DevExpress.Xpo.XPCollection(Of synoTro.nfbka_db.log)(session, Nothing).Count
        End Using
    End Function

    ''' <summary>
    ''' Sorts by path length and then by path, so the shorter archive name comes first; the first
    ''' test expects archives(0) to carry the resource-string name.
    ''' </summary>
    Private Shared Function Uploaded() As String()
        Return Directory.GetFiles(Sandbox.DropboxRoot).OrderBy(Function(f) f.Length).ThenBy(Function(f) f).ToArray()
    End Function

    ''' <summary>
    ''' The main window, its sync button pressed once a run, each run waited for by its log row.
    ''' </summary>
    Private Shared Sub Sync(ByVal runs As Integer)
        Dim answers As New List(Of Ui.Answer)
        For run As Integer = 1 To runs
            ' Run n waits for n-1 log rows, so each click comes only after the previous run has
            ' logged; with runs = 2, the first click waits for 0 rows and the second for 1.
            Dim logged As Integer = run - 1
            answers.Add(Ui.Window(Of BackupForm)(
                Sub(f)
                    While LogCount() < logged
                        Ui.Pump(100)
                    End While
                    f.SyncButton.PerformClick()
                End Sub))
        Next
        ' The last answer waits for every run's row, pumps messages for another half second, then
        ' closes the window so that Application.Run returns.
        answers.Add(Ui.Window(Of BackupForm)(
            Sub(f)
                While LogCount() < runs
                    Ui.Pump(100)
                End While
                Ui.Pump(500)
                f.Close()
            End Sub))
        MainWindowTests.ShowMainWindow(answers.ToArray())
    End Sub

    <Fact>
    Public Sub ManualBackupUploadsTheArchiveOfDatabaseLogsAndPdfsAndLogsTheRun()
        Sandbox.Install()
        ' The database is 4096 zero bytes; only its presence in the archive is checked here.
        ShopData.Create(New Byte(4095) {})
        ' Records the temp folders that exist before the runs, so the last assertion can show that
        ' the runs left none behind.
        Dim tempBefore As String() = Directory.GetDirectories(Path.GetTempPath())

        Sync(2)

        Dim archives As String() = Uploaded()
        Assert.Equal(2, archives.Length)
        Assert.Equal(StringResources.GetString(-393298686), Path.GetFileName(archives(0)))
        Using zip As ZipFile = ZipFile.Read(archives(0))
            ' Ordinal order gives the PDF folder, the two log folders and the database; the Z.LOG
            ' file that ShopData writes straight into the data subfolder must not appear.
            Assert.Equal({"-393309889/FATTURA1.PDF", "LOG_Cassa1/LCassa1.LOG", "LOG_Cassa2/LCassa2.LOG", "NegozioFacile2/" & AppEnvironment.GetDatabaseFileName()},
                         zip.EntryFileNames.OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
        End Using
        Assert.Equal(2, LogCount())
        Assert.Empty(Directory.GetDirectories(Path.GetTempPath()).Except(tempBefore))
    End Sub

    <Fact>
    Public Sub TheSameArchiverSavesAgainWithAFreshCopyOfTheDatabase()
        Sandbox.Install()
        ShopData.Create(New Byte(4095) {})
        Dim archiver As New BackupArchiver()
        For run As Integer = 1 To 2
            ' Each pass saves, reads and then deletes the archive's folder, so the second save
            ' must rebuild everything without the first pass's folder.
            archiver.SaveArchiveAsync().Wait()
            Using zip As ZipFile = ZipFile.Read(archiver.GetArchivePath())
                Assert.Contains("NegozioFacile2/" & AppEnvironment.GetDatabaseFileName(), zip.EntryFileNames)
            End Using
            Directory.Delete(Path.GetDirectoryName(archiver.GetArchivePath()), True)
        Next
    End Sub

    <Fact>
    Public Sub LargeUploadGoesInChunksWithATaskRowCompletedAtTheEnd()
        Sandbox.Install()
        ' 2 MiB of seeded random bytes hardly compress, so the archive stays large enough to be
        ' uploaded in chunks, and the seed makes the content repeatable.
        Dim database(2 * 1024 * 1024 - 1) As Byte
        Call New Random(7).NextBytes(database)
        ShopData.Create(database)

        Sync(1)

        Dim task As synoTro.nfbka_db.ongoingTasks
        Using session As New DevExpress.Xpo.Session()
            task = New DevExpress.Xpo.XPCollection(Of synoTro.nfbka_db.ongoingTasks)(session, Nothing).Single()
        End Using
        Assert.True(task.completed)
        Dim archive As String = Uploaded().Single()
        ' The chunk size is the archive length over 50, rounded up; for example, a 2,100,010-byte
        ' archive gives 42,001. After the upload, nDone is expected to be 49.
        Assert.Equal(CInt(Math.Ceiling(New FileInfo(archive).Length / 50)), task.chunkSize)
        Assert.Equal(49, task.nDone)
        Using zip As ZipFile = ZipFile.Read(archive), copy As New MemoryStream()
            ' Extracting the database entry and comparing it byte for byte shows that the chunked
            ' upload kept the file whole.
            zip("NegozioFacile2/" & AppEnvironment.GetDatabaseFileName()).Extract(copy)
            Assert.Equal(database, copy.ToArray())
        End Using
    End Sub

End Class
