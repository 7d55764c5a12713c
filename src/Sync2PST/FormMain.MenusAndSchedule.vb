Imports JaldaRel.Database
Imports JaldaRel.Helpers
Imports JaldaRel.Licensing.Wrapper
Imports JaldaRel.StoreAccess
Imports JaldaRel.UI
Imports System.Data.SQLite

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " INITIALIZING FIELDS "

    ''' <summary>
    ''' Creates the licensing wrapper, the error log, the database and the tray icon. Returns False
    ''' when the database cannot be set up in the user's application data folder.
    ''' </summary>
    Private Function Initialize() As Boolean
        Try
            oLib4Team = New CLib4Team(ProductShortName)
            ErrLog = New FTErrLogger
            ActivationState = oLib4Team.ActivationState

            ' InitDB throws when the tables cannot be made; the connection is opened once here too.
            FTDbProvider.InitDB(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex", ProductShortName, ProductShortName & ".db"))
            SQLConnection = FTDbProvider.GetSQLConnection()
            SQLConnection.Open()

            TrayIcon = New FTTrayIcon
            TrayIcon.Init()
            Return True
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_Initialize()")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Enables the sync controls only when both PSTs are open, and finds the pair's sync record
    ''' when they are.
    ''' </summary>
    Private Sub NonPSTState()
        Try
            If SyncInProgress Then Exit Sub
            Dim Both As Boolean = tmpRdoStoreID1 <> "" AndAlso tmpRdoStoreID2 <> ""
            ButtonSync.Enabled = Both
            ButtonLeftSync.Enabled = Both
            ButtonRightSync.Enabled = Both
            ButtonStopSync.Enabled = Both
            SynchronizeToolStripMenuItem.Enabled = Both
            LeftSyncToolStripMenuItem.Enabled = Both
            RightSyncToolStripMenuItem.Enabled = Both
            StartSyncToolStripMenuItem.Enabled = Both
            CheckBoxMarked4Sync.Enabled = Both
            ShowOnlyMarkedFoldersToolStripMenuItem.Enabled = Both
            EnableButtons(True)
            If Both Then
                DefinePSTSQL(tmpRdoStoreID1, tmpRdoStoreID2)
            Else
                PictureBoxDirection.Visible = False
                LabelLastSync.Text = ""
                SyncID = -1
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_NonPSTState()")
        End Try
    End Sub

    ''' <summary>
    ''' Finds the tblSync row of the two stores, adding it on the first pairing, and shows the last
    ''' sync time and direction kept there.
    ''' </summary>
    Private Sub DefinePSTSQL(ByVal StoreID1 As String, ByVal StoreID2 As String)
        Dim FileTime As Long = 0
        Try
            Using cnn As SQLiteConnection = FTDbProvider.GetSQLConnection()
                cnn.Open()
                Using cmd As SQLiteCommand = cnn.CreateCommand()
                    cmd.CommandText = "SELECT ID, SyncType, LastSyncTime FROM tblSync WHERE PstID1 = @PstID1 AND PstID2 = @PstID2"
                    cmd.Parameters.AddWithValue("@PstID1", StoreID1)
                    cmd.Parameters.AddWithValue("@PstID2", StoreID2)
                    Using reader As SQLiteDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            SyncID = reader.GetInt64(0)
                            LastSyncDirection = If(reader.IsDBNull(1), 0, reader.GetInt32(1))
                            FileTime = If(reader.IsDBNull(2), 0, reader.GetInt64(2))
                        Else
                            SyncID = -1
                        End If
                    End Using
                    If SyncID = -1 Then
                        cmd.CommandText = "INSERT INTO tblSync (PstID1, PstID2, SyncType, LastSyncTime) VALUES (@PstID1, @PstID2, 0, 0); SELECT last_insert_rowid();"
                        SyncID = CLng(cmd.ExecuteScalar())
                        LastSyncDirection = 0
                    End If
                End Using
            End Using

            LastSyncTime = If(FileTime > 0, DateTime.FromFileTime(FileTime), Date.MinValue)
            SetLastSyncTime(LastSyncTime)
            PictureBoxDirection.Image = GetDirectionImage(LastSyncDirection)
            PictureBoxDirection.Visible = FileTime > 0
            ButtonStopSync.Image = PictureBoxDirection.Image
            StartSyncToolStripMenuItem.Image = PictureBoxDirection.Image
            CheckPrevious()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_DefinePSTSQL()")
        End Try
    End Sub

    ''' <summary>
    ''' Ticks again, in both trees, the folders that the last sync of this pair kept active.
    ''' </summary>
    Private Sub CheckPrevious()
        Dim Folders1 As New Collection
        Dim Folders2 As New Collection
        Try
            If SyncID = -1 Then Exit Sub
            Using cnn As SQLiteConnection = FTDbProvider.GetSQLConnection()
                cnn.Open()
                Using cmd As SQLiteCommand = cnn.CreateCommand()
                    cmd.CommandText = "SELECT EntryID1, EntryID2 FROM tblFolders WHERE SyncID = @SyncID AND Active = 1"
                    cmd.Parameters.AddWithValue("@SyncID", SyncID)
                    Using reader As SQLiteDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Folders1.Add(FTDbProvider.GetString(reader(0)))
                            Folders2.Add(FTDbProvider.GetString(reader(1)))
                        End While
                    End Using
                End Using
            End Using
            ' A pair of whole stores is kept under the store IDs; its folders are the roots.
            If Folders1.Contains(tmpRdoStoreID1) OrElse Folders2.Contains(tmpRdoStoreID2) Then
                If TreeViewFolders1.Nodes.Count > 0 Then Folders1.Add(TreeViewFolders1.Nodes(0).Name)
                If TreeViewFolders2.Nodes.Count > 0 Then Folders2.Add(TreeViewFolders2.Nodes(0).Name)
            End If
            TreeViewFolders1.IgnoreEvents = True
            TreeViewFolders2.IgnoreEvents = True
            CheckCheckedFolders(Folders1, TreeViewFolders1)
            CheckCheckedFolders(Folders2, TreeViewFolders2)
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_CheckPrevious()")
        Finally
            TreeViewFolders1.IgnoreEvents = False
            TreeViewFolders2.IgnoreEvents = False
        End Try
    End Sub

    Private Sub SetLastSyncTime(ByVal d As Date)
        If d = Date.MinValue Then
            LabelLastSync.Text = LanguageHelper.GetString(Me.Name, "LabelLastSync.Never")
        Else
            LabelLastSync.Text = String.Format(LanguageHelper.GetString(Me.Name, "LabelLastSync.Text"), d)
        End If
    End Sub

    ''' <summary>
    ''' Starts Timer1 for the schedule chosen in the settings: hourly syncs tick at their interval,
    ''' the daily, weekly and monthly ones check the time every minute.
    ''' </summary>
    Public Sub SetTimer()
        Try
            Timer1.Stop()
            With SettingsFormSettings.Default
                If .UpdateManually Then Exit Sub
                If .UpdateHourly Then
                    Timer1.Interval = CInt(.EverySeconds * 1000)
                ElseIf .UpdateDaily Or .UdateWeekly Or .UpdateMonthly Then
                    Timer1.Interval = 60000
                Else
                    Exit Sub
                End If
            End With
            Timer1.Start()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_SetTimer()")
        End Try
    End Sub

    Private Sub VisibleFromTheTop(ByVal tree As FTTreeView)
        If tree.Nodes.Count > 0 Then
            tree.Nodes(0).Expand()
            tree.TopNode = tree.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Run when the trial ends: the program starts again with the arguments it was started with.
    ''' </summary>
    Private Sub ApplicationRestart()
        NotifyIconTray.Visible = False
        Application.Restart()
    End Sub

    ''' <summary>
    ''' A second launch shows the running window, as a click on the tray icon does.
    ''' </summary>
    Public Sub HandleNextInstace()
        NotifyIconTray_MouseClick(NotifyIconTray, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

#End Region

#Region " Menus, tray and schedule "

    ''' <summary>
    ''' Set by the Exit commands: closing the window otherwise only hides it in the tray.
    ''' </summary>
    Private ExitRequested As Boolean = False

    Private Sub ButtonPST1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPST1.Click, OpenPST1LeftSideToolStripMenuItem.Click
        ButtonPressed = 1
        OpenFileDialog1.ShowDialog(Me)
    End Sub

    Private Sub ButtonPST2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPST2.Click, OpenPST2RightSideToolStripMenuItem.Click
        ButtonPressed = 2
        OpenFileDialog1.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Synchronizes the second PST with the first PST (SyncDirection = 2)
    ''' </summary>
    Private Sub ButtonLeftSync_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonLeftSync.Click, LeftSyncToolStripMenuItem.Click
        Try
            ShowOpenPSTWarning = True
            StartSynchronization(FTSyncDirection.RightToLeft)
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_ButtonLeftSync_Click()")
        End Try
    End Sub

    Private Sub ButtonSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSettings.Click, SettingsToolStripMenuItem.Click
        Try
            If FormSettings.Visible Then
                FormSettings.BringToFront()
            Else
                FormSettings.ShowDialog(Me)
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_ButtonSettings_Click()")
        End Try
    End Sub

    Private Sub CloseAllPSTToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseAllPSTToolStripMenuItem.Click
        Try
            ClearPST(1)
            ClearPST(2)
            FTStoreProvider.Reset()
            NonPSTState()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_CloseAllPSTToolStripMenuItem_Click()")
        End Try
    End Sub

    Private Sub ShowOnlyMarkedFoldersToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowOnlyMarkedFoldersToolStripMenuItem.Click
        CheckBoxMarked4Sync.Checked = Not CheckBoxMarked4Sync.Checked
    End Sub

    Private Sub OpenSync2PSTToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenSync2PSTToolStripMenuItem.Click
        HandleNextInstace()
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        If oLib4Team IsNot Nothing Then oLib4Team.ShowContextHelp("overview.htm")
    End Sub

    Private Sub ReportAProblemToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportAProblemToolStripMenuItem.Click
        If oLib4Team IsNot Nothing Then oLib4Team.ReportProblem()
    End Sub

    Private Sub ActivateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateToolStripMenuItem.Click
        If oLib4Team Is Nothing Then Exit Sub
        oLib4Team.Activate()
        ActivationState = oLib4Team.ActivationState
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutSync2PSTToolStripMenuItem.Click, AboutToolStripMenuItem.Click
        MessageBox.Show(Me, Application.ProductName & " " & Application.ProductVersion, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub FormMain_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ClientSizeChanged
        If Links IsNot Nothing Then Links.NormalizeTwice()
    End Sub

    ''' <summary>
    ''' Set by CheckParametres for a start with /min or /restart.
    ''' </summary>
    Private StartInTray As Boolean = False

    ''' <summary>
    ''' A start with /min or /restart stays in the tray. The window is hidden once Shown has
    ''' returned: hidden inside it, it is still mapped by a window manager and stays on screen.
    ''' </summary>
    Private Sub FormMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If StartInTray Then Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide))
    End Sub

    ''' <summary>
    ''' Closing the window hides it in the tray; only Exit, a restart or Windows ends the program.
    ''' </summary>
    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Not ExitRequested Then
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
            If _syncAgent IsNot Nothing AndAlso _syncAgent.IsBusy Then _syncAgent.CancelSynchronization()
            Timer1.Stop()
            NotifyIconTray.Visible = False
            FTMainSettings.Default.Save()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_FormClosing()")
        End Try
    End Sub

    ''' <summary>
    ''' Starts the scheduled sync in the last direction when the settings say it is due.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim Due As Boolean = False
        Try
            If SyncInProgress OrElse FormSettings.Visible Then Exit Sub
            Dim Days As Integer = (Now.Date - LastSyncTime.Date).Days
            With SettingsFormSettings.Default
                If .UpdateHourly Then
                    Due = True
                ElseIf .UpdateDaily Or .UdateWeekly Then
                    Due = (.Time1Bool AndAlso IsTimeNow(.Time1)) OrElse (.Time2Bool AndAlso IsTimeNow(.Time2)) OrElse (.Time3Bool AndAlso IsTimeNow(.Time3))
                    If .UpdateDaily Then
                        Due = Due AndAlso (Days = 0 OrElse Days >= .EveryLeft)
                    Else
                        Dim WeekDays() As Boolean = {.Sun, .Mon, .Tue, .Wed, .Thu, .Fri, .Sat}
                        Due = Due AndAlso WeekDays(Now.DayOfWeek) AndAlso (Days < 7 OrElse Days >= 7 * .EveryLeft)
                    End If
                ElseIf .UpdateMonthly Then
                    Due = Now.Day = Math.Min(CInt(.EveryLeft), Date.DaysInMonth(Now.Year, Now.Month)) AndAlso IsTimeNow(.TimeMonth)
                End If
            End With
            If Due Then StartSynchronization(LastSyncDirection)
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_Timer1_Tick()")
        End Try
    End Sub

    Private Function IsTimeNow(ByVal Time As Date) As Boolean
        Return Time.Hour = Now.Hour AndAlso Time.Minute = Now.Minute
    End Function

#End Region

End Class
