' Handles the main form's tray-menu, tray-icon and close events, and the progress and completion
' events of the background sync worker. A sync can run in two passes on the same FTSyncParams
' object, which travels through the worker's Result. When a pass ends with SyncAction
' ApplyChanges, the completion handler restarts the worker, sometimes after the user reviews
' changes in FormChanges. Any other successful pass reopens both stores in the folder trees and
' updates the last-sync display. Cancellation, errors and that final pass set a local cleanup
' flag, and the handler's Finally then clears the shared run state (SyncInProgress and
' ButtonStopSync.Tag).
Imports Microsoft.Win32
Imports JaldaRel.Helpers
Imports JaldaRel.Outlook
Imports JaldaRel.OutlookFilters
Imports JaldaRel.StoreAccess
Imports JaldaRel.UI
Imports JaldaRel.FileSystem
Imports Redemption

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the settings form is already showing, it is only brought forward. Otherwise it opens
    ''' modally, centred on the screen, and StartPosition is then set back to CenterParent so later
    ''' showings centre over their owner.
    ''' </summary>
    Private Sub SettingsToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem1.Click
        Try
            If FormSettings.Visible Then
                FormSettings.BringToFront()
            Else
                FormSettings.StartPosition = FormStartPosition.CenterScreen
                FormSettings.ShowDialog()
                FormSettings.StartPosition = FormStartPosition.CenterParent
            End If
        Catch ex As Exception
            ' ErrLog is checked because FormClosed sets it to Nothing, and handlers can still run
            ' after that.
            If (Not ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormMain_SettingsToolStripMenuItem1_Click()")
        End Try
    End Sub

    Private Sub StartSyncToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartSyncToolStripMenuItem.Click
        Try
            ' Tag works as a run flag: 0 means idle, and the completion handler's cleanup sets it
            ' back to 0. So this one menu item either starts a sync or stops the current one.
            If ButtonStopSync.Tag = 0 Then
                ' Arms the one-time message box for store-open failures in this run; the
                ' completion handler clears it after showing the message.
                ShowOpenPSTWarning = True
                Me.StartSynchronization(LastSyncDirection)
            Else
                ' The worker is cancelled only when it is busy, but _StopSync is raised either way
                ' so the stop request is still recorded.
                If SyncAgent.IsBusy Then SyncAgent.CancelSynchronization()
                _StopSync = True
            End If
        Catch ex As Exception
            If (Not ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormMain_StartSyncToolStripMenuItem_Click()")
        End Try
    End Sub

    Private Sub NotifyIconTray_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIconTray.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Once the trial has ended, clicking the tray icon does not restore the window.
                If ActivationState <> ActivationStateEnum.TrialEnd Then
                    ' Setting TopMost on and then off raises the form above other windows without
                    ' leaving it pinned on top.
                    Me.TopMost = True
                    Me.TopMost = False
                    Me.Show()
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
            If (Not ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormMain_NotifyIconTray_MouseClick()")
        End Try
    End Sub

    ''' <summary>
    ''' The inner Try swallows any failure while releasing oLib4Team. The Finally drops the
    ''' references to the collections, links, tray icon and log, then forces a collection and waits
    ''' so the finalizers of those objects run before closing finishes.
    ''' </summary>
    Private Sub FormMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Try
                oLib4Team = Nothing
            Catch
            End Try
        Catch
        Finally
            DefaultFolderCollection = Nothing
            NewItemsLeftCollection = Nothing
            NewItemsRightCollection = Nothing
            ModifiedItemsLeftCollection = Nothing
            ModifiedItemsRightCollection = Nothing
            DeletesLeftCollection = Nothing
            DeletesRightCollection = Nothing
            NewPairsCollection = Nothing
            Links = Nothing
            TrayIcon = Nothing
            oLib4Team = Nothing
            ErrLog = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Maps a direction value to its 16x16 icon. LeftToRight gives the right-arrow icon and
    ''' RightToLeft the left-arrow icon; 0, any other value and any exception all give the two-way
    ''' icon.
    ''' </summary>
    Private Function GetDirectionImage(ByVal Direction As Short) As Image
        Try
            Select Case Direction
                Case 0
                    Return My.Resources.sync2pst_sync2way_16x16
                Case FTSyncDirection.LeftToRight
                    Return My.Resources.sync2pst_syncright_16x16
                Case FTSyncDirection.RightToLeft
                    Return My.Resources.sync2pst_syncleft_16x16
                Case Else
                    Return My.Resources.sync2pst_sync2way_16x16
            End Select
        Catch
            Return My.Resources.sync2pst_sync2way_16x16
        End Try
    End Function

    Private Sub TreeViewFolders2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewFolders2.VisibleChanged
        ' Scrolls the second tree back to the top whenever it becomes visible while SecondExpanded
        ' is set.
        If TreeViewFolders2.Visible AndAlso SecondExpanded Then VisibleFromTheTop(TreeViewFolders2)
    End Sub

#Region " Sync EventHandlers "

    Private Sub _syncAgent_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _syncAgent.ProgressChanged
        Try
            ' This event handler is called in the main thread
            ' So we can access the UI

            If Me.InvokeRequired Then
                Dim args As Object() = New Object() {sender, e}
                Me.Invoke(New EventHandler(AddressOf _syncAgent_ProgressChanged), args)
            Else
                Dim p As Integer = e.ProgressPercentage

                ' Clamps the percentage to the bar's range before assigning it; for example, 130
                ' with Maximum 100 becomes 100. An out-of-range Value would throw.
                If p > ProgressBar1.Maximum Then
                    p = ProgressBar1.Maximum
                ElseIf p < ProgressBar1.Minimum Then
                    p = ProgressBar1.Minimum
                End If
                ProgressBar1.Value = p
                ProgressBar1.Refresh()

                ' Update only if status changed
                Dim newText As String = ""
                ' TryCast yields Nothing when UserState is not a string. The label is rewritten
                ' only when its text actually changes.
                newText = TryCast(e.UserState, String)
                If LabelStatus.Text <> newText Then LabelStatus.Text = newText
            End If
        Catch ex As Exception
            If (Not ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormMain_ProgressChanged()")
        End Try
    End Sub

    Private Sub _syncAgent_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _syncAgent.RunWorkerCompleted
        ' Stays False when the worker is restarted for the apply pass, so the form keeps its
        ' sync-in-progress state until the final pass.
        Dim cleanupSync As Boolean
        Try
            If Me.InvokeRequired Then
                Dim args As Object() = New Object() {sender, e}
                Me.Invoke(New EventHandler(AddressOf _syncAgent_RunWorkerCompleted), args)
            Else
                If e.Cancelled Then
                    If Not TrayIcon Is Nothing Then TrayIcon.SetIcon(TrayIconState.EMPTY_MODE)
                    cleanupSync = True
                ElseIf Not e.Error Is Nothing Then
                    cleanupSync = True
                    ' Open failures get a message chosen by cause: file-check failure first, then
                    ' specific error numbers for a locked file, access denied and a full disk,
                    ' else a generic text that includes the number.
                    Dim ex As FTOpenPSTException = TryCast(e.Error, FTOpenPSTException)
                    If Not ex Is Nothing Then
                        Dim s As String = ""
                        If ex.FileCheckEx Then
                            s = String.Format(LanguageHelper.GetString(Me.Name, "MsgOpenErr"), ex.PstPath, ex.FileCheckErr)
                        ElseIf ex.ErrorNumber = &H80040119 Then
                            s = String.Format(LanguageHelper.GetString(Me.Name, "MsgFileLocked"), ex.PstPath)
                        ElseIf ex.ErrorNumber = 5 Then
                            s = String.Format(LanguageHelper.GetString(Me.Name, "MsgAccessDenied"), ex.PstPath)
                        ElseIf ex.ErrorNumber = MAPI_E_NOT_ENOUGH_DISK Then
                            s = String.Format(LanguageHelper.GetString(Me.Name, "NoDiskSpace"))
                        Else
                            s = String.Format(LanguageHelper.GetString(Me.Name, "MsgCantOpen"), ex.PstPath, ex.ErrorNumber.ToString)
                        End If

                        ' The box appears at most once per user-started sync; only StartSync sets
                        ' the flag again.
                        If ShowOpenPSTWarning Then
                            MessageBox.Show(Me, s, Me.Text, MessageBoxButtons.OK)
                            ShowOpenPSTWarning = False
                        End If
                        If Not ErrLog Is Nothing Then ErrLog.Log(Err, s, "SyncAgent_RunWorkerCompleted()")
                        LabelSyncErrDescription.Text = s
                        ToolTipError.SetToolTip(LabelSyncErrDescription, s)
                    Else
                        ' Compares exact types, so an exception type derived from
                        ' OutOfMemoryException does not take this branch.
                        If GetType(OutOfMemoryException).Equals(e.Error.GetType) Then
                            LabelSyncErrDescription.Text = LanguageHelper.GetString(Me.Name, "SystemOutOfMemory")
                        Else
                            LabelSyncErrDescription.Text = LanguageHelper.GetString(Me.Name, "NoDiskSpace")
                        End If
                        ToolTipError.SetToolTip(LabelSyncErrDescription, LabelSyncErrDescription.Text)
                    End If

                    SetSyncErrorStatus()
                    If Not TrayIcon Is Nothing Then TrayIcon.SetIcon(TrayIconState.SYNC_ERROR_MODE)
                Else
                    ' Result carries the FTSyncParams from the finished pass; ApplyChanges means a
                    ' second pass must run to apply what was found.
                    Dim syncParams As FTSyncParams = CType(e.Result, FTSyncParams)
                    If syncParams.SyncAction = FTSyncParams.FTSyncAction.ApplyChanges Then
                        ' Resets the bar for the second pass.
                        ProgressBar1.Value = 0
                        ProgressBar1.Maximum = 100
183:                    If SettingsFormSettings.Default.CheckShowChanges = True Then
                            If Not TrayIcon Is Nothing Then TrayIcon.SetIcon(TrayIconState.APPLY_CHANGES_MODE)
                            syncParams.ApplyAllChanges = True
                            SyncAgent.RunWorkerAsync(e.Result)
                        Else
                            ' With nothing found, the worker reruns with ApplyAllChanges False
                            ' without asking. Otherwise the user reviews the changes: OK applies
                            ' all of them, and any other result reruns with False.
                            If FTMainVariables.GetFoundItemsCount = 0 Then
                                syncParams.ApplyAllChanges = False
                                SyncAgent.RunWorkerAsync(syncParams)
                            Else
                                If Not TrayIcon Is Nothing Then TrayIcon.SetIcon(TrayIconState.EMPTY_MODE)
                                ' Read by FormChanges when it loads.
                                PSTNames = Links.GetPSTNames
                                Dim f As New FormChanges(syncParams.DefaulFolderCollection)
                                Dim res As DialogResult
                                res = f.ShowDialog
                                ' A form shown with ShowDialog is not disposed when it closes, so
                                ' it is disposed here.
                                f.Dispose()
                                If Not TrayIcon Is Nothing Then TrayIcon.SetIcon(TrayIconState.APPLY_CHANGES_MODE)
                                If res = DialogResult.OK Then
                                    syncParams.ApplyAllChanges = True
                                    SyncAgent.RunWorkerAsync(syncParams)
                                Else
                                    syncParams.ApplyAllChanges = False
                                    SyncAgent.RunWorkerAsync(syncParams)
                                End If
                            End If
                        End If
                    Else
                        ' Final pass: removes the indexing setting from both store paths, then
                        ' reopens both stores into their trees.
                        cleanupSync = True
                        PstIndexingDisabler.RemoveIndexing(syncParams.PstPathRight)
                        PstIndexingDisabler.RemoveIndexing(syncParams.PstPathLeft)
                        OpenPST(TreeViewFolders1, syncParams.PstPathLeft, Links.FullPathLeft, FTMainSettings.Default.PST1Path, FTMainVariables.tmpRdoStoreID1, FTMainSettings.Default.StoreID1, False, "", FTStoreProvider.Password1, FTStoreProvider.StorePath1, False)
                        OpenPST(TreeViewFolders2, syncParams.PstPathRight, Links.FullPathRight, FTMainSettings.Default.PST2Path, FTMainVariables.tmpRdoStoreID2, FTMainSettings.Default.StoreID2, False, "", FTStoreProvider.Password2, FTStoreProvider.StorePath2, False)

                        LabelStatus.Text = ""
230:                    CheckPrevious()

235:                    If CheckBoxMarked4Sync.Checked Then
                            ' When the marked-only filter is on but either tree is empty, the
                            ' filter and its menu check are turned off instead of hiding folders.
                            If TreeViewFolders1.Nodes.Count > 0 And TreeViewFolders2.Nodes.Count > 0 Then
240:                            HideUncheckedFolders(TreeViewFolders1)
250:                            HideUncheckedFolders(TreeViewFolders2)
                            Else
                                CheckBoxMarked4Sync.CheckState = CheckState.Unchecked
                                ShowOnlyMarkedFoldersToolStripMenuItem.Checked = False
                            End If
                        End If
                        ' The sync time from the worker updates both the last-sync label and
                        ' LastSyncTime; the error text is hidden and the label colour is reset.
                        Dim d As Date
                        d = syncParams.SyncTime
                        SetLastSyncTime(d)
                        LabelSyncErrDescription.Visible = False
                        LabelLastSync.ForeColor = Color.Black
                        LastSyncTime = d
                        PictureBoxDirection.Visible = True
160:                    PictureBoxDirection.Image = GetDirectionImage(syncParams.SyncDirection)
170:                    ButtonStopSync.Image = PictureBoxDirection.Image
180:                    StartSyncToolStripMenuItem.Image = PictureBoxDirection.Image

                        ' The tray returns to its idle icon after a completed sync.
                        If Not TrayIcon Is Nothing Then TrayIcon.SetIcon(TrayIconState.EMPTY_MODE)
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception in this handler also triggers the cleanup, so the form never stays
            ' stuck in sync mode.
            cleanupSync = True
            If (Not ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormMain_RunWorkerCompleted()")
        Finally
            If cleanupSync Then ' possible synching error
                SyncInProgress = False
                HideEnabledElements(True)
                NonPSTState()
                ' Resetting Tag to 0 lets the next StartSync click start a sync again.
                ButtonStopSync.Tag = 0
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reads IndexingThread from the application's key under HKEY_CURRENT_USER. A value that is
    ''' missing or unreadable gives True; a stored 1 gives True and any other number gives False.
    ''' </summary>
    Public Shared Function UseIndexingThread() As Boolean
        Dim b As Integer = 1
        If ReadRegistryValue(RegKeys.HKEY_CURRENT_USER, "Software\braveBex\Sync2PST", "IndexingThread", b) Then
            If b = 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Switches the three tray menu items together, so they are enabled or disabled as a group.
    ''' </summary>
    Private Sub EnableTrayMenu(ByVal enable As Boolean)

        StartSyncToolStripMenuItem.Enabled = enable
        SettingsToolStripMenuItem1.Enabled = enable
        OpenSync2PSTToolStripMenuItem.Enabled = enable
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are disposed only on an explicit Dispose; the base Dispose sits in Finally so
        ' it runs even if that throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
