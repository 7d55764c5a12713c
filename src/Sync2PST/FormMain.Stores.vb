' Code-behind for the main form that opens or creates a PST store with Redemption for the left or
' right side and fills that side's folder tree. OpenFileDialog1_FileOk picks the side from
' ButtonPressed, refuses the PST already open on the other side, and calls OpenPST. OpenPST logs
' on, records the path and store ID in settings, then calls FillFolderList, which builds the top
' level and recurses through GetFolders. Tree nodes are keyed by folder EntryID, which is how each
' recursion level finds the node it adds children to. The shared DefaultFolderCollection must be
' rebuilt for the store before the top level is filled, so FillFolderList rebuilds it first.
Imports System.Runtime.InteropServices
Imports System.IO
Imports JaldaRel.UI
Imports JaldaRel.Helpers
Imports JaldaRel.StoreAccess
Imports JaldaRel.FileSystem
Imports JaldaRel.Outlook
Imports Redemption

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region "FillFolder"

    ''' <summary>
    ''' Clears the tree and rebuilds it: one root node for the store, then each visible top-level
    ''' folder and, through GetFolders, its whole subtree. After logging, any failure is rethrown as
    ''' a generic exception, so callers see only that message.
    ''' </summary>
    Private Sub FillFolderList(ByRef thisTreeView As FTTreeView, ByRef Store As RDOStore)
        Dim i As Integer
        Dim tmpRDOFolders As RDOFolders = Nothing
        Dim tmpNode As TreeNode
        Try
            thisTreeView.SuspendLayout()
            Cursor = Cursors.WaitCursor

            ' Must run before the loop below, which reads DefaultFolderCollection to pick images
            ' for well-known folders of this store.
            CreateDefaulFolderCollection(Store)

100:
            'Wypełnienie drzewa folderów dla obu PST-ów
            If Not thisTreeView Is Nothing Then
105:
                thisTreeView.CheckBoxes = True
110:
                With thisTreeView.Nodes
120:
                    .Clear()
130:
                    If Not Store Is Nothing Then
                        Try
140:
                            If Store.Default Then
150:
                                ' The root node is keyed by the IPM root folder's EntryID, which
                                ' the loop below uses to find it again; image 0 marks the default
                                ' store and 1 any other.
                                .Add(Store.IPMRootFolder.EntryID, Store.Name, 0).SelectedImageIndex = 0
                            Else
160:
                                .Add(Store.IPMRootFolder.EntryID, Store.Name, 1).SelectedImageIndex = 1
                            End If
                        Catch ex As Exception
170:
                            ' When the IPM root cannot be read, the node falls back to the store's
                            ' EntryID, so the lookup by IPM root EntryID further down cannot find
                            ' it.
                            .Add(Store.EntryID, Store.Name, 1).SelectedImageIndex = 1
                        End Try
                    Else
180:
                        Throw New Exception("tmpFolder Is Nothing")
                    End If
                End With
                ' wypełnienie sekcji głównej dla obu PSTów
                Application.DoEvents()
190:
                If Not Store Is Nothing Then
200:
                    tmpRDOFolders = Store.IPMRootFolder.Folders
                Else
210:
                    Throw New Exception("tmpFolder Is Nothing")
                End If

220:
                If Not tmpRDOFolders Is Nothing Then
                    Application.DoEvents()
230:
                    ' Sorts the folders table before enumeration so siblings are added in that
                    ' order; the False argument sets the sort direction.
                    tmpRDOFolders.MAPITable.Sort(&H3001001E, False)
                    Application.DoEvents()
240:
                    With tmpRDOFolders
                        For i = 1 To .Count
                            ' Hidden folders are skipped together with their whole subtree.
                            If Not FolderIsHidden(.Item(i)) Then
250:
                                ' Looks up the root node added above by its EntryID key.
                                tmpNode = thisTreeView.Nodes(Store.IPMRootFolder.EntryID)
260:
                                Dim DefaultFolderType As Integer
                                With .Item(i)
270:
                                    If DefaultFolderCollection.Contains(.EntryID) Then
280:
                                        ' Well-known folders keep the image index stored for them,
                                        ' 3 to 8, for example 5 for the Inbox.
                                        DefaultFolderType = DefaultFolderCollection.Item(.EntryID)
290:
                                        tmpNode.Nodes.Add(.EntryID, .Name, DefaultFolderType). _
                                            SelectedImageIndex = DefaultFolderType
                                    Else
300:
                                        ' Other folders use their item type offset by 9, so a
                                        ' folder with DefaultItemType 0 gets image 9; subfolders
                                        ' always use this rule.
                                        DefaultFolderType = .DefaultItemType + 9
310:
                                        tmpNode.Nodes.Add(.EntryID, .Name, DefaultFolderType). _
                                            SelectedImageIndex = DefaultFolderType
                                    End If
                                End With
                                Application.DoEvents()
360:
                                ' GetFolders finds this folder's new node under tmpNode by its
                                ' EntryID and adds the children there.
                                GetFolders(.Item(i), tmpNode)
                            End If
                        Next i
                    End With
                Else
370:
                    Throw New Exception("tmpRDOFolders Is Nothing")
                End If
            Else
390:
                Throw New Exception("thisTreeView Is Nothing")
            End If
            ' Only the success path reaches this; the tree is scrolled so its first node is
            ' visible.
            VisibleFromTheTop(thisTreeView)
            Exit Sub
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FormMain_FillFolderList()", "")
            End If
            Throw New Exception("Error have been already logged in FormMain_FillFolderList()")
        Finally
            Cursor = Cursors.Default
            thisTreeView.ResumeLayout()
            tmpNode = Nothing
            ' Releases the RDO collection before forcing collection, so MAPI objects are freed
            ' before the next store is opened.
            ReleaseComObject(tmpRDOFolders)
            GC.Collect()
            GC.WaitForPendingFinalizers()
            tmpRDOFolders = Nothing
        End Try
    End Sub

    Private Sub FillFolderLists()
        Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps the EntryID of each of six default folders to the image index used for it. Each lookup
    ''' has its own Try, so a store that lacks one of these folders, or returns an EntryID already
    ''' added, just leaves that entry out.
    ''' </summary>
    Private Sub CreateDefaulFolderCollection(ByRef Store As RDOStore)
        DefaultFolderCollection = New Collection
        Try
            DefaultFolderCollection.Add(3, Store.GetDefaultFolder(rdoDefaultFolders.olFolderDeletedItems).EntryID)
        Catch : End Try
        Try
            DefaultFolderCollection.Add(4, Store.GetDefaultFolder(rdoDefaultFolders.olFolderDrafts).EntryID)
        Catch : End Try
        Try
            DefaultFolderCollection.Add(5, Store.GetDefaultFolder(rdoDefaultFolders.olFolderInbox).EntryID)
        Catch : End Try
        Try
            DefaultFolderCollection.Add(6, Store.GetDefaultFolder(rdoDefaultFolders.olFolderJunk).EntryID)
        Catch : End Try
        Try
            DefaultFolderCollection.Add(7, Store.GetDefaultFolder(rdoDefaultFolders.olFolderOutbox).EntryID)
        Catch : End Try
        Try
            DefaultFolderCollection.Add(8, Store.GetDefaultFolder(rdoDefaultFolders.olFolderSentMail).EntryID)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Reads a MAPI Boolean property from the folder. Any failure to read or convert it counts as
    ''' not hidden, so folders are shown unless the property is definitely True.
    ''' </summary>
    Private Function FolderIsHidden(ByVal folder As RDOFolder) As Boolean
        Dim MAPIUtils As New MAPIUtilsClass
        Dim r As Boolean?
        Try
            r = MAPIUtils.HrGetOneProp(folder.MAPIOBJECT, &H10F4000B)
        Catch ex As Exception
            r = False
        End Try

        Return If(r.HasValue, r.Value, False)
    End Function

    ''' <summary>
    ''' Adds every visible child of RootFolder under the node keyed by RootFolder's EntryID inside
    ''' NewNode, then recurses into each child. Errors are logged but not rethrown, so a failing
    ''' branch leaves a partial subtree and the caller carries on. In its Finally it releases
    ''' RootFolder, so the caller must not use that folder object afterwards.
    ''' </summary>
    Private Sub GetFolders(ByRef RootFolder As RDOFolder, ByRef NewNode As TreeNode)
        Dim i As Integer
        Dim tmpRDOFolders As RDOFolders = Nothing
        Dim oNode As TreeNode
        Try
