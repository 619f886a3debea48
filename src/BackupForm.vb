' Builds a backup archive, uploads it to Dropbox and records each result in a log table shown on
' the form. Files up to 512000 bytes go up in one call. Larger files go through a chunked upload
' session whose progress is saved in an ongoingTasks row, so ResumeTasks can continue the upload
' on the next load from the last confirmed chunk. Backups start from the sync button or from two
' one-shot threading timers set from stored start and end times. Those timer callbacks run off the
' UI thread, so every progress, status, alert and log-reload helper marshals itself back to the
' form before touching controls.
Imports System.IO
Imports DevExpress.XtraEditors

Public NotInheritable Class BackupForm
    ''' <summary>
    ''' Captured in AlertControl_FormLoad so that CloseAlertForm can close it later; it stays
    ''' Nothing until an alert form has loaded.
    ''' </summary>
    Private alertForm As System.Windows.Forms.Form = Nothing

    ''' <summary>
    ''' Set by RunScheduledBackup to a resource prefix plus the trigger text of the run.
    ''' </summary>
    Private lastBackupInfo As String = String.Empty

    ''' <summary>
    ''' One-shot timer for the scheduled start run; PollTimer_Tick reads "both timers Nothing" as
    ''' "no schedule".
    ''' </summary>
    Private startTimer As System.Threading.Timer = Nothing

    ''' <summary>
    ''' One-shot timer for the scheduled end run; it is replaced or cleared in the same way as
    ''' startTimer.
    ''' </summary>
    Private endTimer As System.Threading.Timer = Nothing

    ''' <summary>
    ''' Auto-start setup comes first and any failure in it is reported silently, so the
    ''' connection-state branch below always runs and decides which controls stay usable.
    ''' </summary>
    Private Sub BackupForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Without a user id, manual sync is disabled.
        If String.IsNullOrWhiteSpace(Startup.GetUserId()) Then
            Me.SyncButton.Enabled = False
        End If
        Dim state As AppState.ConnectionState

        Try
            InitAutoStart()
        Catch ex As Exception
            Dim handler As New synoTro.clsErrorHandler(StringResources.GetString(-393300331), ex)
            handler.handleErrorSilently()

        End Try

        ' Kept hidden until SetProgressMax first makes it visible.
        Me.ProgressGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        state = AppState.su()
        ' Interrupted uploads are resumed before the schedule is loaded. ResumeTasks is an Async
        ' Sub, so Load does not wait for it to finish.
        If state = AppState.ConnectionState.Connected Then
            Me.ClockLabel.Text = String.Format(StringResources.GetString(-393300361), AppState.tf(), AppState.td())
            Me.ResumeTasks()
            Me.LoadSchedule()
            Me.TokenEdit.Text = Me.GetTokenText()
        ElseIf state = AppState.ConnectionState.Expired Then
            Me.ClockLabel.ForeColor = System.Drawing.Color.Red
            Me.ClockLabel.Text = String.Format(StringResources.GetString(-393300361), AppState.tf(), AppState.td())
            Me.TokenEdit.Text = Me.GetTokenText()
            Me.TokenEdit.Enabled = True
            XtraMessageBox.Show(StringResources.GetString(-393300403), StringResources.GetString(-393295393), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' A TopReturnedObjects of zero lifts the row limit, so Count covers every log row.
            ' With six or more rows, manual sync is disabled.
            Me.LogCollection.TopReturnedObjects = 0
            Me.LogCollection.Reload()
            Me.ShowAlert(StringResources.GetString(-393295434), StringResources.GetString(-393295497), ImageResources.qe(), False)
            If Me.LogCollection.Count > 5 Then
                Me.SyncButton.Enabled = False
                XtraMessageBox.Show(StringResources.GetString(-393295534), StringResources.GetString(-393295591), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Me.ClockLabel.Text = StringResources.GetString(-393295628)
            ' Both schedule editors stay disabled because LoadSchedule never runs in this branch.
            Me.StartTimeEdit.Enabled = False
            Me.EndTimeEdit.Enabled = False
            Me.TokenEdit.Text = StringResources.GetString(-393295641)
        End If
    End Sub

    ''' <summary>
    ''' Any exception from reading the token becomes an empty string, so Load can still fill
    ''' TokenEdit.
    ''' </summary>
    Private Function GetTokenText() As String
        Try
            Return AppState.tg()
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' For each task row matched by the resource filter, the upload continues only if its local
    ''' file still exists; rows whose files are gone are left untouched. Each task is awaited in
    ''' turn with a fresh client, and UploadChunkedAsync seeks to the saved position using the
    ''' stored gid.
    ''' </summary>
    Private Async Sub ResumeTasks()
        Dim pendingTasks As New DevExpress.Xpo.XPCollection(Of synoTro.nfbka_db.ongoingTasks)(Me.Session, DevExpress.Data.Filtering.CriteriaOperator.Parse(StringResources.GetString(-393298603)))
        If pendingTasks.Count > 0 Then
            For Each pendingTask As synoTro.nfbka_db.ongoingTasks In pendingTasks
                If File.Exists(pendingTask.localFile) Then
                    Using client As New Dropbox.Api.DropboxClient(Startup.GetAccessToken(), DropboxLoginForm2.GetAppKey(), Startup.GetProductName())
                        Using source = File.Open(pendingTask.localFile, FileMode.Open, FileAccess.Read)
                            Await UploadChunkedAsync(pendingTask.remoteFile, source, client, pendingTask.gid, pendingTask.chunkSize)
                        End Using
                    End Using
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The poll timer starts only once the form is visible; its first tick either selects the tasks
    ''' tab or minimizes the form.
    ''' </summary>
    Private Sub BackupForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Me.PollTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Manual pipeline: stop the poll timer, track archive progress on a 0–100 scale, save the
    ''' archive, upload it, then delete the archive and its folder. Upload errors are reported, and
    ''' cleanup runs afterwards either way.
    ''' </summary>
    Private Async Sub SyncButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SyncButton.Click
        Me.PollTimer.Enabled = False
        Me.SetProgressMax(100)
        Dim archiver As New BackupArchiver()
        archiver.AddProgressHandler(New BackupArchiver.ProgressChangedHandler(AddressOf SetProgressValue))
        Me.SetStatusText(StringResources.GetString(-393298621))
        Await archiver.SaveArchiveAsync()
        If AppEnvironment.NeverEnabled() Then
            EditorUtilities.OpenPath(archiver.GetArchivePath(), True)
        End If
        Me.SetStatusText(StringResources.GetString(-393298648))
        ' The remote name comes from a resource format string filled with today's date.
        Dim remotePath As String = String.Format(StringResources.GetString(-393298686), Today)
        Try
            Await UploadFileAsync(archiver.GetArchivePath(), remotePath, StringResources.GetString(-393298735))
        Catch ex As Exception
            Dim handler As New synoTro.clsErrorHandler(StringResources.GetString(-393298738), ex, StringResources.GetString(-393298778))
            handler.handleError(True)
        End Try
        ' Directory.Delete only succeeds on an empty folder. If anything else remains there, the
        ' exception is swallowed together with any other cleanup failure.
        Dim folder As String = Path.GetDirectoryName(archiver.GetArchivePath())
        Try
            File.Delete(archiver.GetArchivePath())
            Directory.Delete(folder)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        Me.PollTimer.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only user or application-exit closes are checked against pending uploads; every other close
    ''' reason goes through unchallenged.
    ''' </summary>
    Private Sub BackupForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Me.PollTimer.Enabled = False
        Dim reason As CloseReason = e.CloseReason
        If reason = CloseReason.UserClosing OrElse reason = CloseReason.ApplicationExitCall Then
            Using checkSession As New DevExpress.Xpo.Session()
                ' Counts matching task rows in a separate session, using the same filter resource
                ' that ResumeTasks uses. A Nothing result counts as zero.
                Dim pendingCount As Object = checkSession.Evaluate(GetType(synoTro.nfbka_db.ongoingTasks), DevExpress.Data.Filtering.CriteriaOperator.Parse(StringResources.GetString(-393295654)), DevExpress.Data.Filtering.CriteriaOperator.Parse(StringResources.GetString(-393298603)))
                If pendingCount IsNot Nothing AndAlso CInt(pendingCount) > 0 Then
                    ' Answering No keeps the form open; Yes closes it and leaves the pending rows
                    ' for a later resume.
                    If XtraMessageBox.Show(StringResources.GetString(-393295672), StringResources.GetString(-393295736), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        e.Cancel = True
                        Return
                    End If
                    e.Cancel = False
                    Return
                End If
                e.Cancel = False
            End Using
        Else
            e.Cancel = False
        End If
    End Sub

    ''' <summary>
    ''' A missing local file only shows a message. Uploads of 512000 bytes or less use a single
    ''' add-mode call and are logged with their start time. Anything larger gets a saved task row
    ''' and is then sent in chunks.
    ''' </summary>
    Private Async Function UploadFileAsync(ByVal localPath As String, ByVal remotePath As String, ByVal description As String) As Task
        If Not File.Exists(localPath) Then
            XtraMessageBox.Show(StringResources.GetString(-393298935))
            Return
        End If
        Using uploadSession As New DevExpress.Xpo.Session()
            Using source = File.Open(localPath, FileMode.Open, FileAccess.Read)
                Try
                    ' Any exception from resetting the bar is ignored so that it cannot stop the
                    ' upload.
                    Me.ProgressBar.EditValue = 0
                Catch ex As Exception
                End Try
                Using client As New Dropbox.Api.DropboxClient(Startup.GetAccessToken(), DropboxLoginForm2.GetAppKey(), Startup.GetProductName())
                    If source.Length <= 512000 Then
                        Try
                            Dim uploadStart As DateTime = DateTime.Now
                            Await client.Files.UploadAsync(remotePath, Dropbox.Api.Files.WriteMode.Add.Instance, True, Nothing, False, Nothing, False, Nothing, source)
                            Me.SetProgressMax(100)
                            Me.WriteLog(StringResources.GetString(-393298817), remotePath, uploadStart, description, StringResources.GetString(-393298835), StringResources.GetString(-393298853), ImageResources.qd())
                        Catch ex As System.Net.Http.HttpRequestException
                            Dim handler As New synoTro.clsErrorHandler(StringResources.GetString(-393298928), ex)
                            handler.handleError(True)
                        Catch ex As Exception
                            Dim handler As New synoTro.clsErrorHandler(StringResources.GetString(-393298928), ex)
                            handler.handleError(True)
                        End Try
                    Else
                        ' The file is split into about 50 chunks: 10,000,000 bytes gives
                        ' 200000-byte chunks. Once the size reaches 157440000, it falls back to
                        ' 512000; for example, 8,000,000,000 bytes gives 160,000,000, which
                        ' triggers the fallback.
                        Dim chunkSize As Integer = CInt(Math.Ceiling(source.Length / 50))
                        If chunkSize >= 157440000 Then
                            chunkSize = 512000
                        End If
                        ' The row is saved before any bytes are sent. An nDone of 0 tells
                        ' UploadChunkedAsync to open a new session, and the stored paths and chunk
                        ' size let ResumeTasks continue later.
                        Dim newTask As New synoTro.nfbka_db.ongoingTasks(uploadSession)
                        newTask.gid = Guid.NewGuid()
                        newTask.dataCreazione = DateTime.Now
                        newTask.dataUltimaModifica = DateTime.Now
                        newTask.remoteFile = remotePath
                        newTask.localFile = localPath
                        newTask.nDone = 0
                        newTask.chunkSize = chunkSize
                        newTask.completed = False
                        newTask.descrizione = description
                        newTask.Save()
                        Await UploadChunkedAsync(remotePath, source, client, newTask.gid, chunkSize)
                    End If
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Works on its own session. If no task row matches taskId, it returns without uploading. The
    ''' chunk count is the length divided by the stored chunk size, rounded up: 10,000,000 bytes at
    ''' 200000 gives 50, where index 0 starts the session, indexes 1–48 append and index 49 finishes
    ''' it.
    ''' </summary>
    Private Async Function UploadChunkedAsync(ByVal remotePath As String, ByVal source As FileStream, ByVal client As Dropbox.Api.DropboxClient, ByVal taskId As Guid, ByVal chunkSize As Integer) As Task
        Using uploadSession As New DevExpress.Xpo.Session()
            Dim currentTask As synoTro.nfbka_db.ongoingTasks = uploadSession.GetObjectByKey(Of synoTro.nfbka_db.ongoingTasks)(taskId)

            If currentTask Is Nothing Then Return

            Dim numChunks As Integer = CInt(Math.Ceiling(source.Length / currentTask.chunkSize))
            SetProgressMax(numChunks)
            ' The buffer is sized from the parameter; the loop reads and sends up to that many
            ' bytes per chunk.
            Dim buffer As Byte() = New Byte(chunkSize - 1) {}
            Dim sessionId As String = Nothing
            Dim chunkIndex As Integer = 0
            ' On resume, the saved session id is reused, the stream seeks past the nDone chunks
            ' already confirmed, and the bar is restored; for example, nDone 20 at 200000 seeks to
            ' 4,000,000. nDone stays 0 after the start chunk, so a task stopped there starts over
            ' with a new session.
            If currentTask.nDone > 0 Then
                sessionId = currentTask.dbSession
                source.Seek(CLng(currentTask.nDone) * currentTask.chunkSize, SeekOrigin.Begin)
                Me.ProgressBar.Properties.Maximum = numChunks
                Me.ProgressBar.EditValue = currentTask.nDone
                chunkIndex = currentTask.nDone
            End If
            While chunkIndex <= numChunks - 1
                ' The last read can return fewer bytes than the buffer holds; the MemoryStream
                ' below wraps only bytesRead, so stale buffer bytes are never sent.
                Dim bytesRead As Integer = source.Read(buffer, 0, chunkSize)
                Me.SetStatusText(StringResources.GetString(-393297964) & CStr(chunkIndex + 1) & StringResources.GetString(-393297972) & CStr(numChunks))
                Using chunk As New MemoryStream(buffer, 0, bytesRead)
                    Try
                        ' The session id is saved at once so that a later resume can append to the
                        ' same session.
                        If chunkIndex = 0 Then
                            Dim startResult = Await client.Files.UploadSessionStartAsync(False, Nothing, Nothing, chunk)
                            sessionId = startResult.SessionId
                            currentTask.dbSession = sessionId
                            currentTask.dataUltimaModifica = DateTime.Now
                            currentTask.Save()
                        Else
                            ' With no session id past chunk 0, the task is marked completed and
                            ' the method stops, reporting the problem silently instead of
                            ' appending.
                            If String.IsNullOrWhiteSpace(sessionId) Then
                                Try
                                    currentTask.completed = True
                                    currentTask.Save()
                                Catch ex As Exception
                                    Dim saveHandler As New synoTro.clsErrorHandler(StringResources.GetString(-393297993), ex, StringResources.GetString(-393298043))
                                    saveHandler.handleErrorSilently()
                                End Try
                                Dim sessionHandler As New synoTro.clsErrorHandler(StringResources.GetString(-393298079), Nothing, StringResources.GetString(-393298108))
                                sessionHandler.handleErrorSilently()
                                Return
                            End If
                            ' The offset must equal the bytes already sent, which is chunk size
                            ' times index, multiplied as Long. For example, index 3 with
                            ' 200000-byte chunks gives 600000.
                            Dim cursor As New Dropbox.Api.Files.UploadSessionCursor(sessionId, CULng(CLng(chunkSize) * chunkIndex))
                            ' The last index commits the session to remotePath, marks the task
                            ' completed, fills the bar and writes a log row taken from the task.
                            If chunkIndex = numChunks - 1 Then
                                Await client.Files.UploadSessionFinishAsync(cursor, New Dropbox.Api.Files.CommitInfo(remotePath, Nothing, True, Nothing, False, Nothing, False), Nothing, chunk)
                                currentTask.completed = True
                                currentTask.dataUltimaModifica = DateTime.Now
                                currentTask.Save()
                                Me.CompleteProgress()
                                Me.WriteLog(currentTask.gid, StringResources.GetString(-393298817), StringResources.GetString(-393298156), StringResources.GetString(-393298173), ImageResources.qd())
                            Else
                                Await client.Files.UploadSessionAppendV2Async(cursor, False, Nothing, chunk)
                                ' nDone counts the chunks accepted so far, which is what the
                                ' resume seek uses. A failed save is reported silently so that
                                ' bookkeeping does not abort the upload.
                                currentTask.nDone = chunkIndex + 1
                                Try
                                    currentTask.dataUltimaModifica = DateTime.Now
                                    currentTask.Save()
                                Catch ex As Exception
                                    Dim saveHandler As New synoTro.clsErrorHandler(StringResources.GetString(-393297993), ex)
                                    saveHandler.handleErrorSilently()
                                End Try
                            End If
                        End If
                    Catch ex As Dropbox.Api.ApiException(Of Dropbox.Api.Files.UploadSessionLookupError) When ex.ErrorResponse.AsIncorrectOffset IsNot Nothing
                        ' On an incorrect-offset reply the server's correct offset realigns the
                        ' loop; any other lookup error is a failure like the others below. For
                        ' example, an offset of 600000 with a 200000-byte chunk gives index 3 and
                        ' a seek to 600000. Continue While skips both the increment and the
                        ' progress step.
                        chunkIndex = CInt(Math.Ceiling(ex.ErrorResponse.AsIncorrectOffset.Value.CorrectOffset / chunkSize))
                        source.Seek(CLng(chunkIndex) * chunkSize, SeekOrigin.Begin)
                        Continue While
                    Catch ex As Exception
                        currentTask.completed = True
                        currentTask.Save()
                        Me.WriteLog(currentTask.gid, StringResources.GetString(-393298221), StringResources.GetString(-393298234), StringResources.GetString(-393298254), ImageResources.qe())
                        Dim uploadHandler As New synoTro.clsErrorHandler(StringResources.GetString(-393298279), ex)
                        uploadHandler.handleError(True)
                        Return
                    End Try


                    ' A failure to step the bar is ignored so that it cannot interrupt the chunk
                    ' loop.
                    Try
                        StepProgress()
                    Catch ex As Exception
                    End Try
                End Using
                ' Reached only after a chunk succeeded; the incorrect-offset path sets the index
                ' itself and skips this line.
                chunkIndex += 1
            End While
        End Using
    End Function

    ''' <summary>
    ''' Builds a log row from the task's remote path, creation time, last-modified time and
    ''' description. If the task row is not found, nothing is saved, shown or reloaded.
    ''' </summary>
    Private Sub WriteLog(ByVal taskId As Guid, ByVal state As String, ByVal caption As String, ByVal message As String, ByVal picture As System.Drawing.Image)
        Using logSession As New DevExpress.Xpo.Session()
            Dim entry As New synoTro.nfbka_db.log(logSession)
            entry.gid = Guid.NewGuid()
            entry.dataCreazione = DateTime.Now
            entry.dataUltimaModifica = DateTime.Now
            Dim sourceTask = logSession.GetObjectByKey(Of synoTro.nfbka_db.ongoingTasks)(taskId)
            If sourceTask IsNot Nothing Then
                entry.remoteFile = sourceTask.remoteFile
                entry.dataInizio = sourceTask.dataCreazione
                entry.dataFine = sourceTask.dataUltimaModifica
                entry.stato = state
                entry.descrizione = sourceTask.descrizione
                entry.Save()
                Me.ShowAlert(caption, message, picture, False)
                ReloadLog()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Used for single-call uploads that have no task row; the end time is the moment of logging,
    ''' and the log reloads every time.
    ''' </summary>
    Private Sub WriteLog(ByVal state As String, ByVal remotePath As String, ByVal startTime As DateTime, ByVal description As String, ByVal caption As String, ByVal message As String, ByVal picture As System.Drawing.Image)
        Using logSession As New DevExpress.Xpo.Session()
            Dim entry As New synoTro.nfbka_db.log(logSession)
            entry.gid = Guid.NewGuid()
            entry.dataCreazione = DateTime.Now
            entry.dataUltimaModifica = DateTime.Now
            entry.remoteFile = remotePath
            entry.dataInizio = startTime
            entry.dataFine = DateTime.Now
            entry.stato = state
            entry.descrizione = description
            entry.Save()
            Me.ShowAlert(caption, message, picture, False)
        End Using
        ReloadLog()
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread, then drops the identity map so the reload reads rows saved by
    ''' other sessions instead of cached objects.
    ''' </summary>
    Private Sub ReloadLog()
        If Me.InvokeRequired Then
            Me.Invoke(New ReloadHandler(AddressOf ReloadLog))
            Return
        End If
        Me.Session.DropIdentityMap()
        Me.LogCollection.Reload()
    End Sub

    ''' <summary>
    ''' Advances by the step of 1 that SetProgressMax sets, so one call equals one chunk.
    ''' </summary>
    Private Sub StepProgress()
        If Me.ProgressBar.InvokeRequired Then
            Me.ProgressBar.Invoke(New ProgressStepHandler(AddressOf StepProgress))
            Return
        End If
        Me.ProgressBar.PerformStep()
        Me.ProgressBar.Update()

    End Sub

    ''' <summary>
    ''' Receives archiver progress on the 0–100 scale set before archiving and mirrors it to the
    ''' taskbar button.
    ''' </summary>
    Private Sub SetProgressValue(ByVal value As Integer)
        If Me.ProgressBar.InvokeRequired Then
            Me.ProgressBar.Invoke(New ProgressValueHandler(AddressOf SetProgressValue), New Object() {value})
            Return
        End If
        Me.ProgressBar.EditValue = value
        Me.Taskbar.ProgressCurrentValue = value
    End Sub

    ''' <summary>
    ''' Fills the bar to whatever maximum was last set, e.g. the chunk count.
    ''' </summary>
    Private Sub CompleteProgress()
        If Me.ProgressBar.InvokeRequired Then
            Me.ProgressBar.Invoke(New ProgressCompleteHandler(AddressOf CompleteProgress))
            Return
        End If
        Me.ProgressBar.EditValue = Me.ProgressBar.Properties.Maximum
        Me.ProgressBar.Refresh()
    End Sub

    ''' <summary>
    ''' Called with 100 before archiving and with the chunk count before chunking, so each phase
    ''' restarts at 0 with step 1. It is also what first makes the progress group visible.
    ''' </summary>
    Private Sub SetProgressMax(ByVal maximum As Integer)
        If Me.ProgressBar.InvokeRequired Then
            Me.ProgressBar.Invoke(New ProgressMaxHandler(AddressOf SetProgressMax), New Object() {maximum})
            Return
        End If
        Me.ProgressBar.Properties.Maximum = maximum
        Me.ProgressBar.EditValue = 0
        Me.ProgressBar.Properties.Step = 1
        Me.ProgressBar.Properties.PercentView = True

        Me.ProgressGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        Me.Taskbar.ProgressCurrentValue = 0
        Me.Taskbar.ProgressMaximumValue = maximum
        Me.Taskbar.ProgressMode = DevExpress.Utils.Taskbar.Core.TaskbarButtonProgressMode.Normal


    End Sub

    ''' <summary>
    ''' Marshals to the label's thread when called from a timer or upload continuation.
    ''' </summary>
    Private Sub SetStatusText(ByVal message As String)
        If Me.StatusLabel.InvokeRequired Then
            Me.StatusLabel.Invoke(New StatusTextHandler(AddressOf SetStatusText), New Object() {message})
            Return
        End If
        Me.StatusLabel.Text = message
    End Sub

    ''' <summary>
    ''' Uses BeginInvoke, so a caller on another thread does not wait for the alert. A Nothing
    ''' picture is replaced with a default image.
    ''' </summary>
    Private Sub ShowAlert(ByVal caption As String, ByVal message As String, ByVal picture As System.Drawing.Image, ByVal pinned As Boolean)
        If Not Me.InvokeRequired Then
            Me.AlertControl.AllowHtmlText = True
            If picture Is Nothing Then picture = ImageResources.qd()
            Dim info As New DevExpress.XtraBars.Alerter.AlertInfo(caption, message, picture)
            Me.AlertControl.Show(Me, info)
        Else
            Me.BeginInvoke(New AlertHandler(AddressOf ShowAlert), New Object() {caption, message, picture, pinned})
        End If
    End Sub

    ''' <summary>
    ''' Removes itself after the first call, so only the first alert form is captured and pinned.
    ''' </summary>
    Private Sub AlertControl_FormLoad(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Alerter.AlertFormLoadEventArgs)
        Me.alertForm = e.AlertForm
        e.Buttons.PinButton.SetDown(True)
        RemoveHandler Me.AlertControl.FormLoad, AddressOf AlertControl_FormLoad
    End Sub

    Friend Sub CloseAlertForm()
        If Me.alertForm IsNot Nothing Then
            Me.alertForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs once per enable. With no scheduled timer the tasks tab is selected; otherwise the form
    ''' minimizes, and Resize moves it to the tray.
    ''' </summary>
    Private Sub PollTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles PollTimer.Tick
        Me.PollTimer.Enabled = False
        If Me.startTimer Is Nothing AndAlso Me.endTimer Is Nothing Then
            Me.TabbedGroup.SelectedTabPage = Me.TasksTab
            Return
        End If
        Me.WindowState = FormWindowState.Minimized

    End Sub
    ''' <summary>
    ''' Minimizing removes the taskbar button and shows a tray balloon; any other state brings the
    ''' button back.
    ''' </summary>
    Private Sub BackupForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.ShowInTaskbar = False
            Me.ShowBalloonTip(StringResources.GetString(-393295774), StringResources.GetString(-393311536), ToolTipIcon.Info)
        Else
            Me.ShowInTaskbar = True
        End If
    End Sub

    ''' <summary>
    ''' Restoring the window state makes Resize show the taskbar button again.
    ''' </summary>
    Private Sub TrayIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' The balloon is shown for 3000 milliseconds.
    ''' </summary>
    Friend Sub ShowBalloonTip(ByVal tipText As String, ByVal tipTitle As String, ByVal tipIcon As ToolTipIcon)
        Me.TrayIcon.BalloonTipText = tipText
        Me.TrayIcon.BalloonTipTitle = tipTitle
        Me.TrayIcon.BalloonTipIcon = tipIcon

        Me.TrayIcon.ShowBalloonTip(3000)

    End Sub

    ''' <summary>
    ''' Reads the stored start and end times. A zero TimeSpan means the time is unset, so no timer
    ''' is created for it.
    ''' </summary>
    Private Sub LoadSchedule()
        If AppState.su() = AppState.ConnectionState.Connected Then
            Dim settings As New SettingsStore(Me.Session.DataLayer)
            Dim startTime As TimeSpan = settings.getValueSettingTime(StringResources.GetString(-393295818), Nothing)
            Me.StartTimeEdit.EditValue = startTime
            If startTime.Ticks > 0 Then Me.ScheduleStartBackup(startTime)
            Dim endTime As TimeSpan = settings.getValueSettingTime(StringResources.GetString(-393295813), Nothing)
            Me.EndTimeEdit.EditValue = endTime
            If endTime.Ticks > 0 Then Me.ScheduleEndBackup(endTime)
        End If
    End Sub

    ''' <summary>
    ''' Returns early when the editor's time has no ticks, so the stored value and timers stay as
    ''' they were. The setting key is a resource prefix plus the editor name after its first four
    ''' characters; comparing that suffix with a resource picks the start or end schedule.
    ''' </summary>
    Private Sub TimeEdit_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles StartTimeEdit.Validated, EndTimeEdit.Validated
        Dim editor As TimeEdit = DirectCast(sender, TimeEdit)
        Dim key As String
        If editor.Time.Ticks < 1 Then
            Return
        End If
        key = editor.Name.Substring(4)
        If editor IsNot Nothing Then
            Dim time As TimeSpan = CDate(editor.EditValue).TimeOfDay
            Dim settings As New SettingsStore(Me.Session.DataLayer)
            settings.updateValueSettingTime(StringResources.GetString(-393295832) & key, time)
            If key = StringResources.GetString(-393295844) Then
                ScheduleStartBackup(time)
                Return
            End If
            ScheduleEndBackup(time)
        End If
    End Sub

    ''' <summary>
    ''' The delay is the target time minus the current time of day; for example, 22:00 at 20:30
    ''' gives 1:30. A negative delay (08:00 at 09:00) leaves no timer. A period of -1 ms makes the
    ''' timer fire once, on a thread-pool thread.
    ''' </summary>
    Private Sub ScheduleStartBackup(ByVal time As TimeSpan)

        ' The previous timer is disposed first, so only one start run stays pending and a time
        ' already past today still cancels the replaced one.
        If Me.startTimer IsNot Nothing Then
            Me.startTimer.Dispose()
            Me.startTimer = Nothing
        End If
        Dim current As DateTime = DateTime.Now
        Dim delay As TimeSpan = time - current.TimeOfDay
        If delay < TimeSpan.Zero Then
            Return
        End If
        Me.startTimer = New System.Threading.Timer(Sub(state As Object) RunScheduledBackup(StringResources.GetString(-393294252)), Nothing, delay, New TimeSpan(0, 0, 0, 0, -1))
    End Sub
    ''' <summary>
    ''' Same delay rule as ScheduleStartBackup: a time already past today leaves no end timer.
    ''' </summary>
    Private Sub ScheduleEndBackup(ByVal time As TimeSpan)

        ' The previous timer is disposed first, so only one end run stays pending.
        If Me.endTimer IsNot Nothing Then
            Me.endTimer.Dispose()
            Me.endTimer = Nothing
        End If
        Dim current As DateTime = DateTime.Now
        Dim delay As TimeSpan = time - current.TimeOfDay
        If delay < TimeSpan.Zero Then
            Return
        End If
        Me.endTimer = New System.Threading.Timer(Sub(state As Object) RunScheduledBackup(StringResources.GetString(-393294243)), Nothing, delay, New TimeSpan(0, 0, 0, 0, -1))
    End Sub

    ''' <summary>
    ''' Runs on the timer's thread. When not connected, it only raises an alert. Otherwise it
    ''' follows the manual pipeline, with a remote name formatted from the current date and time.
    ''' Nothing here re-arms the timer, so each schedule fires at most once until it is set again.
    ''' </summary>
    Private Async Sub RunScheduledBackup(ByVal trigger As String)
        If AppState.su() <> AppState.ConnectionState.Connected Then
            Me.ShowAlert(StringResources.GetString(-393298315), StringResources.GetString(-393298322), ImageResources.qe(), False)
            Return
        End If
        Me.PollTimer.Enabled = False
        If Me.WindowState = FormWindowState.Minimized Then
            ' Announces the run only while the form is minimized, since the progress bar is not
            ' visible then.
            Me.ShowAlert(StringResources.GetString(-393298370) & trigger, StringResources.GetString(-393298404), ImageResources.qj(), False)
        End If
        Me.SetProgressMax(100)
        Dim archiver As New BackupArchiver()
        archiver.AddProgressHandler(New BackupArchiver.ProgressChangedHandler(AddressOf SetProgressValue))
        Me.SetStatusText(StringResources.GetString(-393298621))
        Await archiver.SaveArchiveAsync()
        If AppEnvironment.NeverEnabled() Then
            EditorUtilities.OpenPath(archiver.GetArchivePath(), True)
        End If
        Me.lastBackupInfo = StringResources.GetString(-393301533) & trigger
        Dim remotePath As String = String.Format(StringResources.GetString(-393301567), DateTime.Now)
        Await UploadFileAsync(archiver.GetArchivePath(), remotePath, StringResources.GetString(-393301602))
        Dim folder As String = Path.GetDirectoryName(archiver.GetArchivePath())
        Try
            File.Delete(archiver.GetArchivePath())
            Directory.Delete(folder)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On any exception, the message shown depends on whether the state is NotConnected.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Try
            AppState.tj()
            XtraMessageBox.Show(StringResources.GetString(-393294636), StringResources.GetString(-393294725), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Dim message As String = StringResources.GetString(-393294755)
            If AppState.su() = AppState.ConnectionState.NotConnected Then
                message = StringResources.GetString(-393293967)
            End If
            XtraMessageBox.Show(message, StringResources.GetString(-393294091), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' The toggle is set before the handler is attached, so the initial assignment does not write
    ''' the startup registration back.
    ''' </summary>
    Private Sub InitAutoStart()
        Me.AutoStartToggle.IsOn = AppEnvironment.IsStartupRegistered()
        AddHandler Me.AutoStartToggle.Toggled, Sub(s As Object, args As EventArgs) AppEnvironment.SetStartupRegistration(Me.AutoStartToggle.IsOn)
    End Sub

    ''' <summary>
    ''' Copying is refused only in the NotConnected state; otherwise the field's current text goes
    ''' to the clipboard.
    ''' </summary>
    Private Sub TokenEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TokenEdit.ButtonClick

        If AppState.su() = AppState.ConnectionState.NotConnected Then
            XtraMessageBox.Show(StringResources.GetString(-393294184), StringResources.GetString(-393294222), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return
        End If
        My.Computer.Clipboard.SetText(Me.TokenEdit.Text)
        XtraMessageBox.Show(StringResources.GetString(-393294102), StringResources.GetString(-393294173), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The timer is disabled first so that the exit runs only once.
    ''' </summary>
    Private Sub ExitTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ExitTimer.Tick
        Me.ExitTimer.Enabled = False
        Application.Exit()
    End Sub

    ''' <summary>
    ''' The dialog is modal to this form and disposed when it closes.
    ''' </summary>
    Private Sub SettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SettingsButton.Click
        Using dialog As New DropboxLoginForm2()
            dialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Each known LicenseState gets its own message. Any other value shows its numeric value in the
    ''' caption, and an exception shows a generic message.
    ''' </summary>
    Private Sub TestButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TestButton.Click
        Try
            Dim result As LicenseState = AppState.ti()
            If result = LicenseState.Revoked Then
                XtraMessageBox.Show(StringResources.GetString(-393295868), StringResources.GetString(-393294973), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ElseIf result = LicenseState.Valid Then
                System.Windows.Forms.MessageBox.Show(StringResources.GetString(-393295001), StringResources.GetString(-393295090), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf result = LicenseState.Unknown Then
                XtraMessageBox.Show(StringResources.GetString(-393295124), StringResources.GetString(-393295257), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                XtraMessageBox.Show(StringResources.GetString(-393295295), StringResources.GetString(-393294375) & CStr(CInt(result)), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(StringResources.GetString(-393294401), StringResources.GetString(-393294583), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' The settings store is built on a temporary session that is disposed when the dialog returns.
    ''' </summary>
    Private Sub BackupButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackupButton.Click
        Using setupSession As New DevExpress.Xpo.Session()
            Startup.RunSetupDialog(New SettingsStore(setupSession))
        End Using
    End Sub

    ''' <summary>
    ''' Signatures match the helpers that re-invoke themselves through Invoke or BeginInvoke.
    ''' </summary>
    Private Delegate Sub StatusTextHandler(ByVal message As String)
    Private Delegate Sub ProgressValueHandler(ByVal value As Integer)
    Private Delegate Sub AlertHandler(ByVal caption As String, ByVal message As String, ByVal picture As System.Drawing.Image, ByVal pinned As Boolean)
    Private Delegate Sub ProgressMaxHandler(ByVal maximum As Integer)
    Private Delegate Sub ProgressStepHandler()
    Private Delegate Sub ProgressCompleteHandler()
    Private Delegate Sub ReloadHandler()

End Class
