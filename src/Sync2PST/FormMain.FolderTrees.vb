' Keeps two folder trees, one per PST store, in step and lets them be filtered to ticked folders.
' Ticking a node in either tree finds the node with the same path below the other tree's root and
' ticks it too. Two flags, AllowAddFolder1 and AllowAddFolder2, stop the tick raised on the other
' tree from being mirrored back. Showing only marked folders first copies each live tree into a
' backing tree (FullTree1, FullTree2). Turning it off restores from that copy and re-ticks folders
' by node Name. Other helpers count ticked folders against a limit of three, set ticks recursively
' and clear one store's settings and tree.
Imports System.Collections.ObjectModel

Imports JaldaRel.Outlook.OutlookStoreManager
Imports JaldaRel.Outlook.OutlookFolderManager

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every tick change in the left tree. When AllowAddFolder1 is False, the event was
    ''' raised by the right tree's mirroring, so it is only consumed and the flag is reset.
    ''' Otherwise the change is copied to the right tree. Root nodes (Level 0) have no path below
    ''' the root, so they are matched root to root.
    ''' </summary>
    Private Sub TreeViewFolders1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFolders1.AfterCheck
        Try
            If Me.AllowAddFolder1 Then
                If Me.TreeViewFolders2.Nodes.Count > 0 Then
                    ' Exit Try still runs Finally, so the flag is reset on every way out.
                    If e.Node Is Nothing Then Exit Try
                    If e.Node.Level = 0 Then
                        ' Comparing first stops a bounce: the right root's own AfterCheck mirrors
                        ' back to this root, finds the ticks already equal and sets nothing.
                        If Me.TreeViewFolders2.Nodes(0).Checked <> e.Node.Checked Then
                            Me.TreeViewFolders2.Nodes(0).Checked = e.Node.Checked
                            Me.TreeViewFolders2.Nodes(0).Expand()
                        End If
                        Exit Try
                    End If
                    ' AllowAddFolder2 is passed by reference so CheckOtherTree can clear it just
                    ' before it ticks the right tree.
                    CheckOtherTree(e.Node, Me.TreeViewFolders2, Me.AllowAddFolder2)
                End If
            Else
                ' This is the echo raised by CheckOtherTree on behalf of the right tree, so
                ' nothing is mirrored.
                Me.AllowAddFolder1 = True
            End If
        Catch ex As Exception
            ' Errors are only logged, and they are dropped without notice when no ErrLog exists.
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_TreeViewFolders1_AfterCheck()")
        Finally
            ' Whatever happened, the flag ends True, so the next user tick in this tree is
            ' mirrored again.
            Me.AllowAddFolder1 = True
        End Try
    End Sub

    ''' <summary>
    ''' Finds the node with the same path below the other tree's root and sets its tick.
    ''' AllowAddFolder is set to False just before, so the AfterCheck that the assignment raises
    ''' on the other tree is not mirrored back. A missing path does nothing.
    ''' </summary>
    Private Sub CheckOtherTree(ByRef CheckedNode As TreeNode, ByRef SecondTree As JaldaRel.UI.FTTreeView, ByRef AllowAddFolder As Boolean)
        ' Strips the root segment: "Mailbox\Inbox\Sub" gives "Inbox\Sub", so paths match below the
        ' roots whatever the roots' own texts are.
        Dim FullPath As String = GetPathWithoutParent(CheckedNode.FullPath)
        If Not String.IsNullOrEmpty(FullPath) Then
            Dim SecondNode As TreeNode = GetNodeByPath(FullPath, SecondTree)
            If SecondNode IsNot Nothing Then
                If SecondNode.Checked <> CheckedNode.Checked Then
                    AllowAddFolder = False
                    SecondNode.Checked = CheckedNode.Checked
                    ' A second assignment covers the case where handlers run by the first
                    ' assignment left the tick different.
                    If SecondNode.Checked <> CheckedNode.Checked Then SecondNode.Checked = CheckedNode.Checked
                End If
                ' Expanding the parent makes a newly ticked node visible in the other tree.
                If SecondNode.Checked = True AndAlso SecondNode.Parent IsNot Nothing AndAlso Not SecondNode.Parent.IsExpanded Then SecondNode.Parent.Expand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks down from the first root one segment at a time. "Inbox\Sub" looks for a child "Inbox"
    ''' of Nodes(0), then a child "Sub" of that node. If any segment is missing, the result is
    ''' Nothing rather than the deepest match.
    ''' </summary>
    Private Function GetNodeByPath(ByVal FolderPath As String, ByRef Tree As JaldaRel.UI.FTTreeView) As TreeNode
        Dim CurNode As TreeNode = Nothing

        Dim SepArray() As Char = {CChar(Tree.PathSeparator)}
        ' RemoveEmptyEntries drops blanks from leading, trailing or doubled separators, so
        ' "\Inbox\\Sub" still gives Inbox and Sub.
        Dim NamesArray As String() = FolderPath.Split(SepArray, StringSplitOptions.RemoveEmptyEntries)

        ' A path made only of separators yields no segments and returns Nothing.
        If NamesArray.Length = 0 Then
            Return CurNode
        End If

        If Tree.Nodes.Count <= 0 Then Return Nothing
        Dim ParentNode As TreeNode = Tree.Nodes(0)
        For Each FolderName As String In NamesArray
            CurNode = GetNodeByName(FolderName, ParentNode)
            ' CurNode is Nothing here, and that is what is returned.
            If CurNode Is Nothing Then Exit For
            ParentNode = CurNode
        Next

        Return CurNode
    End Function

    ''' <summary>
    ''' Searches direct children only, with an exact, case-sensitive Text match. When two children
    ''' share a text, the first one wins.
    ''' </summary>
    Private Function GetNodeByName(ByVal Name As String, ByRef ParentNode As TreeNode) As TreeNode
        For Each Node As TreeNode In ParentNode.Nodes
            If Node.Text = Name Then
                Return Node
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Both trees are split with TreeViewFolders1's separator. A path without a separator, such as
    ''' a bare root text, is returned unchanged.
    ''' </summary>
    Private Function GetPathWithoutParent(ByVal FolderPath As String) As String
        Dim index As Integer = FolderPath.IndexOf(TreeViewFolders1.PathSeparator)
        If index >= 0 Then
            Return FolderPath.Substring(index + 1)
        End If

        Return FolderPath
    End Function

    ''' <summary>
    ''' Keeps the separator: "Mailbox\Inbox" gives "Mailbox\". Without a separator, the whole string
    ''' is returned.
    ''' </summary>
    Private Function GetParentName(ByVal FolderPath As String) As String
        Dim index As Integer = FolderPath.IndexOf(TreeViewFolders1.PathSeparator)
        If index >= 0 Then
            Return FolderPath.Substring(0, index + 1)
        End If

        Return FolderPath
    End Function

    ''' <summary>
    ''' Mirror of the left tree's handler with the roles swapped. The one difference is that a root
    ''' tick copied to the left root does not expand it.
    ''' </summary>
    Private Sub TreeViewFolders2_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFolders2.AfterCheck
        Try
            If Me.AllowAddFolder2 Then
                If Me.TreeViewFolders1.Nodes.Count > 0 Then
                    If e.Node Is Nothing Then Exit Try
                    If e.Node.Level = 0 Then
                        If Me.TreeViewFolders1.Nodes(0).Checked <> e.Node.Checked Then
                            Me.TreeViewFolders1.Nodes(0).Checked = e.Node.Checked
                        End If
                        Exit Try
                    End If
                    CheckOtherTree(e.Node, Me.TreeViewFolders1, Me.AllowAddFolder1)
                End If
            Else
                Me.AllowAddFolder2 = True
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_TreeViewFolders2_AfterCheck()")
        Finally
            Me.AllowAddFolder2 = True
        End Try
    End Sub

    ''' <summary>
    ''' Enforces a limit of three ticked folders. With 4 ticked, Node is unticked, a message is
    ''' shown and True is returned. With exactly 3, True is returned and nothing changes. With 2, or
    ''' on an error, the function falls through and returns False, the Boolean default.
    ''' </summary>
    Private Function MsgBoxTrialOver(ByRef myTreeView As JaldaRel.UI.FTTreeView, ByRef Node As TreeNode, ByRef AllowAddFolder As Boolean) As Boolean
        Dim intRc As Long = 0

        Try
100:        GetCheckedFolderCount(myTreeView, intRc)
110:        If intRc > 3 Then
                ' Clearing the passed flag around the untick makes the handler that reads it treat
                ' the resulting AfterCheck as an echo.
                AllowAddFolder = False
130:            Node.Checked = False
                AllowAddFolder = True
                MessageBox.Show(Me, JaldaRel.Helpers.LanguageHelper.GetString(Name, "MsgBoxTrialOver"), Text, MessageBoxButtons.OK)
            End If
            ' Reaching three already counts as the limit, even though nothing was unticked.
            If intRc >= 3 Then Return True 'Check limitation
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_MsgBoxTrialOver()")
        End Try
    End Function

    ''' <summary>
    ''' Adds to FolderCount without resetting it, so the caller must start it at 0. Every descendant
    ''' is counted at every level.
    ''' </summary>
    Private Sub GetCheckedFolderCount(ByRef myTreeView As JaldaRel.UI.FTTreeView, ByRef FolderCount As Long)
        Dim Node As TreeNode = Nothing
        Try
100:        For Each Node In myTreeView.Nodes
                ' A top-level node counts only when its Name differs from the Name of the tree's
                ' TopNode.
                If Node.Name.Equals(myTreeView.TopNode.Name) = False Then
150:                If Node.Checked = True Then FolderCount += 1
                End If
170:            GetFoldersCountDeep(myTreeView, Node, FolderCount)
                ' DoEvents keeps the window responsive during long walks but lets other events,
                ' including tick handlers, run in the middle of the loop.
                Application.DoEvents()
            Next
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_GetCheckedFolderCount()")
        Finally
            Node = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Recursive: adds each ticked child, then that child's subtree. A Nothing node raises an
    ''' exception that is caught and logged right here, so only that branch stops counting.
    ''' </summary>
    Private Sub GetFoldersCountDeep(ByRef myTreeview As JaldaRel.UI.FTTreeView, ByRef Node As TreeNode, ByRef FolderCount As Long)
        Dim FolderNode As TreeNode = Nothing
        Try
            If Node IsNot Nothing Then
100:            For Each FolderNode In Node.Nodes
150:                If FolderNode.Checked = True Then FolderCount += 1
170:                GetFoldersCountDeep(myTreeview, FolderNode, FolderCount)
                    Application.DoEvents()
                Next
            Else
                Throw New Exception("Node Is Nothing")
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_GetFoldersCountDeep()")
        Finally
            FolderNode = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetNodeByName, this compares texts case-insensitively via ToLower, still over direct
    ''' children only. Errors are logged and give Nothing.
    ''' </summary>
    Private Function FindNode(ByRef ParentNode As TreeNode, ByVal SearchVal As String) As TreeNode
        Try
100:        For Each FolderNode As TreeNode In ParentNode.Nodes
110:            If FolderNode IsNot Nothing Then
120:                If FolderNode.Text.ToLower() = SearchVal.ToLower() Then
130:                    Return FolderNode
                    End If
                End If
                Application.DoEvents()
            Next
            Return Nothing
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_FindNode()")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Nmb = 1 clears the left store; any other value clears the right. The cleared settings are
    ''' saved at once. On an error, it logs and then throws a new exception so the caller stops too.
    ''' </summary>
    Private Sub ClearPST(ByVal Nmb As Integer)
        Try
130:        If Nmb = 1 Then
                FTMainVariables.tmpRdoStoreID1 = ""
                FTMainSettings.Default.PST1Path = ""
                FTMainSettings.Default.StoreID1 = ""
140:            Me.TreeViewFolders1.Nodes.Clear()
                ' Links may not exist yet, so the stored path is cleared only when it does.
                If Links IsNot Nothing Then
145:                Links.FullPathLeft = ""
                End If
150:            Me.LinkLabelPST1.Text = ""
            Else
                FTMainVariables.tmpRdoStoreID2 = ""
                FTMainSettings.Default.PST2Path = ""
                FTMainSettings.Default.StoreID2 = ""
160:            Me.TreeViewFolders2.Nodes.Clear()
                If Links IsNot Nothing Then
165:                Links.FullPathRight = ""
                End If
170:            Me.LinkLabelPST2.Text = ""
            End If
            FTMainSettings.Default.Save()
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_ClearPST()")
            Throw New System.Exception("Error have been already logged in FormMain_ClearPST()")
        End Try
    End Sub

    Private Sub LinkLabelPST1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelPST1.LinkClicked
        Try
            ' Opens the folder that holds the file: "C:\Data\mail.pst" opens "C:\Data\". A failure
            ' is only logged.
            System.Diagnostics.Process.Start(IO.Path.GetDirectoryName(Links.FullPathLeft) & IO.Path.DirectorySeparatorChar)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_LinkLabelPST1_LinkClicked()")
        End Try
    End Sub

    Private Sub LinkLabelPST2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelPST2.LinkClicked
        Try
            ' Same as the left link, using the right store's path.
            System.Diagnostics.Process.Start(IO.Path.GetDirectoryName(Links.FullPathRight) & IO.Path.DirectorySeparatorChar)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_LinkLabelPST2_LinkClicked()")
        End Try
    End Sub

    ''' <summary>
    ''' Each top-level node is passed the first root's Name as ParentID, so that root keeps its own
    ''' tick while every node below it is set to Value. An error is logged and rethrown, so callers
    ''' must handle it.
    ''' </summary>
    Private Sub SetCheckBoxes(ByRef TreeView As JaldaRel.UI.FTTreeView, ByVal Value As Boolean, ByVal Mark As Boolean)
        Dim Node As TreeNode = Nothing

        Try