100:
            If Not RootFolder Is Nothing Then
110:
                tmpRDOFolders = RootFolder.Folders
            Else
120:
                Throw New Exception("RootFolder Is Nothing")
            End If
            Application.DoEvents()

130:
            If Not tmpRDOFolders Is Nothing Then
                ' Empty folders skip the sort and loop.
                If tmpRDOFolders.Count > 0 Then
                    Application.DoEvents()
140:
                    tmpRDOFolders.MAPITable.Sort(&H3001001E, False)
                    Application.DoEvents()
150:
                    With tmpRDOFolders
                        For i = 1 To .Count
                            If Not FolderIsHidden(tmpRDOFolders.Item(i)) Then
160:
                                If Not NewNode Is Nothing Then
170:
                                    ' The node for RootFolder was added by the caller with its
                                    ' EntryID as key; the collection's string indexer returns
                                    ' Nothing when no node has that key, which the check below
                                    ' turns into an error.
                                    oNode = NewNode.Nodes(RootFolder.EntryID)
                                Else
180:
                                    Throw New Exception("NewNode Is Nothing")
                                End If

190:
                                If Not oNode Is Nothing Then
200:
                                    With tmpRDOFolders.Item(i)
210:
                                        oNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9).SelectedImageIndex = .DefaultItemType + 9
                                    End With
                                Else
