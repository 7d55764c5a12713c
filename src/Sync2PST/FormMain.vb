' Main window of a sync tool that turns the checked folders of two tree views into a list of
' folder pairs and starts a sync agent on them. A sync starts from the button or menu item. It
' passes guards on the in-progress flag, the settings form and the two stored PST paths. It then
' builds the pair collection by walking each tree against the other one, and calls the agent's
' RunWorkerAsync with the pairs, both paths and the sync ID. The window procedure also handles
' Windows end-session messages by exiting the application.
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System
Imports System.CodeDom
Imports System.Threading
Imports JaldaRel.UI
Imports JaldaRel.Helpers
Imports JaldaRel.OutlookTools
Imports JaldaRel.FileSystemTools
Imports JaldaRel.SyncManagers
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.ComponentModel
Imports Redemption


<Global.System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Partial Public Class FormMain
    Inherits Form
    Private Const ProductShortName As String = "Sync2PST"
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

      
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Windows API that registers a command line for restarting this process; it returns an
    ''' HRESULT, where zero means success.
    ''' </summary>
    Public Declare Auto Function RegisterApplicationRestart Lib "kernel32.dll" (ByVal pszCommandline As String, ByVal dwFlags As Integer) As UInteger

    Private ButtonPressed As Integer = 0
    ''' <summary>
    ''' Starts at -1 and is passed unchanged into FTSyncParams by StartSynchronization.
    ''' </summary>
    Private SyncID As Long = -1
    ''' <summary>
    ''' Rebuilt on every start; keys equal values, so Contains on the key stops a pair from being
    ''' added twice.
    ''' </summary>
    Private FoldersToSync As Collection
    Private _StopSync As Boolean = False
    Private Links As FTLinksManager = New FTLinksManager
    ''' <summary>
    ''' Blocks a second start while one is running; it is also set during the tree walk, whose
    ''' DoEvents calls let UI events fire mid-walk.
    ''' </summary>
    Private SyncInProgress As Boolean = False
    Private LastSyncDirection As Integer = 0
    Private LastSyncTime As Date
    Private m_MouseDownCount1 As Integer = 0

    Private m_MouseDownCount2 As Integer = 0
    Private AllowAddFolder1 As Boolean = True
    Private AllowAddFolder2 As Boolean = True
    Private TrayIcon As FTTrayIcon
    Private DefaultFolderCollection As Collection
    Private ShowOpenPSTWarning As Boolean = True
    Private FirstExpanded As Boolean = True
    Private SecondExpanded As Boolean = True
#Region "Vista support 02/26/2010"
    Public ReadOnly Property IsVistaOrLater() As Boolean
        Get
            ' Vista reports version 6.0 and XP reports 5.x, so any major version above 5 counts as
            ' Vista or later.
            Return System.Environment.OSVersion.Version.Major > 5
        End Get
    End Property
    ''' <summary>
    ''' Standard Windows message codes for a session ending and the flag asking an application to
    ''' close.
    ''' </summary>
    Private WM_QUERYENDSESSION As Integer = &H11
    Private ENDSESSION_CLOSEAPP As Integer = &H1
    Private WM_ENDSESSION As Integer = &H16

    Public Delegate Sub TrialEndDelegate()
    Private restartapplication As TrialEndDelegate = AddressOf ApplicationRestart

    ''' <summary>
    ''' On a query-end-session or end-session message carrying the close-app flag, asks the
    ''' application to exit. Every message, including those, still goes to the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Try
            If m.Msg = WM_QUERYENDSESSION Or m.Msg = WM_ENDSESSION Then

                ' lParam is a set of flags, so ENDSESSION_CLOSEAPP counts with further bits set
                ' besides it.
                If (m.LParam.ToInt64 And ENDSESSION_CLOSEAPP) <> 0 Then
                    Application.Exit()

                End If

            End If
            MyBase.WndProc(m)
        Catch ex As Exception
            ' Errors are only logged when a logger exists, so message handling never throws out of
            ' the window procedure.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormMain_WndProc()", "")
        End Try


    End Sub
#End Region
  
