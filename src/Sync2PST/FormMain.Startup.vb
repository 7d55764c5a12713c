' Handles the main window's startup and its switch between idle and running states. Loading
' registers for restart, reads the command line, fills the texts and initializes, then reopens the
' left and right PST stores saved in settings. When neither store loaded, it offers the default
' Outlook store. The folder-selection helpers prune a tree view down to checked folders and
' collect checked node names recursively. The sync buttons either call StartSynchronization or
' cancel a busy SyncAgent, and HideEnabledElements swaps the interface between idle and running
' layouts.
Imports Microsoft.Win32

Imports Redemption

Imports JaldaRel.Database
Imports JaldaRel.FileSystem
Imports JaldaRel.Helpers
Imports JaldaRel.Licensing
Imports JaldaRel.Outlook
Imports JaldaRel.StoreAccess
Imports JaldaRel.UI
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.Security

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Folder Selection "

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Builds a the checked structure of a given Folder Tree
    ''' </summary>
    ''' <param name="myTreeNode">The FolderNode structure that will be searched for checked entries</param>
    ''' <param name="myCollection">A Reference to the collection where all the checked folders will be added</param>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Function BuildCheckedFolderCollectionDeep(ByRef myTreeNode As TreeNode, ByRef myCollection As Collection) As Boolean

        Dim myItem As TreeNode

        Try
100:        For Each myItem In myTreeNode.Nodes
110:            If myItem.Checked Then
                    ' Only checked nodes are added, by their Name key, but recursion still
                    ' descends into unchecked ones, so a checked grandchild under an unchecked
                    ' parent is found. Order is depth-first pre-order: for a checked Inbox with a
                    ' checked child Work, Inbox is added before Work.
                    myCollection.Add(myItem.Name)
                End If

120:            BuildCheckedFolderCollectionDeep(myItem, myCollection)
                ' Lets other UI messages run during long walks, so the window stays responsive
                ' while the collection is only partly filled.
                Application.DoEvents()
            Next

        Catch ex As Exception
            ' Failures are logged and swallowed; names added before the error stay in the caller's
            ' collection.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_BuildCheckedFolderCollectionDeep()")
        Finally
            myItem = Nothing
        End Try

    End Function

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Hides the unchecked Folders in a certain treeview
    ''' </summary>
    ''' <param name="thisTreeView">the referenced treeview where unchecked nodes will be hidden</param>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub HideUncheckedFolders(ByRef thisTreeView As FTTreeView)

        Dim tmpNode As TreeNode

        ' Root nodes are never removed here; CheckChilds prunes only their descendants, so each
        ' store root stays visible even with nothing checked.
        Try
100:        If thisTreeView IsNot Nothing Then
                ' The view is hidden while nodes are removed and expanded, so it does not repaint
                ' after each change.
                thisTreeView.Visible = False
110:            For Each tmpNode In thisTreeView.Nodes
120:                If tmpNode IsNot Nothing Then
130:                    CheckChilds(tmpNode)
                    Else
                        ' A Nothing entry aborts the whole pass; the Catch below logs it and
                        ' rethrows.
                        Throw New Exception("Node Is Nothing")
                    End If

                    Application.DoEvents()
                Next
                Application.DoEvents()
            Else
                Throw New Exception("thisTreeView Is Nothing")
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_HideUncheckedFolders()")
            ' Rethrows a plain exception after logging so the caller stops.
            Throw New Exception("Error have been already logged in FormMain_HideUncheckedFolders()")
        Finally
            ' Runs on both paths so a pruning error does not leave the view hidden.
            thisTreeView.Visible = True
            tmpNode = Nothing
        End Try

    End Sub

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Checks if the Folders of a Tree have subfolders which are not checked, if true = deletes them
    ''' </summary>
    ''' <param name="ThisTreeNode">the referenced structure of a treeview folder</param>
    ''' <returns>True if a subfolder is checked, errors otherwise</returns>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Function CheckChilds(ByRef ThisTreeNode As TreeNode) As Boolean

        ' Holds the live child count; it is lowered on each removal so the loop stops at the
        ' current end of Nodes.
        Dim tmpCount As Integer
        Dim tmpNode As TreeNode

        ' Returns True when any child is checked or keeps a checked descendant; a node with no
        ' children returns False. Each child that is unchecked and has nothing checked below is
        ' removed, and each kept child is expanded. Example with children A (unchecked, nothing
        ' checked below), B (checked), C: at i=0 A is removed, tmpCount drops from 3 to 2 and i
        ' goes back to -1, so Next visits B at index 0 and C at index 1; then i=2 meets tmpCount
        ' and the loop exits.
        Try