220:
                                    Throw New Exception("oNode Is Nothing")
                                End If
230:
                                ' Depth-first recursion; each level releases the child folder it
                                ' receives.
                                GetFolders(tmpRDOFolders.Item(i), oNode)
                                Application.DoEvents()
                            End If
                        Next i
                    End With
                End If
            Else
240:
                Throw New Exception("tmpRDOFolders Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FormMain_GetFolders()", "")
            End If
        Finally
            oNode = Nothing
            ReleaseComObject(tmpRDOFolders)
            ' RootFolder is ByRef, so the caller's variable is also cleared, unless the argument
            ' was an expression such as .Item(i), in which case only a temporary is cleared.
            ReleaseComObject(RootFolder)
            GC.Collect()
            GC.WaitForPendingFinalizers()
            RootFolder = Nothing
            tmpRDOFolders = Nothing
        End Try
    End Sub

#End Region

#Region "OpenFileDialog"

    ''' <summary>
    ''' ButtonPressed selects the side: 1 fills TreeViewFolders1 with Links.FullPathLeft, 2 fills
    ''' TreeViewFolders2 with Links.FullPathRight. Exit Sub still runs the Finally, so buttons are
    ''' always re-enabled and the dialog's file name cleared.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Dim ans As MsgBoxResult
        ' The current flag is saved so it can be forced on for this user action and restored in
        ' Finally; OpenPST clears it after showing its first message.
        Dim ShowOpenPSTWarning As Boolean = Me.ShowOpenPSTWarning
        Try
            EnableButtons(False)
100:
            If ButtonPressed = 1 Then
110:
                If Links.FullPathRight <> "" Then
120:
                    ' Compares the chosen file with the path open on the opposite side, so the
                    ' same PST cannot be used for both.
                    If CheckIfChosen(Links.FullPathRight) Then Exit Sub
                End If
130:
            ElseIf ButtonPressed = 2 Then
140:
                If Links.FullPathLeft <> "" Then
150:
                    If CheckIfChosen(Links.FullPathLeft) Then Exit Sub
                End If
            End If

            Me.ShowOpenPSTWarning = True
160:
            ' An existing file is opened as is; a missing one is created only after the user
            ' answers Yes.
            If File.Exists(OpenFileDialog1.FileName) Then
170:
                If ButtonPressed = 1 Then
                    FTStoreProvider.Reset1()
                    ' Properties passed ByRef are written back when OpenPST returns, so its
                    ' updates to the path, stored settings, store ID and password land in Links,
                    ' FTMainSettings and FTStoreProvider.
                    OpenPST(TreeViewFolders1, OpenFileDialog1.FileName, Links.FullPathLeft, FTMainSettings.Default.PST1Path, tmpRdoStoreID1, FTMainSettings.Default.StoreID1, False, Password:=FTStoreProvider.Password1, PstPassPath:=FTStoreProvider.StorePath1)