#Region "Event handlers"

    Private WithEvents _syncAgent As FTOutlookSyncronizer = Nothing
    Private FullTree1 As FTTreeView = New FTTreeView
    Private FullTree2 As FTTreeView = New FTTreeView
    ''' <summary>
    ''' Created lazily on first read with the form's window handle; reading Me.Handle creates the
    ''' handle if the form has none yet.
    ''' </summary>
    Public Property SyncAgent() As FTOutlookSyncronizer
        Get
            If _syncAgent Is Nothing Then
                _syncAgent = New FTOutlookSyncronizer(Me.Handle.ToInt32 )
            End If
            Return _syncAgent
        End Get
        Set(ByVal value As FTOutlookSyncronizer)
            _syncAgent = value

        End Set
    End Property

    ''' <summary>
    ''' Re-arms the open-PST warning before each manual start and always syncs in direction 0.
    ''' </summary>
    Private Sub ButtonSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSync.Click, SynchronizeToolStripMenuItem.Click
        Try

            ShowOpenPSTWarning = True
            StartSynchronization(0)
        Catch ex As Exception
            If ErrLog IsNot Nothing Then

                ErrLog.Log(Err, ex.Message, "FormMain_ButtonSync_Click()", "")
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Guards run first, then the pair collection is built, then the trial check, and only then are
    ''' the UI and result collections reset and the agent started. Every failure is logged and
    ''' swallowed.
    ''' </summary>
    Private Sub StartSynchronization(ByVal SyncDirection As Short)
        Try
            If SyncInProgress = True Then
                Exit Sub
            End If
            ' No sync may start while the settings form is open, since the paths it edits are read
            ' below.
            If My.Forms.FormSettings.Visible = True Then
                Exit Sub

            End If

3:          If (TreeViewFolders1.Nodes.Count > 0 And TreeViewFolders2.Nodes.Count > 0) = False Then
                If FTMainSettings.Default.PST1Path = "" Or FTMainSettings.Default.PST2Path = "" Then
                    Exit Sub
                End If

            End If

            ' Set during the walk too, whose DoEvents could let a second click start another.
            SyncInProgress = True
95:         SyncCollection()
            ' Cleared after the walk so the early exits below do not leave the flag stuck; it is
            ' set again once all checks pass.
            SyncInProgress = False
            If FoldersToSync IsNot Nothing Then

98:             If FoldersToSync.Count <= 0 Then
                    Exit Sub
                Else
                    If FTMainSettings.Default.PST1Path = "" Or FTMainSettings.Default.PST2Path = "" Then
                        Exit Sub
                    End If
                End If
            End If