100:        If TreeView IsNot Nothing Then
110:            For Each Node In TreeView.Nodes
120:                SetCheckBoxesDeep(Node, Value, Mark, TreeView.Nodes(0).Name)
                    Application.DoEvents()
                Next
            Else
                Throw New System.Exception("TreeView Is Nothing")
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_CleanCheckBoxes()")
            Throw New System.Exception("Error have been already logged in FormMain_CleanCheckBoxes()")
        Finally
            Node = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' ParentID is compared only at the level it is passed to. Children receive "", so every
    ''' descendant is set.
    ''' </summary>
    Private Sub SetCheckBoxesDeep(ByRef Node As TreeNode, ByRef Value As Boolean, ByVal Mark As Boolean, ByVal ParentID As String)
        Dim InnerNode As TreeNode = Nothing
        Try
100:        If Node IsNot Nothing Then
                If Not Node.Name.Equals(ParentID) Then
                    If Node.Checked <> Value Then
                        Node.Checked = Value
                    End If
                End If
170:            For Each InnerNode In Node.Nodes
180:                SetCheckBoxesDeep(InnerNode, Value, Mark, "")
                    Application.DoEvents()
                Next
            Else
                Throw New System.Exception("Node Is Nothing")
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_GetNode()")
            ' The caller SetCheckBoxes catches this, logs again and throws once more.
            Throw New System.Exception("Error have been already logged in FormMain_GetNode()")
        Finally
            InnerNode = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the view between the full trees and only ticked folders, and saves the choice before
    ''' doing any work.
    ''' </summary>
    Private Sub CheckBoxMarked4Sync_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxMarked4Sync.CheckedChanged
        Try
            Me.ShowOnlyMarkedFoldersToolStripMenuItem.Checked = Me.CheckBoxMarked4Sync.Checked
            FTMainSettings.Default.ShowCheckedOnly = Me.CheckBoxMarked4Sync.Checked
            FTMainSettings.Default.Save()

            Me.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()
            ' The checkbox is disabled while the trees are rebuilt and re-enabled in Finally.
            Me.CheckBoxMarked4Sync.Enabled = False