100:        If ThisTreeNode IsNot Nothing Then
110:            tmpCount = ThisTreeNode.Nodes.Count
            Else
                ' Nothing here is treated as an error, not as an empty result; it is logged and
                ' rethrown like the other faults in this method.
                Throw New Exception("ThisTreeNode Is Nothing")
            End If

            ' A VB For loop reads its upper bound once, so To tmpCount keeps the starting count;
            ' the Exit For guard below compares against the lowered count instead, and it also
            ' cuts off the extra pass at i = tmpCount.
            Dim i As Integer = 0
120:        For i = 0 To tmpCount
130:            If i >= tmpCount Then Exit For
140:            tmpNode = ThisTreeNode.Nodes(i)

150:            If tmpNode IsNot Nothing Then
160:                If tmpNode.Checked Then
170:                    CheckChilds = True
                    End If
180:                If CheckChilds(tmpNode) = False Then
190:                    With tmpNode
200:                        If .Checked = False Then
210:                            .Remove()
220:                            tmpCount -= 1
230:                            If i >= 0 Then i -= 1
                            Else
                                ' A checked node with no checked descendant is kept and expanded,
                                ' even when it has no children.
                                If .IsExpanded = False Then .Expand()
240:                            CheckChilds = True
                            End If
                        End With
                    Else
                        ' The recursive call returned True, so this node has a checked descendant;
                        ' it is kept and expanded so the checked folder is in view.
                        If tmpNode.IsExpanded = False Then tmpNode.Expand()
250:                    CheckChilds = True
                    End If
                Else
                    ' A Nothing child stops the pass; nodes removed before it stay removed.
                    Throw New Exception("tmpNode Is Nothing")
                End If

                Application.DoEvents()
            Next
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_CheckChilds()")
            ' Each recursion level catches the exception from the level below, logs its message
            ' and throws again, so one fault yields one log entry per level.
            Throw New Exception("Error have been already logged in FormMain_CheckChilds()")
        Finally
            tmpNode = Nothing
        End Try

    End Function

#End Region