97:         If FoldersToSync.Count > 3 Then
99:             If ActivationState = ActivationStateEnum.TrialEnd Then
                    ' Only a sync with more than three pairs is refused when the trial has ended,
                    ' e.g. 4 pairs show this message while 3 pairs proceed.
                    MessageBox.Show(Me, LanguageHelper.GetString(Me.Name, "MsgBoxTrialOver"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If

            End If
            SyncInProgress = True
            LastSyncDirection = SyncDirection
            ' The maximum is then set to 100 per pair, e.g. 4 pairs give 400.
            ProgressBar1.Value = 0
            ButtonStopSync.Tag = 1

6:          If Not TrayIcon Is Nothing Then
                TrayIcon.SetIcon(TrayIconState.APPLY_CHANGES_MODE)
            End If

5:          HideEnabledElements(False)
103:        ProgressBar1.Maximum = 100 * FoldersToSync.Count
104:        ProgressBar1.Value = 0

10:         NewItemsLeftCollection = New Collection
20:         NewItemsRightCollection = New Collection
30:         ModifiedItemsLeftCollection = New Collection
40:         ModifiedItemsRightCollection = New Collection
50:         NewPairsCollection = New Collection
60:         DeletesLeftCollection = New Collection
70:         DeletesRightCollection = New Collection
            ' The agent receives the direction, the left%right pair keys, both PST paths, the sync
            ' ID and the Synchronize action.
            SyncAgent.RunWorkerAsync(New FTSyncParams(SyncDirection, FoldersToSync, FTMainSettings.Default.PST1Path, FTMainSettings.Default.PST2Path, SyncID, FTSyncParams.FTSyncAction.Synchronize))

        Catch ex As Exception
            If ErrLog IsNot Nothing Then

                ErrLog.Log(Err, ex.Message, "FormMain_StartSynchronization()", "")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows the error text in brown and reveals the error description label.
    ''' </summary>
    Private Sub SetSyncErrorStatus()
        LabelLastSync.Text = LanguageHelper.GetString(Me.Name, "LabelLastSyncErr.Text")
        LabelLastSync.ForeColor = Color.Brown
        LabelSyncErrDescription.Visible = True
    End Sub
    ''' <summary>
    ''' Walks left against right, then right against left. Both walks build keys in left%right
    ''' order, so a pair checked on both sides is added once. For example, checked roots A and B
    ''' both yield "A%B".
    ''' </summary>
    Private Sub SyncCollection()
        Try

            FoldersToSync = New Collection
            CreateSyncCollection(TreeViewFolders1, TreeViewFolders2)
            CreateSyncCollection(TreeViewFolders2, TreeViewFolders1)
        Catch ex As Exception
            If ErrLog IsNot Nothing Then

                ErrLog.Log(Err, ex.Message, "FormMain_SyncCollection()", "")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Pairs each checked root of the first tree with the other tree's first root, or with an empty
    ''' name if that tree is empty, e.g. "A%". It then descends into every root, checked or not.
    ''' </summary>
    Private Sub CreateSyncCollection(ByRef myTreeView1 As FTTreeView, ByRef myTreeView2 As FTTreeView)
        Dim Node As TreeNode
        Dim SequenceStr As String = ""
        Dim FoldersToSyncStr As String = ""
        Try
100:        For Each Node In myTreeView1.Nodes()

110:            If Node.Checked = True Then

                    ' The other side of a root pair is always that tree's first root, not a
                    ' matched node.
                    If myTreeView2.Nodes.Count > 0 Then SequenceStr = myTreeView2.Nodes.Item(0).Name
130:                If myTreeView1.Name <> "TreeViewFolders1" Then
140:                    FoldersToSyncStr = SequenceStr & "%" & Node.Name
                    Else
150:                    FoldersToSyncStr = Node.Name & "%" & SequenceStr
                    End If
160:                If FoldersToSync.Contains(FoldersToSyncStr) = False Then
                        FoldersToSync.Add(FoldersToSyncStr, FoldersToSyncStr)
                    End If
                End If
170:            GetFoldersDeep(myTreeView2, Node)

                Application.DoEvents()
            Next
        Catch ex As Exception
            If ErrLog IsNot Nothing Then

                ErrLog.Log(Err, ex.Message, "FormMain_CreateSyncCollection()", "")
            End If
        Finally
            Node = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Recursively pairs each checked descendant with the node at the same path in the other tree,
    ''' found through GetPathWithoutParent and GetNodeByPath. If no node matches, that side of the
    ''' key is empty.
    ''' </summary>
    Private Sub GetFoldersDeep(ByRef myTreeview As FTTreeView, ByRef Node As TreeNode)
        Dim ChildNode As TreeNode
        Dim SequenceStr As String = ""
        Dim FoldersToSyncStr As String = ""
        Dim RelatedNode As TreeNode

        Try
            If Node IsNot Nothing Then

100:            For Each ChildNode In Node.Nodes
110:                If ChildNode.Checked = True Then
                        ' The lookup path drops the top parent, so children under different root
                        ' names can still match by relative path.
                        RelatedNode = GetNodeByPath(GetPathWithoutParent(ChildNode.FullPath), myTreeview)
                        If RelatedNode IsNot Nothing Then
                            SequenceStr = RelatedNode.Name
                        Else
                            SequenceStr = ""
                        End If
130:                    If myTreeview.Name = "TreeViewFolders1" Then
140:                        FoldersToSyncStr = SequenceStr & "%" & ChildNode.Name
                        Else
150:                        FoldersToSyncStr = ChildNode.Name & "%" & SequenceStr
                        End If
160:                    If FoldersToSync.Contains(FoldersToSyncStr) = False Then
                            FoldersToSync.Add(FoldersToSyncStr, FoldersToSyncStr)

                        End If
                    End If

170:                GetFoldersDeep(myTreeview, ChildNode)
                    ' Keeps the form responsive during deep walks, which is why SyncInProgress is
                    ' set before the walk starts.
                    Application.DoEvents()

                Next
            Else
                ' Caught by the handler just below, so a missing node is only logged and the
                ' caller's loop continues.
                Throw New Exception("Node Is Nothing")
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then

                ErrLog.Log(Err, ex.Message, "FormMain_CheckFolderDeep()", "")
            End If
        Finally
            ChildNode = Nothing

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Designer-managed container and the menu, tray and error-label controls whose events are
    ''' wired through Handles clauses.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ReportAProblemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIconTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStripTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StartSyncToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenSync2PSTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelSyncErrDescription As System.Windows.Forms.Label
    Friend WithEvents ToolTipError As System.Windows.Forms.ToolTip
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
