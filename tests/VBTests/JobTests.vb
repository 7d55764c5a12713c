Imports JaldaRel.Database
Imports Redemption
Imports Sync2PST

''' <summary>
''' The jobs of the main window, its dialogs and the tray, driven through their own handlers on
''' stand-in PST files.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so every test gets its own
    ''' temporary folder and its PST files never collide with another test's files.
    ''' </summary>
    Private ReadOnly Folder As String = TempFolder()

    ''' <summary>
    ''' Each file gets an Inbox and a Calendar. The part after the bar does not show in the folder
    ''' name: the trees later list the folder only as "Calendar", next to an added "Deleted Items".
    ''' </summary>
    Private Function Pst(ByVal Name As String) As String
        Return MakePst(Path.Combine(Folder, Name & ".pst"), "Inbox", "Calendar|IPF.Appointment")
    End Function

#Region " Opening and closing PST files "

    <Fact>
    Public Sub OpensPstFilesFromTheButtonAndTheFileMenu()
        ' The main window starts with no files open, so the Sync button stays disabled until both
        ' sides hold a store.
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        WithMain("", "", Sub(Main)
            Assert.False(Main.ButtonSync.Enabled)
            ' The chosen path is queued before the click, because the open dialog is modal and
            ' blocks the click until it is answered.
            ChooseFile(Left)
            Main.ButtonPST1.PerformClick()
            ChooseFile(Right)
            Main.OpenPST2RightSideToolStripMenuItem.PerformClick()
            Assert.Equal("left", Main.TreeViewFolders1.Nodes(0).Text)
            Assert.Equal("right", Main.TreeViewFolders2.Nodes(0).Text)
            ' The right-hand path is written to the settings as soon as the file opens, without
            ' any explicit save step.
            Assert.Equal(Right, FTMainSettings.Default.PST2Path)
            Assert.True(Main.ButtonSync.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub CreatesAMissingFileAfterTheQuestionAndRefusesTheSameFileOnBothSides()
        ' new.pst does not exist yet, so opening it must raise the question whether to create it.
        Dim Right As String = Pst("right"), Created As String = Path.Combine(Folder, "new.pst")
        WithMain("", Right, Sub(Main)
            Dim Seen As New List(Of String)
            ' "Yes" answers the create question, and the store is then made with its default
            ' folders, which include Deleted Items.
            ChooseFile(Created, Sub() Answer("Yes", Seen))
            Main.ButtonPST1.PerformClick()
            Assert.True(File.Exists(Created))
            Assert.Equal(Created, FTMainSettings.Default.PST1Path)
            Assert.Contains("Deleted Items", ChildNames(Main.TreeViewFolders1.Nodes(0)))

            ' The right file is already open on the other side, so this attempt is refused with a
            ' message box, which "OK" dismisses.
            ChooseFile(Right, Sub() Answer("OK", Seen))
            Main.ButtonPST1.PerformClick()
            ' Two messages in total: the create question and the refusal. The left path stays on
            ' new.pst, so the refused file replaced nothing.
            Assert.Equal(2, Seen.Count)
            Assert.Equal(Created, FTMainSettings.Default.PST1Path)
        End Sub)
    End Sub

    <Fact>
    Public Sub AsksForThePasswordOfAProtectedFileAndSavesItWhenTicked()
        Dim Locked As String = Path.Combine(Folder, "locked.pst")
        Dim Creator As New RDOSession
        ' Logging on to a path with no file creates a Unicode store protected by the given
        ' password; logging off closes it so the form can open it again.
        Creator.LogonPstStore(Locked, TxStoreKind.skPstUnicode, "locked", "secret")
        Creator.Logoff()
        WithMain("", "", Sub(Main)
            ' The logon dialog is filled in from inside the file chooser's callback, because it
            ' only appears once the open begins.
            ChooseFile(Locked, Sub() WhenDialogShows(Sub(Logon)
                                                         AllControls(Logon).OfType(Of TextBox).First().Text = "secret"
                                                         ' Ticking the first check box asks for the password
                                                         ' to be saved, which the assertion below checks
                                                         ' through the password store.
                                                         AllControls(Logon).OfType(Of CheckBox).First().Checked = True
                                                         ClickButton(Logon, "OK")
                                                     End Sub))
            Main.ButtonPST2.PerformClick()
            Assert.Equal("locked", Main.TreeViewFolders2.Nodes(0).Text)
            Assert.Equal("secret", FTPasswordProvider.GetPassword(Locked))
        End Sub)
    End Sub

    <Fact>
    Public Sub CloseAllEmptiesBothSides()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        WithMain(Left, Right, Sub(Main)
            Main.CloseAllPSTToolStripMenuItem.PerformClick()
            ' Adding the two node counts checks both trees at once: the sum is zero only if each
            ' side is empty.
            Assert.Equal(0, Main.TreeViewFolders1.Nodes.Count + Main.TreeViewFolders2.Nodes.Count)
            ' Closing clears the stored left path as well, so the file is not reopened on the next
            ' start.
            Assert.Equal("", FTMainSettings.Default.PST1Path)
            Assert.False(Main.ButtonSync.Enabled)
        End Sub)
    End Sub

#End Region

#Region " Folders "

    <Fact>
    Public Sub TickingAFolderTicksItsPairAndShowOnlyMarkedFoldersHidesTheRest()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        WithMain(Left, Right, Sub(Main)
            Dim Inbox1 As TreeNode = Inbox(Main.TreeViewFolders1)
            Inbox1.Checked = True
            Dim Inbox2 As TreeNode = Inbox(Main.TreeViewFolders2)
            ' Folders are paired by name across the two stores, so ticking the left Inbox ticks
            ' the right Inbox too.
            Assert.True(Inbox2.Checked)

            ' The menu item and the CheckBoxMarked4Sync box stay in step, and with it on the right
            ' tree keeps only the ticked Inbox.
            Main.ShowOnlyMarkedFoldersToolStripMenuItem.PerformClick()
            Assert.True(Main.CheckBoxMarked4Sync.Checked)
            Assert.Equal({"Inbox"}, ChildNames(Main.TreeViewFolders2.Nodes(0)))
            Main.ShowOnlyMarkedFoldersToolStripMenuItem.PerformClick()
            ' A second click restores all three folders (Calendar, Deleted Items, Inbox), and the
            ' left tick survives the rebuild.
            Assert.Equal(3, Main.TreeViewFolders2.Nodes(0).Nodes.Count)
            Assert.True(Inbox(Main.TreeViewFolders1).Checked)

            ' Ticking a store's root ticks each of its child folders, and the pairing carries this
            ' over to every right-hand child.
            Main.TreeViewFolders1.Nodes(0).Checked = True
            Assert.True(Main.TreeViewFolders2.Nodes(0).Nodes.Cast(Of TreeNode).All(Function(n) n.Checked))
        End Sub)
    End Sub

#End Region

#Region " Synchronizing "

    Private Sub TickInbox(ByVal Main As FormMain)
        Inbox(Main.TreeViewFolders1).Checked = True
    End Sub

    Private Function Inbox(ByVal Tree As TreeView) As TreeNode
        ' Finds the Inbox by its text under the store's root node; First throws if no such child
        ' exists.
        Return Tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Inbox")
    End Function

    <Fact>
    Public Sub SyncsBothWaysAndShowsTheLastSyncTime()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        ' One item is placed on each side, so a two-way run must copy in both directions.
        AddItem(Left, "Inbox", "from left")
        AddItem(Right, "Inbox", "from right")
        WithMain(Left, Right, Sub(Main)
            TickInbox(Main)
            SyncBy(Main, Sub() Main.ButtonSync.PerformClick())
            Assert.Equal({"from left", "from right"}, ItemSubjects(Right, "Inbox"))
            Assert.Equal({"from left", "from right"}, ItemSubjects(Left, "Inbox"))
            ' The label only gets this prefix after a run that completes; the stop test below
            ' relies on that.
            Assert.StartsWith("Last synchronization: ", Main.LabelLastSync.Text)
            ' The folder's tick survives the run, so the next sync uses the same pair.
            Assert.True(Inbox(Main.TreeViewFolders1).Checked)
        End Sub)
    End Sub

    <Fact>
    Public Sub SyncsOneWayFromTheActionsMenuTheLeftButtonAndTheTrayMenu()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        AddItem(Left, "Inbox", "left 1")
        AddItem(Right, "Inbox", "right 1")
        WithMain(Left, Right, Sub(Main)
            TickInbox(Main)
            ' The Actions menu's right sync copies only from left to right, so "right 1" stays off
            ' the left side.
            SyncBy(Main, Sub() Main.RightSyncToolStripMenuItem.PerformClick())
            Assert.Equal({"left 1", "right 1"}, ItemSubjects(Right, "Inbox"))
            Assert.Equal({"left 1"}, ItemSubjects(Left, "Inbox"))

            ' The left button copies the other way, bringing "right 1" over to the left.
            SyncBy(Main, Sub() Main.ButtonLeftSync.PerformClick())
            Assert.Equal({"left 1", "right 1"}, ItemSubjects(Left, "Inbox"))

            AddItem(Right, "Inbox", "right 2")
            AddItem(Left, "Inbox", "left 2")
            ' The tray's start item copied "right 2" to the left but not "left 2" to the right,
            ' so, as these assertions show, it runs from right to left.
            SyncBy(Main, Sub() Main.StartSyncToolStripMenuItem.PerformClick())
            Assert.Contains("right 2", ItemSubjects(Left, "Inbox"))
            Assert.DoesNotContain("left 2", ItemSubjects(Right, "Inbox"))
        End Sub)
    End Sub

    <Fact>
    Public Sub StopEndsARunningSync()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        ' A hundred items keep the run busy long enough for the stop click to land before all of
        ' them are copied.
        For i As Integer = 1 To 100
            AddItem(Left, "Inbox", "mail " & i)
        Next
        WithMain(Left, Right, Sub(Main)
            TickInbox(Main)
            SyncBy(Main, Sub()
                             Main.ButtonSync.PerformClick()
                             ' While a run is going the stop button reads "Stop Sync"; clicking it
                             ' again ends the run.
                             Assert.Equal("Stop Sync", Main.ButtonStopSync.Text)
                             Main.ButtonStopSync.PerformClick()
                         End Sub)
            ' Fewer than 100 copied items proves the run stopped part way. The button text returns
            ' to "Start Sync", and the last-sync label is not updated.
            Assert.True(ItemSubjects(Right, "Inbox").Length < 100)
            Assert.Equal("Start Sync", Main.ButtonStopSync.Text)
            Assert.False(Main.LabelLastSync.Text.StartsWith("Last synchronization"))
        End Sub)
    End Sub

#End Region

#Region " Found Changes "

    Private Function ChangesLoaded(ByVal Dialog As Form) As Boolean
        ' The changes dialog fills its grid as it loads, so it is only handled once this status
        ' text appears; it is passed as the condition to WhenDialogShows.
        Return CType(Dialog, FormChanges).ToolStripStatusLabel1.Text = "Loading complete"
    End Function

    Private Function RowOf(ByVal Changes As FormChanges, ByVal Subject As String) As DataGridViewRow
        ' Returns the first row where any cell holds the subject. Calling Equals on the subject
        ' means a cell with no value simply fails to match instead of throwing.
        Return Changes.DataGridViewChanges.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) Subject.Equals(c.Value)))
    End Function

    <Fact>
    Public Sub FoundChangesOpensAnItemAndAppliesOnlyTheTickedChanges()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        AddItem(Left, "Inbox", "keep")
        AddItem(Right, "Inbox", "skip")
        ' The setting must change before the main window is made, so this test builds the window
        ' itself rather than going through WithMain.
        RunOnUiThread(Sub()
                          ' False lets the found-changes dialog appear. The Finally block sets it
                          ' back to True, so later tests sync without the dialog.
                          SettingsFormSettings.Default.CheckShowChanges = False
                          Dim Main As FormMain = ShowMain(Left, Right)
                          Try
                              TickInbox(Main)
                              Dim Opened As Boolean = False
                              WhenDialogShows(Sub(d)
                                                  Dim Changes As FormChanges = CType(d, FormChanges)
                                                  ' Two rows: "keep" going left to right and "skip"
                                                  ' going right to left.
                                                  Assert.Equal(2, Changes.DataGridViewChanges.Rows.Count)
                                                  Dim Skip As DataGridViewRow = RowOf(Changes, "skip")
                                                  Changes.DataGridViewChanges.ClearSelection()
                                                  ' Only the "skip" row is selected, so Open Item
                                                  ' shows that item, in a window titled with its
                                                  ' subject.
                                                  Skip.Selected = True
                                                  Changes.OpenItemToolStripMenuItem.PerformClick()
                                                  Dim Item As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "skip")
                                                  Opened = Item IsNot Nothing
                                                  If Opened Then Item.Close()
                                                  Changes.DataGridViewChanges.CurrentCell = Skip.Cells(0)
                                                  ' The tick box of column 0 is cleared through its
                                                  ' editing value. Raising the content-click event
                                                  ' afterwards lets the form take the change, as a
                                                  ' real click would.
                                                  CType(Skip.Cells(0), IDataGridViewEditingCell).EditingCellFormattedValue = False
                                                  Raise(Changes.DataGridViewChanges, "OnCellContentClick", New DataGridViewCellEventArgs(0, Skip.Index))
                                                  Changes.ButtonApply.PerformClick()
                                              End Sub, AddressOf ChangesLoaded)
                              SyncBy(Main, Sub() Main.ButtonSync.PerformClick())
                              Assert.True(Opened)
                              ' Only the still-ticked "keep" reached the right side; the unticked
                              ' "skip" was not copied to the left.
                              Assert.Equal({"keep", "skip"}, ItemSubjects(Right, "Inbox"))
                              Assert.Equal({"keep"}, ItemSubjects(Left, "Inbox"))
                          Finally
                              SettingsFormSettings.Default.CheckShowChanges = True
                              Main.Dispose()
                          End Try
                      End Sub)
    End Sub


    <Fact>
    Public Sub FoundChangesCanTurnTheDirectionOfAModifiedItem()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        AddItem(Left, "Inbox", "pair")
        WithMain(Left, Right, Sub(Main)
            TickInbox(Main)
            ' The first run copies "pair" to the right, so both sides hold one item each.
            SyncBy(Main, Sub() Main.ButtonSync.PerformClick())
            Dim Session As New RDOSession
            ' Single expects exactly one item in the left Inbox and throws otherwise.
            Dim Mail As RDOMail = Session.LogonPstStore(Left).IPMRootFolder.Folders("Inbox").Items.Cast(Of RDOMail).Single()
            ' Changing this field and saving leaves the left copy modified, so the next run lists
            ' it as a change.
            Mail.Fields(&H360003) = 1
            Mail.Save()
            Session.Logoff()
            SettingsFormSettings.Default.CheckShowChanges = False
            WhenDialogShows(Sub(d)
                                Dim Changes As FormChanges = CType(d, FormChanges)
                                ' Clicking column 6 of the row turns the change's direction, so
                                ' the right copy wins instead of the left.
                                Raise(Changes.DataGridViewChanges, "OnCellContentClick", New DataGridViewCellEventArgs(6, RowOf(Changes, "pair").Index))
                                Changes.ButtonApply.PerformClick()
                            End Sub, AddressOf ChangesLoaded)
            Try
                SyncBy(Main, Sub() Main.ButtonSync.PerformClick())
            Finally
                ' Restored in Finally so a failed sync cannot leave the dialog switched on for
                ' other tests.
                SettingsFormSettings.Default.CheckShowChanges = True
            End Try
            Session = New RDOSession
            ' The right item won, so the left one is personal no more.
            Assert.Equal(0, Session.LogonPstStore(Left).IPMRootFolder.Folders("Inbox").Items.Cast(Of RDOMail).Single().Sensitivity)
            Session.Logoff()
        End Sub)
    End Sub
    <Fact>
    Public Sub CancellingFoundChangesAppliesNothingAndDoNotShowAgainIsSaved()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        AddItem(Left, "Inbox", "new left")
        RunOnUiThread(Sub()
                          SettingsFormSettings.Default.CheckShowChanges = False
                          Dim Main As FormMain = ShowMain(Left, Right)
                          Try
                              TickInbox(Main)
                              WhenDialogShows(Sub(d)
                                                  Dim Changes As FormChanges = CType(d, FormChanges)
                                                  ' OnClick is raised directly, so the box toggles the
                                                  ' way a user click would and the form records "do
                                                  ' not show again".
                                                  Raise(Changes.CheckBoxShow, "OnClick", EventArgs.Empty)
                                                  Changes.ButtonCancel.PerformClick()
                                              End Sub, AddressOf ChangesLoaded)
                              SyncBy(Main, Sub() Main.ButtonSync.PerformClick())
                              ' Cancel applies nothing, so the new left item never reaches the
                              ' right. The setting is still saved as True, which hides the dialog
                              ' from now on.
                              Assert.Empty(ItemSubjects(Right, "Inbox"))
                              Assert.True(SettingsFormSettings.Default.CheckShowChanges)
                          Finally
                              SettingsFormSettings.Default.CheckShowChanges = True
                              Main.Dispose()
                          End Try
                      End Sub)
    End Sub

#End Region

#Region " Settings and schedule "

    <Fact>
    Public Sub SettingsSaveTheScheduleAndAFilterAndStartTheTimer()
        RunOnUiThread(Sub()
                          Dim Main As FormMain = ShowMain("", "")
                          Dim Seen As New List(Of String)
                          Try
                              ' All settings work is queued before ButtonSettings is clicked,
                              ' because the settings dialog is modal.
                              WhenDialogShows(Sub(d)
                                                  Dim Settings As FormSettings = CType(d, FormSettings)
                                                  Settings.RadioButtonAutomatically.Checked = True
                                                  Settings.RadioButtonHourly.Checked = True
                                                  Settings.ComboBoxTab1Every.SelectedIndex = 0
                                                  ' The answer is queued before Help is clicked, so
                                                  ' the message shown by Help is caught in Seen.
                                                  Answer("OK", Seen)
                                                  Settings.ButtonHelp.PerformClick()
                                                  ' The filter dialog's handler is registered before
                                                  ' the filters button is clicked. It ticks the box
                                                  ' and closes the filter dialog, then the settings
                                                  ' dialog, both with OK.
                                                  WhenDialogShows(Sub(Filters)
                                                                      CType(Filters, FormEmailFilters).CheckBoxExcludePrivate.Checked = True
                                                                      ClickButton(Filters, "OK")
                                                                      ClickButton(Settings, "OK")
                                                                  End Sub)
                                                  Settings.TabControl1.SelectedIndex = 1
                                                  Settings.ButtonEmailFilters.PerformClick()
                                              End Sub)
                              ' With no mail profile the categories cannot be read, and the saved ones stay.
                              SettingsEmailFilter.Default.SyncCatergoriesCheck = True
                              ' The category setting's name is spelled here exactly as the
                              ' settings class declares it.
                              SettingsEmailFilter.Default.SyncCetegoriesString = New Specialized.StringCollection From {"Work"}
                              Main.ButtonSettings.PerformClick()
                              Assert.Contains("Synchronization_Schedule.htm", Seen.Single())
                              ' Ticking "exclude private" is saved as SyncPrivate = False.
                              Assert.False(SettingsEmailFilter.Default.SyncPrivate)
                              Assert.Equal({"Work"}, SettingsEmailFilter.Default.SyncCetegoriesString.Cast(Of String)())
                              Assert.True(Main.Timer1.Enabled)
                              ' Hourly, with the first entry of the "every" list, gives 5 × 60 ×
                              ' 1000 = 300000 ms, which is five minutes.
                              Assert.Equal(5 * 60 * 1000, Main.Timer1.Interval)
                          Finally
                              ' These resets restore the defaults that the other tests assume,
                              ' whether or not the assertions passed.
                              SettingsFormSettings.Default.UpdateManually = True
                              SettingsEmailFilter.Default.SyncPrivate = True
                              SettingsEmailFilter.Default.SyncCatergoriesCheck = False
                              Main.Dispose()
                          End Try
                      End Sub)
    End Sub

    <Fact>
    Public Sub TheTimerStartsAnHourlySync()
        Dim Left As String = Pst("left"), Right As String = Pst("right")
        AddItem(Left, "Inbox", "scheduled")
        RunOnUiThread(Sub()
                          Dim Main As FormMain = ShowMain(Left, Right)
                          Try
                              TickInbox(Main)
                              SettingsFormSettings.Default.UpdateManually = False
                              SettingsFormSettings.Default.UpdateHourly = True
                              ' An interval of one second makes the timer fire almost at once
                              ' after SetTimer.
                              SettingsFormSettings.Default.EverySeconds = 1
                              Main.SetTimer()
                              ' The stop button's Tag serves as the running flag, as these waits
                              ' show: 1 once the timed run starts, 0 once it ends.
                              WaitFor(Function() CInt(Main.ButtonStopSync.Tag) = 1)
                              SettingsFormSettings.Default.UpdateManually = True
                              ' Switching back to manual and calling SetTimer again stops further
                              ' timed runs before the wait for the current one to finish.
                              Main.SetTimer()
                              WaitFor(Function() CInt(Main.ButtonStopSync.Tag) = 0)
                              Assert.Equal({"scheduled"}, ItemSubjects(Right, "Inbox"))
                          Finally
                              SettingsFormSettings.Default.UpdateManually = True
                              SettingsFormSettings.Default.UpdateHourly = False
                              Main.Dispose()
                          End Try
                      End Sub)
    End Sub

#End Region

#Region " Tray, licence and help "

    <Fact>
    Public Sub ClosingTheWindowKeepsItInTheTrayAndExitEndsIt()
        WithMain("", "", Sub(Main)
            Assert.NotNull(Main.NotifyIconTray.Icon)
            Dim Loads As Integer = 0
            ' The counter shows whether closing and reopening the window runs Load again.
            AddHandler Main.Load, Sub() Loads += 1
            ' Closing only hides the window to the tray. It is not disposed and Load does not run
            ' again.
            Main.Close()
            Assert.False(Main.IsDisposed)
            Assert.False(Main.Visible)
            Assert.Equal(0, Loads)
            ' The trial has ended, so the tray does not bring the window back.
            Main.OpenSync2PSTToolStripMenuItem.PerformClick()
            ' HandleNextInstace also leaves the window hidden, since the trial state blocks it
            ' from showing.
            Main.HandleNextInstace()
            Assert.False(Main.Visible)
            ' Only the tray's exit item really ends the window, which leaves it disposed.
            Main.ExitToolStripMenuItem1.PerformClick()
            Assert.True(Main.IsDisposed)
        End Sub)
    End Sub

    <Fact>
    Public Sub HelpReportActivateAndAboutGoThroughTheLicensingLibrary()
        WithMain("", "", Sub(Main)
            Dim Seen As New List(Of String)
            ' An OK answer is queued before each click, so Seen holds the four messages in menu
            ' order.
            For Each Item As ToolStripMenuItem In {Main.HelpToolStripMenuItem1, Main.ReportAProblemToolStripMenuItem, Main.ActivateToolStripMenuItem, Main.AboutSync2PSTToolStripMenuItem}
                Answer("OK", Seen)
                Item.PerformClick()
            Next
            Assert.Contains("overview.htm", Seen(0))
            Assert.Contains("not sent", Seen(1))
            Assert.Contains("refused", Seen(2))
            ' The refused activation leaves the state at TrialEnd.
            Assert.Equal(ActivationStateEnum.TrialEnd, CType(FTMainVariables.ActivationState, ActivationStateEnum))
            Assert.Contains("Sync2PST", Seen(3))
        End Sub)
    End Sub

    <Fact>
    Public Sub AfterTheTrialASyncOfMoreThanThreeFolderPairsIsRefused()
        ' Four folders on each side give four pairs, one more than the trial limit of three.
        Dim Left As String = MakePst(Path.Combine(Folder, "left.pst"), "A", "B", "C", "D")
        Dim Right As String = MakePst(Path.Combine(Folder, "right.pst"), "A", "B", "C", "D")
        AddItem(Left, "A", "not copied")
        WithMain(Left, Right, Sub(Main)
            Dim Seen As New List(Of String)
            ' Ticking the root ticks all four folders, so the sync would cover four pairs.
            Main.TreeViewFolders1.Nodes(0).Checked = True
            Answer("OK", Seen)
            SyncBy(Main, Sub() Main.ButtonSync.PerformClick())
            ' The refusal may appear after the click returns, so the test waits for it before
            ' checking the text.
            WaitFor(Function() Seen.Count = 1)
            Assert.Contains("trial", Seen(0))
            ' The refused run copied nothing to the right.
            Assert.Empty(ItemSubjects(Right, "A"))
        End Sub)
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeOpenedIsReportedAndLogged()
        Dim Broken As String = Path.Combine(Folder, "broken.pst")
        ' Plain text in a .pst file makes the open fail inside the store library.
        File.WriteAllText(Broken, "not a store")
        WithMain("", "", Sub(Main)
            Dim Seen As New List(Of String)
            ChooseFile(Broken, Sub() Answer("OK", Seen))
            Main.ButtonPST1.PerformClick()
            ' The message names the file, and the tree stays empty.
            Assert.Contains(Broken, Seen.Single())
            ' The store's own error number is shown.
            Assert.Contains(CStr(&H8004011B), Seen.Single())
            Assert.Equal(0, Main.TreeViewFolders1.Nodes.Count)
            ' The failure is also written to the log file, tagged with the method name.
            Assert.Contains("FormMain_OpenPST()", File.ReadAllText(FTMainVariables.oLib4Team.LogFile))
        End Sub)
    End Sub

#End Region

End Class