#Region " Stop Synchronization "

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Closes the program
    ''' </summary>
    ''' <remarks>the rest is handled by the formClosing event</remarks>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub ButtonExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonExit.Click, ExitToolStripMenuItem.Click, ExitToolStripMenuItem1.Click

        ' Errors here are ignored without logging.
        Try
            ' Set before Close so it is already True when the closing events run.
            ExitRequested = True
            Me.Close()
        Catch ex As Exception
        End Try

    End Sub

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Starts the synchronization or stops the running one
    ''' </summary>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub ButtonStopSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStopSync.Click

        Try
            ' Tag 0 is taken as the idle state, where the button starts a run in the last used
            ' direction; any other Tag value means a run is under way and the click cancels it.
            If ButtonStopSync.Tag = 0 Then
                ' Re-arms the open-PST prompt for a run started by hand, in the same way as the
                ' direction buttons.
                ShowOpenPSTWarning = True
                StartSynchronization(LastSyncDirection)
            Else
                ' Cancelling only when SyncAgent is busy makes a click that arrives after the run
                ' has ended do nothing.
                If SyncAgent.IsBusy Then
                    SyncAgent.CancelSynchronization()
                End If
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_ButtonStopSync_Click()")
        End Try

    End Sub

#End Region

#Region " VISUAL SELECTION MANAGEMENT "

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Sets every button and menuitem state to enabled/disabled
    ''' </summary>
    ''' <param name="Value">Determines which state has to be set</param>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub HideEnabledElements(ByVal Value As Boolean)

        Try
            ' Value False disables every way of changing stores, settings, direction or the folder
            ' trees during a run; ButtonStopSync is not touched, so it stays usable to stop the
            ' run.
            ButtonPST1.Enabled = Value
            ButtonPST2.Enabled = Value

            Me.OpenPST1LeftSideToolStripMenuItem.Enabled = Value
            Me.OpenPST2RightSideToolStripMenuItem.Enabled = Value
            Me.CloseAllPSTToolStripMenuItem.Enabled = Value
            Me.ExitToolStripMenuItem.Enabled = Value
            Me.ExitToolStripMenuItem1.Enabled = Value

            ButtonSync.Enabled = Value
            Me.SynchronizeToolStripMenuItem.Enabled = Value
            Me.LeftSyncToolStripMenuItem.Enabled = Value
            Me.RightSyncToolStripMenuItem.Enabled = Value
            ButtonLeftSync.Enabled = Value
            ButtonRightSync.Enabled = Value

            ButtonSettings.Enabled = Value
            Me.SettingsToolStripMenuItem1.Enabled = Value
            Me.SettingsToolStripMenuItem.Enabled = Value

            CheckBoxMarked4Sync.Enabled = Value
            Me.ShowOnlyMarkedFoldersToolStripMenuItem.Enabled = Value

            ' Processes pending messages so the button changes are drawn before the tree views and
            ' status texts change.
            Application.DoEvents()

            TreeViewFolders1.Enabled = Value
            TreeViewFolders2.Enabled = Value

            If Value Then
                'initializes the system for synchronization
                LabelStatus.Visible = False
                ' The start caption and the direction picture come back, so the button reads as
                ' Start again; the tray menu item mirrors its text and image.
                ButtonStopSync.Text = LanguageHelper.GetString(Me.Name, "ButtonStopSync.Text.Start")
                ButtonStopSync.Image = PictureBoxDirection.Image
                Me.StartSyncToolStripMenuItem.Image = PictureBoxDirection.Image
                StartSyncToolStripMenuItem.Text = ButtonStopSync.Text
                Me.ToolStripStatusLabel1.Text = LanguageHelper.GetString(Me.Name, "ToolStripStatusLabel1.Text")
                ' The tray tooltip copies the status text, so both show the same language string.
                Me.NotifyIconTray.Text = ToolStripStatusLabel1.Text
                ProgressBar1.Visible = False
                LabelLastSync.Visible = True
            Else
                'starts a synchronization
                LabelStatus.Visible = True
                ProgressBar1.Visible = True
                LabelLastSync.Visible = False
                LabelSyncErrDescription.Visible = False
                ' The same button now reads as Stop with the stop picture; ButtonStopSync_Click
                ' tells the two states apart by Tag, not by this text.
                ButtonStopSync.Text = LanguageHelper.GetString(Me.Name, "ButtonStopSync.Text.Stop")
                ButtonStopSync.Image = My.Resources.sync2pst_stopsync
                Me.StartSyncToolStripMenuItem.Image = My.Resources.sync2pst_stopsync
                StartSyncToolStripMenuItem.Text = ButtonStopSync.Text
                Me.ToolStripStatusLabel1.Text = LanguageHelper.GetString(Me.Name, "ToolStripStatusLabel1.Text.InProgress")
                Me.NotifyIconTray.Text = ToolStripStatusLabel1.Text
            End If

            Application.DoEvents()

            ' Refresh repaints at once instead of waiting for the next paint message.
            ButtonStopSync.Refresh()
            StatusStrip1.Refresh()

            Application.DoEvents()

        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "HideEnabledElements()")
            ' Rethrows after logging so the caller learns the switch did not complete.
            Throw New Exception("Error have been already logged in HideEnabledElements()")
        End Try

    End Sub

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Sets the PST buttons and menuitems to enabled/disabled
    ''' </summary>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub EnableButtons(ByVal Value As Boolean)

        Try
            ' Touches only the store open and close controls, a subset of what HideEnabledElements
            ' toggles; the sync and settings controls keep their state.
            ButtonPST1.Enabled = Value
            ButtonPST2.Enabled = Value

            OpenPST1LeftSideToolStripMenuItem.Enabled = Value
            OpenPST2RightSideToolStripMenuItem.Enabled = Value
            CloseAllPSTToolStripMenuItem.Enabled = Value

        Catch ex As Exception
            ' Errors are logged and not rethrown, so callers go on.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "DisableButtons()")
        End Try

    End Sub

#End Region