185:
                    SetCheckBoxes(TreeViewFolders1, False, False)
                ElseIf ButtonPressed = 2 Then
                    FTStoreProvider.Reset2()
                    OpenPST(TreeViewFolders2, OpenFileDialog1.FileName, Links.FullPathRight, FTMainSettings.Default.PST2Path, tmpRdoStoreID2, FTMainSettings.Default.StoreID2, False, Password:=FTStoreProvider.Password2, PstPassPath:=FTStoreProvider.StorePath2)
                    SetCheckBoxes(TreeViewFolders2, False, False)
                End If
                FTMainSettings.Default.Save()
            Else
                ans = MessageBox.Show(Me, LanguageHelper.GetString(Me.Name, "MsgBoxNoFile"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
210:
                If ans = MsgBoxResult.Yes Then
220:
                    If ButtonPressed = 1 Then
                        FTStoreProvider.Reset1()
                        OpenPST(TreeViewFolders1, OpenFileDialog1.FileName, Links.FullPathLeft, FTMainSettings.Default.PST1Path, tmpRdoStoreID1, FTMainSettings.Default.StoreID1, True, Password:=FTStoreProvider.Password1, PstPassPath:=FTStoreProvider.StorePath1)
240:
                        SetCheckBoxes(TreeViewFolders1, False, False)
                    Else
                        FTStoreProvider.Reset2()
                        OpenPST(TreeViewFolders2, OpenFileDialog1.FileName, Links.FullPathRight, FTMainSettings.Default.PST2Path, tmpRdoStoreID2, FTMainSettings.Default.StoreID2, True, Password:=FTStoreProvider.Password2, PstPassPath:=FTStoreProvider.StorePath2)
260:
                        SetCheckBoxes(TreeViewFolders2, False, False)
                    End If

                    ' After creating a new store, the root node of the new side takes the text of
                    ' the other side's root node, when that text is not empty.
                    Try
                        If ButtonPressed = 1 Then
                            If TreeViewFolders2.Nodes.Count > 0 Then
                                With TreeViewFolders2.Nodes(0)
                                    If Not String.IsNullOrEmpty(.Text) AndAlso TreeViewFolders1.Nodes.Count > 0 Then
                                        TreeViewFolders1.Nodes(0).Text = .Text
                                    End If
                                End With
                            End If
                        Else
                            If TreeViewFolders1.Nodes.Count > 0 Then
                                With TreeViewFolders1.Nodes(0)
                                    If Not String.IsNullOrEmpty(.Text) AndAlso TreeViewFolders2.Nodes.Count > 0 Then
                                        TreeViewFolders2.Nodes(0).Text = .Text
                                    End If
                                End With
                            End If
                        End If
                    Catch ex As Exception
                        If Not ErrLog Is Nothing Then
                            ErrLog.Log(Err, ex.Message, "FormMain_OpenFileDialog1_2()", "")
                        End If
                    End Try
                End If
            End If

        Catch ex As Exception

            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FormMain_OpenFileDialog1_FileOk()", "")
            End If
            ' On any failure the chosen side is reset: its link path emptied and its tree cleared.
            If ButtonPressed = 1 Then
                If Not Links Is Nothing Then Links.FullPathLeft = ""
                TreeViewFolders1.Nodes.Clear()
            End If
            If ButtonPressed = 2 Then
                If Not Links Is Nothing Then Links.FullPathRight = ""
                TreeViewFolders2.Nodes.Clear()
            End If
        Finally
            Me.ShowOpenPSTWarning = ShowOpenPSTWarning
            OpenFileDialog1.FileName = ""
            EnableButtons(True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens or creates the PST at FilePath and fills Tree from it. Its ByRef arguments carry state
    ''' out: LinksFullPath and SettingsPSTPath become FilePath and the two store ID arguments the
    ''' store's EntryID on success; on a check or logon failure LinksFullPath goes back to
    ''' SettingsPSTPath and the method returns without throwing. Other errors are logged and
    ''' rethrown generically.
    ''' </summary>
    Private Sub OpenPST(ByRef Tree As FTTreeView, FilePath As String,
                ByRef LinksFullPath As String, ByRef SettingsPSTPath As String,
                ByRef TmpRdoStoreID As String, ByRef SettingsStoreID As String,
                Optional CreateNewStore As Boolean = False, Optional PstName As String = "",
                Optional ByRef Password As String = "", Optional ByRef PstPassPath As String = "", Optional SavePassword As Boolean = False)

        Dim tmpRdoStore As RDOStore = Nothing
        Dim tmpRdoSession As RDOSession = Nothing
        Try
            ' A remembered password only applies to the file it opened; for a different file both
            ' are cleared before logon.
            If Not String.IsNullOrEmpty(PstPassPath) AndAlso PstPassPath <> FilePath Then
                Password = ""
                PstPassPath = ""
            End If

            ' Starts from the saved store ID so the out value is defined even on early exit.
            TmpRdoStoreID = SettingsStoreID

            Dim ErrDesc = ""

            ' A new store is not checked, since its file does not exist yet. CheckFile fills
            ' ErrDesc, which becomes the second argument of the message.
            If CreateNewStore = False AndAlso CheckFile(FilePath, ErrDesc) = False Then
                Dim msg As String = String.Format(LanguageHelper.GetString(Me.Name, "MsgOpenErr"), FilePath, ErrDesc)
                LabelSyncErrDescription.Text = msg
                ToolTipError.SetToolTip(LabelSyncErrDescription, msg)
                SetSyncErrorStatus()
                If ShowOpenPSTWarning Then
                    MessageBox.Show(Me, msg, Text, MessageBoxButtons.OK)
                    ShowOpenPSTWarning = False
                End If

                If Not Links Is Nothing Then
100:
                    ' Restores the side's displayed path to the last path saved in settings.
                    LinksFullPath = SettingsPSTPath
                End If
                Exit Sub
            End If


130:
            tmpRdoSession = New RDOSession
            Dim PSTExists As Boolean = File.Exists(FilePath)
            Try
                ' Logs on to the file as a Unicode PST in a private session; the file is created
                ' when CreateNewStore led here without it existing.
                tmpRdoStore = FTOutlookProvider.LogonPSTStore(tmpRdoSession, FilePath, Redemption.TxStoreKind.skPstUnicode, Nothing, Password, SavePassword, True, False, False)

                TmpRdoStoreID = tmpRdoStore.EntryID
                ' The password that opened the store belongs to this file.
                If Not String.IsNullOrEmpty(Password) Then PstPassPath = FilePath
                ' Renaming only applies to a store whose file did not exist before logon.
                If PSTExists = False Then
                    If Not String.IsNullOrEmpty(PstName) Then tmpRdoStore.Name = PstName
                End If
            Catch ex As Exception
                ' Two error numbers get dedicated messages, MsgFileLocked and MsgAccessDenied; any
                ' other is shown with its number through MsgCantOpen.
                If Err.Number = -2147221223 Then
                    ErrDesc = String.Format(LanguageHelper.GetString(Me.Name, "MsgFileLocked"), FilePath)
                ElseIf Err.Number = 5 Then
                    ErrDesc = String.Format(LanguageHelper.GetString(Me.Name, "MsgAccessDenied"), FilePath)
                Else
                    ErrDesc = String.Format(LanguageHelper.GetString(Me.Name, "MsgCantOpen"), FilePath, Err.Number.ToString)
                End If
                LabelSyncErrDescription.Text = ErrDesc
                ToolTipError.SetToolTip(LabelSyncErrDescription, ErrDesc)
                SetSyncErrorStatus()
                If ShowOpenPSTWarning Then
                    MessageBox.Show(Me, ErrDesc, Text, MessageBoxButtons.OK)
                    ShowOpenPSTWarning = False
                End If
                If Not ErrLog Is Nothing Then
                    ErrLog.Log(Err, ex.Message, "FormMain_OpenPST()1", "")
                End If
                If Not Links Is Nothing Then
155:
                    LinksFullPath = SettingsPSTPath
                End If
                Exit Sub
            End Try

            ' The path and ID are saved before filling, so they persist even if FillFolderList
            ' then throws.
            TmpRdoStoreID = tmpRdoStore.EntryID
            LinksFullPath = FilePath
            SettingsPSTPath = FilePath
            SettingsStoreID = TmpRdoStoreID
            FTMainSettings.Default.Save()

            ' Filling happens while the session is still logged on; the tree keeps only names and
            ' EntryIDs after logoff.
            FillFolderList(Tree, tmpRdoStore)

230:
            NonPSTState()
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FormMain_OpenPST()", "")
            End If
            Throw New Exception("Error have been already logged in FormMain_OpenPST()")
        Finally
            Try
                ' Logoff errors are ignored so that the COM objects are still released.
                If Not tmpRdoSession Is Nothing AndAlso tmpRdoSession.LoggedOn Then
                    tmpRdoSession.Logoff()
                End If
            Catch : End Try
            ReleaseComObject(tmpRdoStore)
            tmpRdoStore = Nothing
            ReleaseComObject(tmpRdoSession)
            tmpRdoSession = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Shows a warning and returns True when FileName equals the file chosen in the dialog; an
    ''' empty FileName always returns False.
    ''' </summary>
    Private Function CheckIfChosen(ByRef FileName As String) As Boolean
        Try
100:
            If FileName <> "" Then
110:
                If FileName = OpenFileDialog1.FileName Then
                    MessageBox.Show(Me, LanguageHelper.GetString(Me.Name, "MsgBoxRepeatedPST"), Me.Name)
                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FormMain_CheckIfChosen()", "")
            End If

            Throw New Exception("Error have been already logged in FormMain_CheckIfChosen()")
        End Try
    End Function

#End Region

End Class