50:         If Not (Me.TreeViewFolders1.Nodes.Count > 0 And Me.TreeViewFolders2.Nodes.Count > 0) Then
60:             Me.CheckBoxMarked4Sync.CheckState = CheckState.Unchecked
                ' Filtering needs both trees. Forcing the box unchecked raises this handler again,
                ' which saves False; Exit Try then still runs Finally.
                Exit Try
            End If

            SetShowCheckedOnly(Me.TreeViewFolders1, Me.FullTree1, Me.CheckBoxMarked4Sync.Checked)
            SetShowCheckedOnly(Me.TreeViewFolders2, Me.FullTree2, Me.CheckBoxMarked4Sync.Checked)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_CheckBoxMarked4Sync_CheckedChanged()")
        Finally
            Me.CheckBoxMarked4Sync.Enabled = True
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Filtering on: the live tree is first saved into FullTree, then unticked folders are hidden.
    ''' Filtering off: the Names of ticked nodes are collected from the filtered view, the full tree
    ''' is copied back and those Names are ticked again. The order matters because the copy replaces
    ''' the nodes holding the ticks. IgnoreEvents is set to True for the whole rebuild and back to
    ''' False in Finally.
    ''' </summary>
    Private Sub SetShowCheckedOnly(ByRef FolderTree As JaldaRel.UI.FTTreeView, ByRef FullTree As JaldaRel.UI.FTTreeView, ByVal Value As Boolean)
        Try
            ' BeginUpdate stops redrawing until EndUpdate in Finally.
            FolderTree.BeginUpdate()
            FolderTree.IgnoreEvents = True

            Dim AllCheckedFolders As Collection = Nothing
            If Value = False Then
125:            BuildCheckedFolderCollection(AllCheckedFolders, FolderTree)
                If FullTree.Nodes.Count > 0 Then
                    CopyTreview(FullTree, FolderTree)
                    FolderTree.Nodes(0).Expand()
                End If
                If AllCheckedFolders IsNot Nothing Then
204:                CheckCheckedFolders(AllCheckedFolders, FolderTree)
                End If
            Else
                ' The full tree is saved before anything is hidden, so it can be restored later.
                CopyTreview(FolderTree, FullTree)
            End If

            CheckBoxMarked4SyncCheckedChanged(FolderTree, Value)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_CheckBoxMarked4Sync_CheckedChanged()")
        Finally
            FolderTree.IgnoreEvents = False
            FolderTree.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces DestTree's nodes with clones of BaseTree's roots; TreeNode.Clone copies whole
    ''' subtrees. Before that, BaseTree is unticked only when DestTree is not empty and BaseTree has
    ''' more nodes in total. For example, with 40 nodes in the full copy and 5 shown in the filtered
    ''' view, the full copy is unticked, so only the ticks reapplied afterwards remain.
    ''' </summary>
    Private Sub CopyTreview(ByRef BaseTree As JaldaRel.UI.FTTreeView, ByRef DestTree As JaldaRel.UI.FTTreeView)
        Dim NodeCount As Integer = DestTree.GetNodeCount(True)
        If NodeCount > 0 Then
            If BaseTree.GetNodeCount(True) > NodeCount Then
                For Each Node As TreeNode In BaseTree.Nodes
                    UncheckNode(Node)
                    Application.DoEvents()
                Next
            End If
        End If

        DestTree.Nodes.Clear()
        For Each Node As TreeNode In BaseTree.Nodes
            DestTree.Nodes.Add(Node.Clone)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Clears the tick of Node and of all its descendants. Any error stops the walk without being
    ''' logged.
    ''' </summary>
    Private Sub UncheckNode(ByRef Node As TreeNode)
        Try
            Node.Checked = False
            For Each FolderNode As TreeNode In Node.Nodes
                FolderNode.Checked = False
                UncheckNode(FolderNode)
                Application.DoEvents()
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' An empty tree is left alone. HideUncheckedFolders runs only when filtering is on, while
    ''' VisibleFromTheTop runs in both cases.
    ''' </summary>
    Private Sub CheckBoxMarked4SyncCheckedChanged(ByRef FolderTree As JaldaRel.UI.FTTreeView, ByVal Value As Boolean)
        Try
50:         If FolderTree.Nodes.Count <= 0 Then Exit Try
100:        If Value = True Then
110:            HideUncheckedFolders(FolderTree)
            End If
            VisibleFromTheTop(FolderTree)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_CheckBoxMarked4SyncCheckedChanged()")
        End Try
    End Sub

    ''' <summary>
    ''' Nodes.Find searches by Name key at all depths. Only the first match is ticked and expanded,
    ''' so a Name shared by several nodes restores just one.
    ''' </summary>
    Private Sub CheckCheckedFolders(ByRef myCollection As Collection, ByRef myTreeView As JaldaRel.UI.FTTreeView)
        Dim FolderName As String = ""

        Dim FoundNodes() As TreeNode = Nothing
        Try
100:        For Each FolderName In myCollection
120:            FoundNodes = myTreeView.Nodes.Find(FolderName, True)
                If FoundNodes IsNot Nothing Then
130:                If FoundNodes.Length > 0 Then
                        If FoundNodes(0).Checked = False Then
140:                        FoundNodes(0).Checked = True
                        End If
                        If FoundNodes(0).IsExpanded = False Then FoundNodes(0).Expand()
                    End If
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_BuildCheckedFolderCollection()")
        Finally
            FoundNodes = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the caller's collection with a new one. It adds the Name of each ticked root, then
    ''' lets BuildCheckedFolderCollectionDeep add those below. Items are added without keys, so
    ''' duplicate Names are all kept. After an error, the collection may be partial.
    ''' </summary>
    Private Sub BuildCheckedFolderCollection(ByRef myCollection As Collection, ByRef myTreeView As JaldaRel.UI.FTTreeView)
        Dim Node As TreeNode = Nothing
        Try
100:        myCollection = New Collection
110:        For Each Node In myTreeView.Nodes
130:            If Node.Checked = True Then
                    myCollection.Add(Node.Name)
                End If
140:            BuildCheckedFolderCollectionDeep(Node, myCollection)
                Application.DoEvents()
            Next
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormMain_BuildCheckedFolderCollection()")
        Finally
            Node = Nothing
        End Try
    End Sub

End Class
