Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TreeViewFolders2 = New JaldaRel.UI.FTTreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeViewFolders1 = New JaldaRel.UI.FTTreeView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.LinkLabelPST1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelPST2 = New System.Windows.Forms.LinkLabel()
        Me.LabelLastSync = New System.Windows.Forms.Label()
        Me.CheckBoxMarked4Sync = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenPST1LeftSideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenPST2RightSideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllPSTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowOnlyMarkedFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SynchronizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RightSyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeftSyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportAProblemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutSync2PSTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.LabelSt = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelSyncDirection = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIconTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStripTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.StartSyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenSync2PSTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LabelSyncErrDescription = New System.Windows.Forms.Label()
        Me.PictureBoxDirection = New System.Windows.Forms.PictureBox()
        Me.ButtonStopSync = New System.Windows.Forms.Button()
        Me.ButtonPST1 = New System.Windows.Forms.Button()
        Me.ButtonRightSync = New System.Windows.Forms.Button()
        Me.ButtonPST2 = New System.Windows.Forms.Button()
        Me.ButtonLeftSync = New System.Windows.Forms.Button()
        Me.ButtonSync = New System.Windows.Forms.Button()
        Me.ButtonSettings = New System.Windows.Forms.Button()
        Me.ToolTipError = New System.Windows.Forms.ToolTip(Me.components)
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ContextMenuStripTray.SuspendLayout()
        CType(Me.PictureBoxDirection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'ProgressBar1
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(58, 490)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 13)
        Me.ProgressBar1.TabIndex = 1
        Me.ProgressBar1.Visible = False
        'TreeViewFolders2
        Me.TreeViewFolders2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.TreeViewFolders2.CheckBoxes = True
        Me.TreeViewFolders2.IgnoreEvents = False
        Me.TreeViewFolders2.ImageIndex = 0
        Me.TreeViewFolders2.ImageList = Me.ImageList1
        Me.TreeViewFolders2.Location = New System.Drawing.Point(339, 101)
        Me.TreeViewFolders2.Name = "TreeViewFolders2"
        Me.TreeViewFolders2.SelectedImageIndex = 0
        Me.TreeViewFolders2.Size = New System.Drawing.Size(215, 291)
        Me.TreeViewFolders2.TabIndex = 16
        'ImageList1
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "personal_folders_home_16x16.ico")
        Me.ImageList1.Images.SetKeyName(1, "personal_folders_storage_16x16.ico")
        Me.ImageList1.Images.SetKeyName(2, "mail_16x16.ico")
        Me.ImageList1.Images.SetKeyName(3, "deleted_items_16x16.ico")
        Me.ImageList1.Images.SetKeyName(4, "drafts_16x16.ico")
        Me.ImageList1.Images.SetKeyName(5, "inbox_16x16.ico")
        Me.ImageList1.Images.SetKeyName(6, "junk_email_16x16.ico")
        Me.ImageList1.Images.SetKeyName(7, "outbox_16x16.ico")
        Me.ImageList1.Images.SetKeyName(8, "sent_items_16x16.ico")
        Me.ImageList1.Images.SetKeyName(9, "mail_16x16.ico")
        Me.ImageList1.Images.SetKeyName(10, "calendar_16x16.ico")
        Me.ImageList1.Images.SetKeyName(11, "contact_16x16.ico")
        Me.ImageList1.Images.SetKeyName(12, "task_16x16.ico")
        Me.ImageList1.Images.SetKeyName(13, "journal_16x16.ico")
        Me.ImageList1.Images.SetKeyName(14, "note_16x16.ico")
        Me.ImageList1.Images.SetKeyName(15, "post_16x16.ico")
        Me.ImageList1.Images.SetKeyName(16, "search_folders_16x16.ico")
        Me.ImageList1.Images.SetKeyName(17, "mail_16x16.ico")
        Me.ImageList1.Images.SetKeyName(18, "dist_list_16x16.ico")
        'TreeViewFolders1
        Me.TreeViewFolders1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeViewFolders1.CheckBoxes = True
        Me.TreeViewFolders1.IgnoreEvents = False
        Me.TreeViewFolders1.ImageIndex = 0
        Me.TreeViewFolders1.ImageList = Me.ImageList1
        Me.TreeViewFolders1.ItemHeight = 16
        Me.TreeViewFolders1.Location = New System.Drawing.Point(12, 101)
        Me.TreeViewFolders1.Name = "TreeViewFolders1"
        Me.TreeViewFolders1.PathSeparator = "¶"
        Me.TreeViewFolders1.SelectedImageIndex = 0
        Me.TreeViewFolders1.Size = New System.Drawing.Size(215, 291)
        Me.TreeViewFolders1.TabIndex = 15
        'OpenFileDialog1
        Me.OpenFileDialog1.CheckFileExists = False
        Me.OpenFileDialog1.Filter = "PST Files (*.pst)|*.pst"
        'LinkLabelPST1
        Me.LinkLabelPST1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabelPST1.AutoSize = True
        Me.LinkLabelPST1.Location = New System.Drawing.Point(9, 407)
        Me.LinkLabelPST1.Name = "LinkLabelPST1"
        Me.LinkLabelPST1.Size = New System.Drawing.Size(0, 13)
        Me.LinkLabelPST1.TabIndex = 24
        'LinkLabelPST2
        Me.LinkLabelPST2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LinkLabelPST2.AutoSize = True
        Me.LinkLabelPST2.Location = New System.Drawing.Point(336, 407)
        Me.LinkLabelPST2.Name = "LinkLabelPST2"
        Me.LinkLabelPST2.Size = New System.Drawing.Size(0, 13)
        Me.LinkLabelPST2.TabIndex = 25
        'LabelLastSync
        Me.LabelLastSync.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastSync.AutoSize = True
        Me.LabelLastSync.Location = New System.Drawing.Point(58, 490)
        Me.LabelLastSync.Name = "LabelLastSync"
        Me.LabelLastSync.Size = New System.Drawing.Size(0, 13)
        Me.LabelLastSync.TabIndex = 26
        'CheckBoxMarked4Sync
        Me.CheckBoxMarked4Sync.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMarked4Sync.Location = New System.Drawing.Point(12, 436)
        Me.CheckBoxMarked4Sync.Name = "CheckBoxMarked4Sync"
        Me.CheckBoxMarked4Sync.Size = New System.Drawing.Size(245, 30)
        Me.CheckBoxMarked4Sync.TabIndex = 27
        Me.CheckBoxMarked4Sync.Text = "Show only folders marked for Sync"
        Me.CheckBoxMarked4Sync.UseVisualStyleBackColor = True
        'MenuStrip1
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ActionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(566, 24)
        Me.MenuStrip1.TabIndex = 28
        Me.MenuStrip1.Text = "MenuStrip1"
        'FileToolStripMenuItem
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenPST1LeftSideToolStripMenuItem, Me.OpenPST2RightSideToolStripMenuItem, Me.CloseAllPSTToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        'OpenPST1LeftSideToolStripMenuItem
        Me.OpenPST1LeftSideToolStripMenuItem.Image = My.Resources.Resources.PST_16x16
        Me.OpenPST1LeftSideToolStripMenuItem.Name = "OpenPST1LeftSideToolStripMenuItem"
        Me.OpenPST1LeftSideToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.OpenPST1LeftSideToolStripMenuItem.Text = "Open PST 1 (left side)..."
        'OpenPST2RightSideToolStripMenuItem
        Me.OpenPST2RightSideToolStripMenuItem.Image = My.Resources.Resources.PST_16x16
        Me.OpenPST2RightSideToolStripMenuItem.Name = "OpenPST2RightSideToolStripMenuItem"
        Me.OpenPST2RightSideToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.OpenPST2RightSideToolStripMenuItem.Text = "Open PST 2 (right side)..."
        'CloseAllPSTToolStripMenuItem
        Me.CloseAllPSTToolStripMenuItem.Name = "CloseAllPSTToolStripMenuItem"
        Me.CloseAllPSTToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.CloseAllPSTToolStripMenuItem.Text = "Close All PST..."
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(201, 6)
        'ExitToolStripMenuItem
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        'ToolsToolStripMenuItem
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ToolStripSeparator2, Me.ShowOnlyMarkedFoldersToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        'SettingsToolStripMenuItem
        Me.SettingsToolStripMenuItem.Image = My.Resources.Resources.sync2pst_settings_16x16
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.SettingsToolStripMenuItem.Text = "Settings..."
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(212, 6)
        'ShowOnlyMarkedFoldersToolStripMenuItem
        Me.ShowOnlyMarkedFoldersToolStripMenuItem.Name = "ShowOnlyMarkedFoldersToolStripMenuItem"
        Me.ShowOnlyMarkedFoldersToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.ShowOnlyMarkedFoldersToolStripMenuItem.Text = "Show Only Marked Folders"
        'ActionsToolStripMenuItem
        Me.ActionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SynchronizeToolStripMenuItem, Me.ToolStripSeparator3, Me.RightSyncToolStripMenuItem, Me.LeftSyncToolStripMenuItem})
        Me.ActionsToolStripMenuItem.Name = "ActionsToolStripMenuItem"
        Me.ActionsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ActionsToolStripMenuItem.Text = "Actions"
        'SynchronizeToolStripMenuItem
        Me.SynchronizeToolStripMenuItem.Image = My.Resources.Resources.sync2pst_sync2way_16x16
        Me.SynchronizeToolStripMenuItem.Name = "SynchronizeToolStripMenuItem"
        Me.SynchronizeToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.SynchronizeToolStripMenuItem.Text = "Synchronize"
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(135, 6)
        'RightSyncToolStripMenuItem
        Me.RightSyncToolStripMenuItem.Image = My.Resources.Resources.sync2pst_syncright_16x16
        Me.RightSyncToolStripMenuItem.Name = "RightSyncToolStripMenuItem"
        Me.RightSyncToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.RightSyncToolStripMenuItem.Text = "Right Sync"
        'LeftSyncToolStripMenuItem
        Me.LeftSyncToolStripMenuItem.Image = My.Resources.Resources.sync2pst_syncleft_16x16
        Me.LeftSyncToolStripMenuItem.Name = "LeftSyncToolStripMenuItem"
        Me.LeftSyncToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.LeftSyncToolStripMenuItem.Text = "Left Sync"
        'HelpToolStripMenuItem
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.ToolStripSeparator4, Me.ReportAProblemToolStripMenuItem, Me.ActivateToolStripMenuItem, Me.ToolStripSeparator5, Me.AboutSync2PSTToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        'HelpToolStripMenuItem1
        Me.HelpToolStripMenuItem1.Image = My.Resources.Resources.helpQuestion2
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(175, 22)
        Me.HelpToolStripMenuItem1.Text = "Help"
        'ToolStripSeparator4
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(172, 6)
        'ReportAProblemToolStripMenuItem
        Me.ReportAProblemToolStripMenuItem.Name = "ReportAProblemToolStripMenuItem"
        Me.ReportAProblemToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ReportAProblemToolStripMenuItem.Text = "Report a problem..."
        'ActivateToolStripMenuItem
        Me.ActivateToolStripMenuItem.Name = "ActivateToolStripMenuItem"
        Me.ActivateToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ActivateToolStripMenuItem.Text = "Activate..."
        'ToolStripSeparator5
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(172, 6)
        'AboutSync2PSTToolStripMenuItem
        Me.AboutSync2PSTToolStripMenuItem.Image = My.Resources.Resources.sync2pst_1
        Me.AboutSync2PSTToolStripMenuItem.Name = "AboutSync2PSTToolStripMenuItem"
        Me.AboutSync2PSTToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.AboutSync2PSTToolStripMenuItem.Text = "About Sync2PST"
        'StatusStrip1
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 558)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(566, 22)
        Me.StatusStrip1.TabIndex = 33
        'ToolStripStatusLabel1
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(26, 17)
        Me.ToolStripStatusLabel1.Text = "Idle"
        'ButtonExit
        Me.ButtonExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExit.Location = New System.Drawing.Point(479, 523)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(75, 25)
        Me.ButtonExit.TabIndex = 34
        Me.ButtonExit.Text = "Exit"
        Me.ButtonExit.UseVisualStyleBackColor = True
        'LabelSt
        Me.LabelSt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelSt.AutoSize = True
        Me.LabelSt.Location = New System.Drawing.Point(12, 490)
        Me.LabelSt.Name = "LabelSt"
        Me.LabelSt.Size = New System.Drawing.Size(40, 13)
        Me.LabelSt.TabIndex = 35
        Me.LabelSt.Text = "Status:"
        'Label2
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label2.Location = New System.Drawing.Point(9, 477)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(545, 1)
        Me.Label2.TabIndex = 36
        'LabelSyncDirection
        Me.LabelSyncDirection.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LabelSyncDirection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSyncDirection.Location = New System.Drawing.Point(230, 395)
        Me.LabelSyncDirection.Name = "LabelSyncDirection"
        Me.LabelSyncDirection.Size = New System.Drawing.Size(106, 41)
        Me.LabelSyncDirection.TabIndex = 37
        Me.LabelSyncDirection.Text = "Last Sync " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Direction:"
        Me.LabelSyncDirection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'LabelStatus
        Me.LabelStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Location = New System.Drawing.Point(58, 506)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(0, 13)
        Me.LabelStatus.TabIndex = 39
        'Timer1
        Me.Timer1.Interval = 1000000
        'NotifyIconTray
        Me.NotifyIconTray.ContextMenuStrip = Me.ContextMenuStripTray
        Me.NotifyIconTray.Icon = CType(resources.GetObject("NotifyIconTray.Icon"), System.Drawing.Icon)
        'ContextMenuStripTray
        Me.ContextMenuStripTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartSyncToolStripMenuItem, Me.SettingsToolStripMenuItem1, Me.ToolStripSeparator6, Me.OpenSync2PSTToolStripMenuItem, Me.AboutToolStripMenuItem, Me.ExitToolStripMenuItem1})
        Me.ContextMenuStripTray.Name = "ContextMenuStripTray"
        Me.ContextMenuStripTray.Size = New System.Drawing.Size(162, 120)
        'StartSyncToolStripMenuItem
        Me.StartSyncToolStripMenuItem.Image = My.Resources.Resources.sync2pst_sync2way_16x16
        Me.StartSyncToolStripMenuItem.Name = "StartSyncToolStripMenuItem"
        Me.StartSyncToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.StartSyncToolStripMenuItem.Tag = "0"
        Me.StartSyncToolStripMenuItem.Text = "Start Sync"
        'SettingsToolStripMenuItem1
        Me.SettingsToolStripMenuItem1.Image = My.Resources.Resources.sync2pst_settings_16x16
        Me.SettingsToolStripMenuItem1.Name = "SettingsToolStripMenuItem1"
        Me.SettingsToolStripMenuItem1.Size = New System.Drawing.Size(161, 22)
        Me.SettingsToolStripMenuItem1.Text = "Settings..."
        'ToolStripSeparator6
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(158, 6)
        'OpenSync2PSTToolStripMenuItem
        Me.OpenSync2PSTToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.OpenSync2PSTToolStripMenuItem.Image = My.Resources.Resources.sync2pst_1
        Me.OpenSync2PSTToolStripMenuItem.Name = "OpenSync2PSTToolStripMenuItem"
        Me.OpenSync2PSTToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.OpenSync2PSTToolStripMenuItem.Text = "Open Sync2PST"
        'ExitToolStripMenuItem1
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(161, 22)
        Me.ExitToolStripMenuItem1.Text = "Exit"
        'LabelSyncErrDescription
        Me.LabelSyncErrDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelSyncErrDescription.Location = New System.Drawing.Point(58, 510)
        Me.LabelSyncErrDescription.Name = "LabelSyncErrDescription"
        Me.LabelSyncErrDescription.Size = New System.Drawing.Size(275, 48)
        Me.LabelSyncErrDescription.TabIndex = 40
        Me.LabelSyncErrDescription.Visible = False
        'PictureBoxDirection
        Me.PictureBoxDirection.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PictureBoxDirection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBoxDirection.Location = New System.Drawing.Point(275, 439)
        Me.PictureBoxDirection.Name = "PictureBoxDirection"
        Me.PictureBoxDirection.Size = New System.Drawing.Size(28, 27)
        Me.PictureBoxDirection.TabIndex = 38
        Me.PictureBoxDirection.TabStop = False
        'ButtonStopSync
        Me.ButtonStopSync.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonStopSync.Image = My.Resources.Resources.sync2pst_sync2way_16x16
        Me.ButtonStopSync.Location = New System.Drawing.Point(339, 523)
        Me.ButtonStopSync.Name = "ButtonStopSync"
        Me.ButtonStopSync.Size = New System.Drawing.Size(112, 25)
        Me.ButtonStopSync.TabIndex = 32
        Me.ButtonStopSync.Tag = "0"
        Me.ButtonStopSync.Text = "Start Sync"
        Me.ButtonStopSync.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonStopSync.UseVisualStyleBackColor = True
        'ButtonPST1
        Me.ButtonPST1.Image = CType(resources.GetObject("ButtonPST1.Image"), System.Drawing.Image)
        Me.ButtonPST1.Location = New System.Drawing.Point(12, 38)
        Me.ButtonPST1.Name = "ButtonPST1"
        Me.ButtonPST1.Size = New System.Drawing.Size(123, 47)
        Me.ButtonPST1.TabIndex = 18
        Me.ButtonPST1.Text = "Open PST 1..."
        Me.ButtonPST1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPST1.UseVisualStyleBackColor = True
        'ButtonRightSync
        Me.ButtonRightSync.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ButtonRightSync.Image = My.Resources.Resources.sync2pst_syncright_32x32
        Me.ButtonRightSync.Location = New System.Drawing.Point(239, 101)
        Me.ButtonRightSync.Name = "ButtonRightSync"
        Me.ButtonRightSync.Size = New System.Drawing.Size(89, 64)
        Me.ButtonRightSync.TabIndex = 31
        Me.ButtonRightSync.Text = "Right Sync"
        Me.ButtonRightSync.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonRightSync.UseVisualStyleBackColor = True
        'ButtonPST2
        Me.ButtonPST2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ButtonPST2.Image = CType(resources.GetObject("ButtonPST2.Image"), System.Drawing.Image)
        Me.ButtonPST2.Location = New System.Drawing.Point(339, 38)
        Me.ButtonPST2.Name = "ButtonPST2"
        Me.ButtonPST2.Size = New System.Drawing.Size(123, 47)
        Me.ButtonPST2.TabIndex = 20
        Me.ButtonPST2.Text = "Open PST 2..."
        Me.ButtonPST2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPST2.UseVisualStyleBackColor = True
        'ButtonLeftSync
        Me.ButtonLeftSync.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ButtonLeftSync.Image = My.Resources.Resources.sync2pst_syncleft_32x32
        Me.ButtonLeftSync.Location = New System.Drawing.Point(239, 171)
        Me.ButtonLeftSync.Name = "ButtonLeftSync"
        Me.ButtonLeftSync.Size = New System.Drawing.Size(89, 64)
        Me.ButtonLeftSync.TabIndex = 30
        Me.ButtonLeftSync.Text = "Left Sync"
        Me.ButtonLeftSync.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonLeftSync.UseVisualStyleBackColor = True
        'ButtonSync
        Me.ButtonSync.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ButtonSync.Image = My.Resources.Resources.sync2pst_sync2way_32x32
        Me.ButtonSync.Location = New System.Drawing.Point(239, 241)
        Me.ButtonSync.Name = "ButtonSync"
        Me.ButtonSync.Size = New System.Drawing.Size(89, 64)
        Me.ButtonSync.TabIndex = 0
        Me.ButtonSync.Text = "Sync"
        Me.ButtonSync.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonSync.UseVisualStyleBackColor = True
        'ButtonSettings
        Me.ButtonSettings.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ButtonSettings.Image = My.Resources.Resources.sync2pst_settings
        Me.ButtonSettings.Location = New System.Drawing.Point(239, 328)
        Me.ButtonSettings.Name = "ButtonSettings"
        Me.ButtonSettings.Size = New System.Drawing.Size(89, 64)
        Me.ButtonSettings.TabIndex = 29
        Me.ButtonSettings.Text = "Settings"
        Me.ButtonSettings.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonSettings.UseVisualStyleBackColor = True
        'AboutToolStripMenuItem
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.AboutToolStripMenuItem.Text = "About Sync2PST"
        'FormMain
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(566, 580)
        Me.Controls.Add(Me.LabelSyncErrDescription)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelSyncDirection)
        Me.Controls.Add(Me.LabelSt)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PictureBoxDirection)
        Me.Controls.Add(Me.ButtonStopSync)
        Me.Controls.Add(Me.CheckBoxMarked4Sync)
        Me.Controls.Add(Me.LabelLastSync)
        Me.Controls.Add(Me.ButtonPST1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LinkLabelPST2)
        Me.Controls.Add(Me.TreeViewFolders1)
        Me.Controls.Add(Me.LinkLabelPST1)
        Me.Controls.Add(Me.ButtonRightSync)
        Me.Controls.Add(Me.ButtonPST2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.ButtonLeftSync)
        Me.Controls.Add(Me.ButtonSync)
        Me.Controls.Add(Me.TreeViewFolders2)
        Me.Controls.Add(Me.ButtonSettings)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(574, 614)
        Me.Name = "FormMain"
        Me.Text = ProductShortName
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ContextMenuStripTray.ResumeLayout(False)
        CType(Me.PictureBoxDirection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