#Region " INITIALIZING FIELDS "

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Initializes the program, the form.
    ''' </summary>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Keeps its default value unless the prompt is shown, and that default is not Yes, so the
        ' default store is not opened without asking. MessageBox.Show returns a DialogResult that
        ' is compared with MsgBoxResult.Yes; both enums give Yes the value 6.
        Dim MsgBoxOpenPST As MsgBoxResult

        ' First stage: its failures are logged and startup still goes on to the second Try.
        Try
            'Register for restart; the call exists only on Windows
            If IsVistaOrLater AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' A non-zero HRESULT means Windows did not register the restart; the /restart
                ' argument given here is what CheckParametres sees when the program is relaunched.
                If CInt(RegisterApplicationRestart("/restart", 10)) <> 0 Then
                    If ErrLog IsNot Nothing Then ErrLog.Log(Err, "Unable to register for restart.", "FormMain_Load()1")
                End If
            End If

            ' A control character is used as the path separator, so a backslash inside a folder
            ' name is not read as a level break in FullPath.
            TreeViewFolders1.PathSeparator = Chr(2)
            TreeViewFolders2.PathSeparator = Chr(2)

            'checks params
            CheckParametres()

            'THE LINKS MANAGER TO SAVE OR RETRIEVE SYNCHRONIZATION DEFINITION FROM XML
            Links = New FTLinksManager

            'Fill texts
            FillTexts()

        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_Load()")
        End Try

        ' Second stage: initialization and store loading. Its Finally calls SetTimer on every
        ' path, including the early Exit Sub.
        Try
            'this will be our basic initialization
100:        If Initialize() = False Then
                'there was a problem during file system cope with initialization
                EnableButtons(False)
                ' Leaves with the store buttons disabled; Finally still runs SetTimer.
                Exit Sub
            End If

            'hide buttons
            EnableButtons(False)

            'Loads the first and the second PST on the left and on the right side ------------------------------
110:        Dim tmpPSTPath As String = FTMainSettings.Default.PST1Path
120:        If tmpPSTPath <> "" Then
                ' Each side has its own Try, so a failure opening the left store still lets the
                ' right one load.
                Try
140:                OpenPST(TreeViewFolders1, tmpPSTPath, Links.FullPathLeft, FTMainSettings.Default.PST1Path, _
                            FTMainVariables.tmpRdoStoreID1, FTMainSettings.Default.StoreID1, False, "", FTStoreProvider.Password1, FTStoreProvider.StorePath1, False)
                Catch ex As Exception
                    If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_Shown_LoadPST1()")
                End Try
            End If
160:        tmpPSTPath = FTMainSettings.Default.PST2Path
170:        If tmpPSTPath <> "" Then
                ' Same call for the right side, with the second set of settings, store ID,
                ' password and store path.
                Try
190:                OpenPST(TreeViewFolders2, tmpPSTPath, Links.FullPathRight, FTMainSettings.Default.PST2Path, _
                            FTMainVariables.tmpRdoStoreID2, FTMainSettings.Default.StoreID2, False, "", FTStoreProvider.Password2, FTStoreProvider.StorePath2, False)
                Catch ex As Exception
                    If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_Shown_LoadPST2()")
                End Try
            End If

210:        OpenFileDialog1.FileName = "" 'initializes the component for next use: PST Selection

220:        If tmpRdoStoreID1 = "" Or tmpRdoStoreID2 = "" Then
235:            NonPSTState()

                ' The default Outlook store is offered only when neither side loaded; with one
                ' side loaded nothing is suggested.
                If tmpRdoStoreID1 = "" And tmpRdoStoreID2 = "" Then
                    Dim LocalPath As String = ""
                    ' A temporary Redemption session is used just to read the default store and
                    ' the Outlook version, and is released in Finally.
                    Dim tmpRDOSess As New RDOSession
                    Try
                        ' Logon uses the default profile. Afterwards OutlookVersion keeps only the
                        ' major part, so "16.0.0.1000" becomes "16"; a version without a dot makes
                        ' Substring throw, and the empty Catch ignores it.
                        tmpRDOSess.Logon()
                        ' The cast assumes the default store is a PST file; any other store type
                        ' throws, the empty Catch swallows it and LocalPath stays empty, so
                        ' nothing is offered.
                        LocalPath = CType(CType(tmpRDOSess.Stores, iRDOStores).DefaultStore, RDOPstStore).PstPath
150:                    OutlookVersion = tmpRDOSess.OutlookVersion.Substring(0, tmpRDOSess.OutlookVersion.IndexOf("."))
                    Catch
                    Finally
                        ' Logoff is guarded by LoggedOn because Logon may have failed; errors from
                        ' it are ignored so the COM release below still runs.
                        Try : If tmpRDOSess IsNot Nothing Then If tmpRDOSess.LoggedOn Then tmpRDOSess.Logoff()
                        Catch : End Try
                        ReleaseComObject(tmpRDOSess)
                        tmpRDOSess = Nothing
                    End Try

                    If Not String.IsNullOrEmpty(LocalPath) Then
                        ' The default store is not offered when its path is already configured for
                        ' either side, for instance when it failed to open earlier in this method.
                        If LocalPath <> FTMainSettings.Default.PST1Path And LocalPath <> FTMainSettings.Default.PST2Path Then
                            If File.Exists(LocalPath) Then
                                ' After a /min start CheckParametres has cleared this flag, so no
                                ' prompt appears; otherwise the prompt shows once and the flag is
                                ' then cleared.
                                If ShowOpenPSTWarning = True Then
260:                                MsgBoxOpenPST = MessageBox.Show(Me, LanguageHelper.GetString(Me.Name, "MsgBoxOpenDefaultPST"), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                                    ShowOpenPSTWarning = False
                                End If
270:                            If MsgBoxOpenPST = MsgBoxResult.Yes Then
                                    ' The default store is opened on the left side, with the left
                                    ' side's settings, store ID and password.
                                    OpenPST(TreeViewFolders1, LocalPath, Links.FullPathLeft, FTMainSettings.Default.PST1Path, FTMainVariables.tmpRdoStoreID1, FTMainSettings.Default.StoreID1, False, "", FTStoreProvider.Password1, FTStoreProvider.StorePath1, False)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'a synchro is possible
            If tmpRdoStoreID1 <> "" And tmpRdoStoreID2 <> "" Then
230:            DefinePSTSQL(FTMainVariables.tmpRdoStoreID1, FTMainVariables.tmpRdoStoreID2)
            End If
240:        CheckBoxMarked4Sync.Checked = FTMainSettings.Default.ShowCheckedOnly
245:        ShowOnlyMarkedFoldersToolStripMenuItem.Checked = CheckBoxMarked4Sync.Checked

        Catch ex As Exception
            ' A fault in this stage leaves the store buttons disabled.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_Shown()")
            EnableButtons(False)
        Finally
            ' SetTimer runs on success, on failure and on early exit alike.
            SetTimer()
        End Try

    End Sub

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' checks if "/min" is specified as a commandline argument and if it is the
    ''' application will start minimized with no taskbar icon
    ''' </summary>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub CheckParametres()

        Dim DelayTime As Integer

        Try
            'Starts the program from the start menu
            If My.Application.CommandLineArgs.Count > 0 Then
                ' Only the first argument is read, compared without regard to case; /min and
                ' /restart differ in the wait and in the prompt flag.
                If My.Application.CommandLineArgs(0).ToLower.Equals("/min") Then
                    ' The tray icon is hidden during the wait; Finally shows it again on every
                    ' path.
                    NotifyIconTray.Visible = False
                    ' The window waits in the tray: Shown hides it after Load. ShowInTaskbar stays,
                    ' since under Mono a change makes a new window, which runs Load again.
                    StartInTray = True
                    Me.Hide()
                    ' No open-PST prompt is shown after a /min start; FormMain_Load reads this
                    ' flag.
                    ShowOpenPSTWarning = False

                    DelayTime = 3 ' in minutes
                    ' 3 minutes × 60000 ms = 180000 ms; the sleep runs on the UI thread inside
                    ' Load, so the rest of startup waits the full time.
                    Threading.Thread.Sleep(DelayTime * 60000)
                ElseIf My.Application.CommandLineArgs(0).ToLower.Equals("/restart") Then
                    ' /restart, passed by the restart registration in FormMain_Load, starts in the
                    ' tray like /min but without the delay and without clearing the prompt flag.
                    NotifyIconTray.Visible = False
                    StartInTray = True
                    Me.Hide()
                End If
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_CheckParametres()")
        Finally
            NotifyIconTray.Visible = True
        End Try

    End Sub

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Maps the controls with their language values (Callable from language change too)
    ''' </summary>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub FillTexts()

        Try
            ' Each string is looked up by this form's Name plus a control key.
            Text = LanguageHelper.GetString(Me.Name, "Me.Text")

            ButtonPST1.Text = LanguageHelper.GetString(Me.Name, "ButtonPST1.Text")
            ButtonPST2.Text = LanguageHelper.GetString(Me.Name, "ButtonPST2.Text")
            ButtonSettings.Text = LanguageHelper.GetString(Me.Name, "ButtonSettings.Text")
            ButtonRightSync.Text = LanguageHelper.GetString(Me.Name, "ButtonRightSync.Text")
            ButtonLeftSync.Text = LanguageHelper.GetString(Me.Name, "ButtonLeftSync.Text")
            ButtonSync.Text = LanguageHelper.GetString(Me.Name, "ButtonSync.Text")
            CheckBoxMarked4Sync.Text = LanguageHelper.GetString(Me.Name, "CheckBoxMarked4Sync.Text")
            ' ButtonStopSync gets its plain caption here; HideEnabledElements later replaces it
            ' with the Start or Stop variant.
            ButtonStopSync.Text = LanguageHelper.GetString(Me.Name, "ButtonStopSync.Text")
            ButtonExit.Text = LanguageHelper.GetString(Me.Name, "ButtonExit.Text")

            LabelSyncDirection.Text = LanguageHelper.GetString(Me.Name, "LabelSyncDirection.Text")
            LabelSt.Text = LanguageHelper.GetString(Me.Name, "LabelSt.Text")
            ToolStripStatusLabel1.Text = LanguageHelper.GetString(Me.Name, "ToolStripStatusLabel1.Text")

            OpenFileDialog1.Title = LanguageHelper.GetString(Me.Name, "OpenFileDialog1.Text")

            'Menu Bar
            FileToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "FileToolStripMenuItem.Text")
            OpenPST1LeftSideToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "OpenPST1LeftSideToolStripMenuItem.Text")
            OpenPST2RightSideToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "OpenPST2RightSideToolStripMenuItem.Text")
            CloseAllPSTToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "CloseAllPSTToolStripMenuItem.Text")
            ExitToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "ExitToolStripMenuItem.Text")

            ToolsToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "ToolsToolStripMenuItem.Text")
            SettingsToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "SettingsToolStripMenuItem.Text")
            ShowOnlyMarkedFoldersToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "ShowOnlyMarkedFoldersToolStripMenuItem.Text")

            ActionsToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "ActionsToolStripMenuItem.Text")
            SynchronizeToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "SynchronizeToolStripMenuItem.Text")
            RightSyncToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "RightSyncToolStripMenuItem.Text")
            LeftSyncToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "LeftSyncToolStripMenuItem.Text")

            HelpToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "HelpToolStripMenuItem.Text")
            HelpToolStripMenuItem1.Text = LanguageHelper.GetString(Me.Name, "HelpToolStripMenuItem1.Text")
            ReportAProblemToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "ReportAProblemToolStripMenuItem.Text")

            ActivateToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "ActivateToolStripMenuItem.Text")
            AboutSync2PSTToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "AboutSync2PSTToolStripMenuItem.Text")

            'Traybar
            StartSyncToolStripMenuItem.Text = ButtonStopSync.Text
            ' The tray menu copies texts from controls filled above, so these lines must stay
            ' after their sources.
            SettingsToolStripMenuItem1.Text = SettingsToolStripMenuItem.Text
            OpenSync2PSTToolStripMenuItem.Text = LanguageHelper.GetString(Me.Name, "OpenSync2PSTToolStripMenuItem.Text")
            ExitToolStripMenuItem1.Text = ExitToolStripMenuItem.Text
            ' The tooltip follows the status label set earlier in this method.
            NotifyIconTray.Text = ToolStripStatusLabel1.Text

        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_FillTexts()")
            ' Rethrown after logging; the first Try in FormMain_Load catches it, logs again and
            ' startup continues.
            Throw New Exception("Error have been already logged in FormMain_FillTexts()")
        End Try

    End Sub

#End Region

#Region " SYNCHRONIZE MANUALLY "

    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    ''' <summary>
    ''' Synchronizes the first PST with the second PST (tmpSyncDirection = 1)
    ''' </summary>
    REM = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub ButtonRightSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRightSync.Click, RightSyncToolStripMenuItem.Click

        Try
            ' Re-arms the open-PST prompt for a run started by hand, as ButtonStopSync_Click does.
            ShowOpenPSTWarning = True
            ' Right here means toward the right side, so the direction passed is LeftToRight.
            StartSynchronization(FTSyncDirection.LeftToRight)
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the click handler never raises.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_ButtonRightSync_Click()")
        End Try

    End Sub

#End Region

End Class
