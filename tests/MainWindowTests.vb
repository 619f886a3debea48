Imports Microsoft.Win32

Public Class MainWindowTests

    ''' <summary>
    ''' Saves count log rows with fresh ids, start dates 1 to count days before today, and state
    ''' "ok"; the window's run count and its collection read these rows.
    ''' </summary>
    Private Shared Sub AddLogRows(ByVal count As Integer)
        Using session As New DevExpress.Xpo.Session()
            For i As Integer = 1 To count
                Call New synoTro.nfbka_db.log(session) With {.gid = Guid.NewGuid(), .dataInizio = Today.AddDays(-i), .stato = "ok"}.Save()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The main window as the program runs it once a user id is stored.
    ''' </summary>
    Friend Shared Sub ShowMainWindow(ParamArray answers As Ui.Answer())
        ' Stores a user id so the window opens as it does for an installed account; the answers
        ' are used in order as each box or window appears.
        Startup.SetUserId("dbid:account")
        Ui.Run(Sub() Application.Run(New BackupForm()), answers)
    End Sub

    <Fact>
    Public Sub LogCollectionHoldsTheTopTenRuns()
        Sandbox.Install()
        ' Twelve rows are saved, but the collection is expected to hold only ten.
        AddLogRows(12)
        Dim shown As Integer = -1
        Ui.Run(Sub()
                   ' The form is built inside Ui.Run and never shown; its collection count is read
                   ' before the form is disposed.
                   Using form As New BackupForm()
                       shown = form.LogCollection.Count
                   End Using
               End Sub)
        Assert.Equal(10, shown)
    End Sub

    <Fact>
    Public Sub WithoutLicenceScheduleIsDisabledAndMoreThanFiveRunsDisableManualSync()
        Sandbox.Install()
        ' Six rows are one more than the five of the next test, which keeps sync enabled, so the
        ' limit is crossed only above five runs.
        AddLogRows(6)
        Dim captions As New List(Of String)
        ShowMainWindow(
            Ui.Box("OK", captions),
            Ui.Window(Of BackupForm)(
                Sub(f)
                    Assert.False(f.SyncButton.Enabled)
                    Assert.False(f.StartTimeEdit.Enabled)
                    Assert.False(f.EndTimeEdit.Enabled)
                    Assert.Equal(StringResources.GetString(-393295628), f.ClockLabel.Text)
                    Assert.Equal(StringResources.GetString(-393295641), f.TokenEdit.Text)
                    Assert.Equal(6, f.LogCollection.Count)
                    ' Besides the main window, a visible form titled with the resource string must
                    ' also be open.
                    Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(w) w.Visible AndAlso w.Text = StringResources.GetString(-393295434))
                    f.Close()
                End Sub))
        Assert.Equal({StringResources.GetString(-393295591)}, captions)
    End Sub

    <Fact>
    Public Sub WithoutLicenceFiveRunsLeaveManualSyncEnabled()
        Sandbox.Install()
        ' Five rows is the boundary at which manual sync stays enabled.
        AddLogRows(5)
        ShowMainWindow(Ui.Window(Of BackupForm)(
            Sub(f)
                Assert.True(f.SyncButton.Enabled)
                f.Close()
            End Sub))
    End Sub

    ''' <summary>
    ''' On the settings tab, as a user would: the licence test, the disconnect and the copy of the
    ''' token each get the server's refusal.
    ''' </summary>
    <Fact>
    Public Sub LicenceTestDisconnectAndTokenCopyAreRefusedByTheServer()
        Sandbox.Install()
        Dim captions As New List(Of String)
        ' Each click raises one box, so window actions and OK answers alternate and the three
        ' captions arrive in click order.
        ShowMainWindow(
            Ui.Window(Of BackupForm)(Sub(f)
                                         f.TabbedGroup.SelectedTabPage = f.SettingsGroup
                                         f.TestButton.PerformClick()
                                     End Sub),
            Ui.Box("OK", captions),
            Ui.Window(Of BackupForm)(Sub(f) f.CloseButton.PerformClick()),
            Ui.Box("OK", captions),
            Ui.Window(Of BackupForm)(Sub(f) f.TokenEdit.Controls.OfType(Of Button)().First().PerformClick()),
            Ui.Box("OK", captions),
            Ui.Window(Of BackupForm)(Sub(f) f.Close()))
        Assert.Equal({StringResources.GetString(-393295257), StringResources.GetString(-393294091), StringResources.GetString(-393294222)}, captions)
    End Sub

    <Fact>
    Public Sub StartWithWindowsSwitchWritesAndRemovesItsValue()
        Sandbox.Install()
        Dim runKey As String = StringResources.GetString(-393310047)
        ' Creates the Run key beforehand so that OpenSubKey returns a key even while the switch is
        ' off.
        Registry.CurrentUser.CreateSubKey(runKey).Close()
        Dim values As New List(Of Object)
        ShowMainWindow(Ui.Window(Of BackupForm)(
            Sub(f)
                Assert.False(f.AutoStartToggle.IsOn)
                ' Switching on writes the executable path under the value name; switching off
                ' removes the value, which reads back as Nothing.
                For Each state As Boolean In {True, False}
                    f.AutoStartToggle.IsOn = state
                    Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(runKey)
                        values.Add(key.GetValue(StringResources.GetString(-393310083)))
                    End Using
                Next
                f.Close()
            End Sub))
        Assert.Equal(New Object() {Application.ExecutablePath, Nothing}, values.ToArray())
    End Sub

End Class
