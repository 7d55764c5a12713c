' Shows a review grid of the pending changes between two PST stores so the user can choose which
' ones to apply, then reports back through ApplyChanges. FormChanges_Shown sets the progress bar
' from the six change collections and calls LoadItems. LoadItems adds one row per item and caches
' folder path and icon data through UpdateFolderInfo and GetFolderPath. While loading, it polls
' CancellationPending, which the Cancel button and FormClosing set. Checkbox and direction clicks
' in the grid write back into the Checked and Tag members of the matching collection item.
' Redemption sessions are opened only when an item is opened for viewing, and they are released
' when the form closes.
Imports Redemption
Imports JaldaRel.Helpers.LanguageHelper

Partial Public Class FormChanges
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Session and store for the PST at FTMainSettings PST1Path, the left side. They stay Nothing
    ''' until the user opens an item, and FormClosed logs them off and releases them.
    ''' </summary>
    Private Session1 As RDOSession = Nothing
    ''' <summary>
    ''' Session for the PST at PST2Path, the right side, with the same lazy lifetime as Session1 and
    ''' Store1.
    ''' </summary>
    Private Session2 As RDOSession = Nothing
    Private Store1 As RDOStore = Nothing
    Private Store2 As RDOStore = Nothing
    ''' <summary>
    ''' Fallback subject text for rows with neither a subject nor a company name. FillTexts fills it
    ''' during Load, before Shown builds the rows.
    ''' </summary>
    Private NoSubject As String = ""
    ''' <summary>
    ''' Becomes True only through the Apply button. Cancel, Escape and closing leave it False, so
    ''' the caller can read ApplyChanges after the form is hidden or closed.
    ''' </summary>
    Private _ApplyChanges As Boolean = False
    ''' <summary>
    ''' Maps a folder entry ID to an image-list index. UpdateFolderInfo looks it up so default
    ''' folders get their own icon.
    ''' </summary>
    Private DefaultFolderCollectionValue As Collection
    ''' <summary>
    ''' Set by Cancel and by FormClosing. LoadItems checks it after every row so a long load can be
    ''' stopped.
    ''' </summary>
    Private cancellationPendingValue As Boolean
#Region " Public properties "
    Public Property DefaultFolderCollection As Collection
        Get
            Return DefaultFolderCollectionValue
        End Get
        Set(value As Collection)
            DefaultFolderCollectionValue = value
        End Set
    End Property
    Public Property CancellationPending As Boolean
        Get
            Return cancellationPendingValue
        End Get
        Set(value As Boolean)
            cancellationPendingValue = value
        End Set
    End Property
    Public Property ApplyChanges As Boolean
        Get
            Return _ApplyChanges
        End Get
        Set(value As Boolean)
            _ApplyChanges = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Marks the changes for applying and hands control back to the caller.
    ''' </summary>
    Private Sub ButtonApply_Click(sender As Object,
                            e As System.EventArgs
                           ) Handles ButtonApply.Click
        Try
            'hide and return apply changes = true
            _ApplyChanges = True
            ' Hide, unlike Close, does not raise FormClosing or FormClosed. The instance is
            ' therefore not disposed, and ApplyChanges stays readable.
            Me.Hide()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                "FormChanges_ButtonApply_Click()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Fills the grid from the six change collections in a fixed order: new-left, new-right,
    ''' modified-left, modified-right, deleted-right, deleted-left. Column layout: 0 checkbox, 1
    ''' item icon, 2 shown folder path, 3 full folder path, 4 left subject, 5 left entry ID, 6
    ''' action icon, 7 right subject, 8 right entry ID. The row Tag (0 to 5) records which
    ''' collection the row came from, and CellContentClick relies on it.
    ''' </summary>
    Private Sub LoadItems()
        ' FolderID, FolderPath and FolderItemType cache the current folder's data so
        ' UpdateFolderInfo runs only when the folder changes between consecutive items. Assigning
        ' Nothing to the Long and Int16 gives 0.
        Dim i As Long, dbItem As FTItem, dbDeletedItem As FTDeletedItem, FolderID As Long = Nothing,
            FolderPath As String = "", FolderItemType As Int16 = Nothing, Item As Object
        Try
            ' The wait cursor and the suspended layout are undone in Finally, so they are restored
            ' on success, on error and on an early cancel exit.
            DataGridViewChanges.Cursor = Cursors.WaitCursor
            DataGridViewChanges.SuspendLayout()
100:        DataGridViewChanges.Rows.Clear()

110:        If NewItemsLeftCollection IsNot Nothing Then
120:            If NewItemsLeftCollection.Count > 0 Then
                    'Set up variables to speed up the iterations
130:                Item = NewItemsLeftCollection.Item(1)
                    ' The cache is primed from the first element (VB Collection indexes start at
                    ' 1). The first loop pass then finds a matching FolderID and skips a second
                    ' lookup.
                    UpdateFolderInfo(Item, NewItemsLeftCollection.Item(1).FolderLeftEntryID, FolderID, FolderPath, FolderItemType)
140:                For Each dbItem In NewItemsLeftCollection
145:                    ToolStripProgressBar1.Value += 1
                        'Asolete, should be used only when it is necessary to update collection
150:                    If Not dbItem.FolderID = FolderID Then
                            'Update the variables as new folder has been detected and it is necessary to update folder information
160:                        Item = dbItem
                            ' UpdateFolderInfo takes the item ByRef As Object, so it is passed
                            ' through the Object variable Item rather than the typed loop
                            ' variable.
                            UpdateFolderInfo(Item, dbItem.FolderLeftEntryID, FolderID, FolderPath, FolderItemType)
                            ' Casts back from the ByRef Object so the typed loop variable refers
                            ' to whatever UpdateFolderInfo left in Item.
                            dbItem = CType(Item, FTItem)
                        End If

170:                    i = DataGridViewChanges.Rows.Add
180:                    With DataGridViewChanges.Rows(i)
190:                        .Cells(0).Value = True
200:                        .Cells(1).Value = GetItemImage(FolderItemType, dbItem.MessageClass)
210:                        .Cells(2).Value = FolderPath
215:                        .Cells(3).Value = FolderPath 'because PATH is used also as SORTING option
220:                        .Cells(6).Value = GetSyncAction(0) 'gets image for action "new item in LEFT pst file"
225:                        .Cells(6).Tag = 0
230:                        .Cells(7).Value = GetSubject(dbItem.RightSubject, dbItem.RightCompanyName, NoSubject)
240:                        .Cells(8).Value = dbItem.EntryID
245:                        .Tag = 0
                        End With

                        ' Lets queued UI messages run between rows, so a Cancel click can set
                        ' CancellationPending and the grid repaints while loading.
                        Application.DoEvents()
                        ' Exit Sub inside the Try still runs Finally. Rows already added stay in
                        ' the grid.
                        If CancellationPending = True Then : Exit Sub : End If
                    Next
                End If
            End If
250:        If NewItemsRightCollection IsNot Nothing Then
260:            If NewItemsRightCollection.Count > 0 Then
                    'Set up variables to speed up the iterations
270:                Item = NewItemsRightCollection.Item(1)
                    ' New-right items use the right-side folder entry ID as the key for the
                    ' default-folder lookup, and fill the left subject and entry-ID columns.
                    UpdateFolderInfo(Item, NewItemsRightCollection.Item(1).FolderRightEntryID, FolderID, FolderPath, FolderItemType)
280:                For Each dbItem In NewItemsRightCollection
285:                    ToolStripProgressBar1.Value += 1
                        'Asolete, should be used only when it is necessary to update collection
290:                    If Not dbItem.FolderID = FolderID Then
                            'Update the variables as new folder has been detected and it is necessary to update folder information
300:                        Item = dbItem
                            UpdateFolderInfo(Item, dbItem.FolderRightEntryID, FolderID, FolderPath, FolderItemType)
                            dbItem = CType(Item, FTItem)
                        End If

310:                    i = DataGridViewChanges.Rows.Add
320:                    With DataGridViewChanges.Rows(i)
330:                        .Cells(0).Value = True
340:                        .Cells(1).Value = GetItemImage(FolderItemType, dbItem.MessageClass)
350:                        .Cells(2).Value = FolderPath
355:                        .Cells(3).Value = FolderPath 'because PATH is used also as SORTING option
357:                        .Cells(6).Value = GetSyncAction(1) 'gets image for action "new item in RIGHT pst file"
358:                        .Cells(6).Tag = 1
360:                        .Cells(4).Value = GetSubject(dbItem.LeftSubject, dbItem.LeftCompanyName, NoSubject)
370:                        .Cells(5).Value = dbItem.EntryID
375:                        .Tag = 1
                        End With

                        Application.DoEvents()
                        If CancellationPending = True Then : Exit Sub : End If
                    Next
                End If
            End If
380:        If ModifiedItemsLeftCollection IsNot Nothing Then
390:            If ModifiedItemsLeftCollection.Count > 0 Then
                    'Set up variables to speed up the iterations
400:                Item = ModifiedItemsLeftCollection.Item(1)
                    ' Modified-left rows get row Tag 2 and action cell Tag 3. The item's own Tag
                    ' is also set to 3, so the item and the grid both start with the same sync
                    ' direction. Clicking column 6 later flips both between 2 and 3.
                    UpdateFolderInfo(Item, ModifiedItemsLeftCollection.Item(1).FolderLeftEntryID, FolderID, FolderPath, FolderItemType)
410:
                End If
420:            For Each dbItem In ModifiedItemsLeftCollection
425:                ToolStripProgressBar1.Value += 1
                    'Obsolate, should be used only when it is necessary to update collection
430:                If Not dbItem.FolderID = FolderID Then
                        'Update the variables as new folder has been detected and it is necessary to update folder information
440:                    Item = dbItem
                        UpdateFolderInfo(Item, dbItem.FolderLeftEntryID, FolderID, FolderPath, FolderItemType)
                        dbItem = CType(Item, FTItem)
                    End If

450:                i = DataGridViewChanges.Rows.Add
460:                With DataGridViewChanges.Rows(i)
470:                    .Cells(0).Value = True
480:                    .Cells(1).Value = GetItemImage(FolderItemType, dbItem.MessageClass)
490:                    .Cells(2).Value = FolderPath
495:                    .Cells(3).Value = FolderPath 'because PATH is used also as SORTING option
500:                    .Cells(4).Value = GetSubject(dbItem.LeftSubject, dbItem.LeftCompanyName, NoSubject)
503:                    .Cells(5).Value = dbItem.EntryID
505:                    .Cells(6).Value = GetSyncAction(3) 'gets image for action "updated item"
507:                    .Cells(6).Tag = 3
515:                    dbItem.Tag = 3 'since DB item direction is left->right (2) it is necessary to invert it because it is right one that is synced.
510:                    .Cells(7).Value = GetSubject(dbItem.RightSubject, dbItem.RightCompanyName, NoSubject)
512:                    .Cells(8).Value = dbItem.PairEntryID
514:                    .Tag = 2 'sync2PST item direction is left->right
                    End With

                    Application.DoEvents()
                    ' Same cancellation check as in the other loops. Stopping here skips the
                    ' modified-right and both delete collections.
                    If CancellationPending = True Then : Exit Sub : End If
                Next
            End If

520:        If ModifiedItemsRightCollection IsNot Nothing Then
530:            If ModifiedItemsRightCollection.Count > 0 Then
                    'Set up variables to speed up the iterations
540:                Item = ModifiedItemsRightCollection.Item(1)
                    ' Modified-right rows get row Tag 3 and action cell Tag 2, the mirror of the
                    ' modified-left rows. The left folder entry ID is used as the key for the
                    ' default-folder lookup here and in the loop.
                    UpdateFolderInfo(Item, ModifiedItemsRightCollection.Item(1).FolderLeftEntryID, FolderID, FolderPath, FolderItemType)
                End If
550:            For Each dbItem In ModifiedItemsRightCollection
555:                ToolStripProgressBar1.Value += 1
                    'Asolete, should be used only when it is necessary to update collection
560:                If Not dbItem.FolderID = FolderID Then
                        'Update the variables as new folder has been detected and it is necessary to update folder information
570:                    Item = dbItem
                        UpdateFolderInfo(Item, dbItem.FolderLeftEntryID, FolderID, FolderPath, FolderItemType)
                        dbItem = CType(Item, FTItem)
                    End If

580:                i = DataGridViewChanges.Rows.Add
590:                With DataGridViewChanges.Rows(i)
600:                    .Cells(0).Value = True
610:                    .Cells(1).Value = GetItemImage(FolderItemType, dbItem.MessageClass)
620:                    .Cells(2).Value = FolderPath
625:                    .Cells(3).Value = FolderPath 'because PATH is used also as SORTING option
630:                    .Cells(4).Value = GetSubject(dbItem.LeftSubject, dbItem.LeftCompanyName, NoSubject)
632:                    .Cells(5).Value = dbItem.PairEntryID
635:                    .Cells(6).Value = GetSyncAction(2) 'gets image for action "updated item"
637:                    .Cells(6).Tag = 2
649:                    dbItem.Tag = 2
640:                    .Cells(7).Value = GetSubject(dbItem.RightSubject, dbItem.RightCompanyName, NoSubject)
645:                    .Cells(8).Value = dbItem.EntryID
648:                    .Tag = 3
                    End With

                    Application.DoEvents()
                    If CancellationPending = True Then : Exit Sub : End If
                Next
            End If
650:        If DeletesRightCollection IsNot Nothing Then
660:            If DeletesRightCollection.Count > 0 Then
                    'Set up variables to speed up the iterations
670:                Item = DeletesRightCollection.Item(1)
                    ' Deleted rows index the image list directly with FolderItemType, without the
                    ' distribution-list check in GetItemImage. A right-side delete shows the
                    ' subject and PairItemEntryID in the left columns and gets row Tag 4.
                    UpdateFolderInfo(Item, DeletesRightCollection.Item(1).FolderEntryID, FolderID, FolderPath, FolderItemType)
                End If
680:            For Each dbDeletedItem In DeletesRightCollection
685:                ToolStripProgressBar1.Value += 1
                    'Asolete, should be used only when it is necessary to update collection
690:                If Not dbDeletedItem.FolderID = FolderID Then
                        'Update the variables as new folder has been detected and it is necessary to update folder information
700:                    Item = dbDeletedItem
                        UpdateFolderInfo(Item, dbDeletedItem.FolderEntryID, FolderID, FolderPath, FolderItemType)
                        dbDeletedItem = CType(Item, FTDeletedItem)
                    End If

710:                i = DataGridViewChanges.Rows.Add
720:                With DataGridViewChanges.Rows(i)
730:                    .Cells(0).Value = True
740:                    .Cells(1).Value = FormMain.ImageList1.Images.Item(FolderItemType)
750:                    .Cells(2).Value = FolderPath
755:                    .Cells(3).Value = FolderPath 'because PATH is used also as SORTING option
760:                    .Cells(4).Value = GetSubject(dbDeletedItem.Subject, dbDeletedItem.CompanyName, NoSubject)
762:                    .Cells(5).Value = dbDeletedItem.PairItemEntryID
765:                    .Cells(6).Value = GetSyncAction(4) 'gets image for action "deleted item"
767:                    .Cells(6).Tag = 4
769:                    .Tag = 4
                    End With

                    Application.DoEvents()
                    If CancellationPending = True Then : Exit Sub : End If
                Next
            End If
770:        If DeletesLeftCollection IsNot Nothing Then
780:            If DeletesLeftCollection.Count > 0 Then
                    'Set up variables to speed up the iterations
790:                Item = DeletesLeftCollection.Item(1)
                    ' A left-side delete fills the right subject and entry-ID columns and gets row
                    ' Tag 5. CellContentClick uses that tag to look the item up by the column 8
                    ' value.
                    UpdateFolderInfo(Item, DeletesLeftCollection.Item(1).FolderEntryID, FolderID, FolderPath, FolderItemType)
                End If
800:            For Each dbDeletedItem In DeletesLeftCollection
805:                ToolStripProgressBar1.Value += 1
                    'Asolete, should be used only when it is necessary to update collection
810:                If Not dbDeletedItem.FolderID = FolderID Then
                        'Update the variables as new folder has been detected and it is necessary to update folder information
820:                    Item = dbDeletedItem
                        UpdateFolderInfo(Item, dbDeletedItem.FolderEntryID, FolderID, FolderPath, FolderItemType)
                        dbDeletedItem = CType(Item, FTDeletedItem)
                    End If

830:                i = DataGridViewChanges.Rows.Add
840:                With DataGridViewChanges.Rows(i)
850:                    .Cells(0).Value = True
860:                    .Cells(1).Value = FormMain.ImageList1.Images.Item(FolderItemType)
870:                    .Cells(2).Value = FolderPath
875:                    .Cells(3).Value = FolderPath 'because PATH is used also as SORTING option
877:                    .Cells(6).Value = GetSyncAction(4) 'gets image for action "deleted item"
879:                    .Cells(6).Tag = 4
880:                    .Cells(7).Value = GetSubject(dbDeletedItem.Subject, dbDeletedItem.CompanyName, NoSubject)
890:                    .Cells(8).Value = dbDeletedItem.PairItemEntryID
895:                    .Tag = 5
                    End With

                    Application.DoEvents()
                    ' Last cancellation check. After this loop every collection has been added and
                    ' Finally restores the grid.
                    If CancellationPending = True Then : Exit Sub : End If
                Next
            End If
        Catch ex As Exception
            ' Logs first and then throws a new generic exception, so FormChanges_Shown catches the
            ' failure and re-enables Apply. The original exception is not passed on as inner.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_LoadItems()", "")
            Throw New System.Exception("Error have been already logged in FormChanges_LoadItems()")
        Finally
            DataGridViewChanges.ResumeLayout()
            DataGridViewChanges.Cursor = Cursors.Default
            ' Clearing the loop variables in Finally drops the references to the last processed
            ' items.
            dbItem = Nothing
            dbDeletedItem = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the icon for a row: index 18 for distribution lists, otherwise the image-list entry
    ''' at ItemType. ItemType comes from UpdateFolderInfo and is either a default-folder index or
    ''' DefaultItemType plus 9.
    ''' </summary>
    Private Function GetItemImage(ItemType As Int16, MessageClass As String) As System.Drawing.Image
        Dim Image As System.Drawing.Image = Nothing
        Try
            'Distribution lists get their own image, otherwise the image of the item type is used
            If MessageClass.ToLower.Equals("ipm.distlist") Or MessageClass.ToLower.Equals("ipf.distlist") Then
                Image = FormMain.ImageList1.Images.Item(18)
            Else
                Image = FormMain.ImageList1.Images.Item(ItemType)
            End If
        Catch ex As Exception
            ' A Nothing MessageClass or an out-of-range index ends up here, and the method returns
            ' Nothing, leaving the icon cell empty.
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_SetImage()", "")
        End Try
        Return Image
    End Function
    ''' <summary>
    ''' Picks the text to show for an item. Example: Subject "" and CompanyName "Contoso" gives
    ''' "Contoso". Both empty gives NoSubject. Because VB's = treats Nothing as equal to "", a
    ''' Nothing subject also falls through to the fallbacks.
    ''' </summary>
    Private Function GetSubject(Subject As String, CompanyName As String, NoSubject As String) As String
        Try
227:        If Subject = "" Then
                If CompanyName = "" Then
                    Subject = NoSubject
                Else
                    Subject = CompanyName
                End If
            End If
            Return Subject
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_SetSubject()", "")
            ' On any failure the placeholder text is shown instead of a partial value.
            Return NoSubject
        End Try
    End Function
    ''' <summary>
    ''' Refreshes the folder cache used by LoadItems: the display path from the item's FolderPath,
    ''' the icon index, and the FolderID that marks which folder the cache belongs to. All three
    ''' outputs are ByRef, so the caller's variables are updated in place.
    ''' </summary>
    Private Sub UpdateFolderInfo(ByRef Item As Object,
                                 FolderEntryID As String,
                                 ByRef FolderID As Long,
                                 ByRef FolderPath As String,
                                 ByRef FolderItemType As Int16)
        Try
            If Item IsNot Nothing Then
                ' Item is typed Object, so .FolderPath, .DefaultItemType and .FolderID are
                ' resolved late-bound at run time. This works for both FTItem and FTDeletedItem as
                ' long as each exposes those members.
                With Item
                    'Get default folder type from collection and replace with item type
                    'best way is to check the entry ID and not path since some folers contain dates and they might be seen as different folders
                    FolderPath = GetFolderPath(.FolderPath)
130:                If DefaultFolderCollection.Contains(FolderEntryID) Then
140:                    FolderItemType = DefaultFolderCollection.Item(FolderEntryID)
                    Else
                        'otherwise just offset in order not to mix up item types
                        'defaultfolders cannot have higher values than 7 [subscriptions]
150:                    FolderItemType = .DefaultItemType + 9
                    End If
                End With
            End If
            ' FolderID is copied after the With block. LoadItems compares it with each following
            ' item's FolderID to decide whether to call this method again.
            FolderID = Item.FolderID
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_UpdateFolderInfo()", "")
            ' Rethrows after logging, so a failed folder lookup aborts LoadItems through its own
            ' Catch rather than leaving rows with stale folder data.
            Throw New System.Exception("Error have been already logged in FormChanges_UpdateFolderInfo()")
        Finally
            ' The forced collection runs on every folder change during loading, so loads that span
            ' many folders pay this cost repeatedly.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub
    ''' <summary>
    ''' Strips the first two characters and the first path segment, then decodes escaped separators.
    ''' Example: "\\Personal Folders\Inbox\Sub" becomes "Personal Folders\Inbox\Sub", the first "\"
    ''' is at index 16, so the result is "Inbox\Sub".
    ''' </summary>
    Private Function GetFolderPath(FolderPath As String) As String
        Try
            ' Paths of two characters or fewer are left unchanged before the segment search.
            If FolderPath.Length > 2 Then
                FolderPath = FolderPath.Substring(2)
            End If
            Dim Position As Integer = 0
            Position = FolderPath.IndexOf("\")
            ' A backslash at index 0, no backslash at all, or a backslash as the last character
            ' leaves the path as it is.
            If Position > 0 Then
                If FolderPath.Length > Position + 1 Then
                    FolderPath = FolderPath.Substring(Position + 1)
                End If
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_GetFolderPath()", "")
            ' On error an empty path is returned, so the folder cells show blank instead of
            ' failing the row.
            Return ""
        End Try
        ' Decoding "%25" last keeps a literal escape intact. For example, "%252F" becomes "%2F"
        ' rather than "/".
        FolderPath = FolderPath.Replace("%2F", "/")
        FolderPath = FolderPath.Replace("%5C", "\")
        FolderPath = FolderPath.Replace("%25", "%")
        Return FolderPath
    End Function
    ''' <summary>
    ''' Stops a running LoadItems and closes the form. ApplyChanges stays False.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Try
            'Escape the loading
            CancellationPending = True
            ' Close raises FormClosing and FormClosed, which log off the sessions and dispose the
            ' form.
            Me.Close()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                "FormChanges.ButtonCancel_Click()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the grid sized to the form, leaving 32 pixels of width and 222 pixels of height for
    ''' borders and the controls around it.
    ''' </summary>
    Private Sub FormChanges_ClientSizeChanged(sender As Object, e As EventArgs) Handles Me.ClientSizeChanged
        Try
160:        DataGridViewChanges.Width = Me.Width - 32
170:        DataGridViewChanges.Height = Me.Height - 222
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_ClientSizeChanged()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Logs off and releases both Redemption sessions and stores that DisplayMessage may have
    ''' opened, then disposes the form.
    ''' </summary>
    Private Sub FormChanges_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Each side has its own Try, so a failed logoff on the first store does not stop
            ' cleanup of the second.
            Try
                If Session1 IsNot Nothing Then
                    If Session1.LoggedOn Then Session1.Logoff()
                End If
            Catch ex As Exception
            Finally
                ' Release happens in Finally, so it runs even when Logoff throws. The fields are
                ' set to Nothing so they are not released again.
                ReleaseComObject(Store1)
                Store1 = Nothing
                ReleaseComObject(Session1)
                Session1 = Nothing
            End Try
            Try
                If Session2 IsNot Nothing Then
                    If Session2.LoggedOn Then Session2.Logoff()
                End If
            Catch
            Finally
                ReleaseComObject(Store2)
                Store2 = Nothing
                ReleaseComObject(Session2)
                Session2 = Nothing
            End Try
        Catch 'do nothing, if not done in the formsProgressTask_Closed
        Finally
            ' Two collect-and-wait passes let COM wrappers finalized in the first pass be
            ' collected in the second.
            GC.Collect() : GC.WaitForPendingFinalizers()
            GC.Collect() : GC.WaitForPendingFinalizers()
        End Try
        ' The form disposes itself here, so the instance must not be reused after it has closed.
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Loads the grid once the form is visible, so the progress bar and status text update during
    ''' the load.
    ''' </summary>
    Private Sub FormChanges_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Apply is disabled until loading ends. The progress maximum is the sum of all six
        ' collection counts, which matches the one increment per row in LoadItems. If any
        ' collection is Nothing, the Count access throws and the Catch below runs.
        Try
90:         ButtonApply.Enabled = False
100:        ToolStripProgressBar1.Minimum = 0
110:        ToolStripProgressBar1.Value = 0
120:        ToolStripProgressBar1.Maximum = NewItemsLeftCollection.Count + NewItemsRightCollection.Count +
                ModifiedItemsLeftCollection.Count + ModifiedItemsRightCollection.Count +
                DeletesLeftCollection.Count + DeletesRightCollection.Count
130:        ToolStripStatusLabel1.Text = GetString(Me.Name, "ToolStripStatusLabel1.Text.Loading")
140:        LoadItems()
150:        If ToolStripProgressBar1.Maximum = 0 Then
160:            ToolStripProgressBar1.Maximum = 1
170:            ToolStripProgressBar1.Value = 1
            End If
180:        ToolStripStatusLabel1.Text = GetString(Me.Name, "ToolStripStatusLabel1.Text.Complete")
190:        Call ChangeFolderNameString()
            ' Reached after LoadItems returns, including after a cancellation. If the total was
            ' zero, the bar was first set to 1 of 1 so it shows as complete.
            ButtonApply.Enabled = True
        Catch ex As Exception
            ' Apply is re-enabled even when loading failed, so the form does not stay locked.
            ButtonApply.Enabled = True
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_Shown()", "")
        End Try

    End Sub
    ''' <summary>Displays message in the store</summary>
    ''' <remarks>Uses Store object instead of a session</remarks>
    Private Sub DisplayMessage(ByRef Session As RDOSession, ByRef Store As RDOStore, StorePath As String, EntryID As String)
        ' Opens an item from one PST in its own window. Session and Store are ByRef form fields,
        ' so the first call creates the session and logs on to the store, and later calls reuse
        ' them.
        Dim Message As Object = Nothing
        Try
            ' Returns quietly when there is no entry ID or no store path. For example, a row that
            ' has no item on this side simply opens nothing.
            If String.IsNullOrEmpty(EntryID) Then Exit Sub 'no EntryID available
            If String.IsNullOrEmpty(StorePath) Then Exit Sub 'no store available
            ' A session that exists and is still logged on is reused with its existing store,
            ' without checking that StorePath has changed.
            If Session Is Nothing Then
                Session = New RDOSession
                Store = Session.LogonPstStore(StorePath)
            ElseIf Not Session.LoggedOn Then
                Store = Session.LogonPstStore(StorePath)
            End If
            ' Store.GetMessageFromID looks the message up in the opened store. A Nothing result is
            ' skipped, and an invalid ID is logged by the Catch.
            Message = Store.GetMessageFromID(EntryID)
            If Message IsNot Nothing Then Message.Display()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_DisplayMessage()", "")
        Finally
            ' Only the message wrapper is released here. The session and store stay open until
            ' FormClosed.
            ReleaseComObject(Message)
            Message = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected change on both sides: the left entry ID in PST1 and then the right entry
    ''' ID in PST2. Each side has its own Try, so a failure on one still lets the other open.
    ''' </summary>
    Private Sub OpenItemToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles OpenItemToolStripMenuItem.Click
        Dim EntryID As String
        Try
            ' Reads the sixth and ninth entries of SelectedCells. CellMouseDown selects the whole
            ' row on a right-click so these entries come from a single row.
            EntryID = CType(DataGridViewChanges.SelectedCells.Item(5).Value, String)
            If Not String.IsNullOrEmpty(EntryID) Then
                DisplayMessage(Session1, Store1, FTMainSettings.Default.PST1Path, EntryID)
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_OpenItemToolStripMenuItem_Click1()", "")
        End Try
        Try
            EntryID = CType(DataGridViewChanges.SelectedCells.Item(8).Value, String)
            If Not String.IsNullOrEmpty(EntryID) Then
                DisplayMessage(Session2, Store2, FTMainSettings.Default.PST2Path, EntryID)
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                    "FormChanges_OpenItemToolStripMenuItem_Click2()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Handles clicks on the checkbox column and the action column. The row Tag selects the source
    ''' collection: 0 new-left, 1 new-right, 2 modified-left, 3 modified-right, 4 deleted-right, 5
    ''' deleted-left. Each lookup uses the cell that holds that collection's key.
    ''' </summary>
    Private Sub DataGridViewChanges_CellContentClick(sender As Object,
                                                e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles DataGridViewChanges.CellContentClick
        ' EditedFormattedValue is read because, during CellContentClick, the checkbox's new state
        ' has not yet been committed to Value.
        Dim CheckedValue As Boolean
        Try
100:        If e.RowIndex >= 0 Then
110:            If e.ColumnIndex = 0 Then
120:                CheckedValue = DataGridViewChanges.Rows(e.RowIndex).Cells(0).EditedFormattedValue
130:                Select Case DataGridViewChanges.Rows(e.RowIndex).Tag
                        ' The lookups rely on each collection being keyed by the entry ID stored
                        ' in the given cell. A missing key throws and is ignored by the empty
                        ' Catch, which leaves that item's Checked flag unchanged.
                        Case 0
                            Try : NewItemsLeftCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(8).Value).checked = CheckedValue : Catch : End Try
                        Case 1
                            Try : NewItemsRightCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(5).Value).checked = CheckedValue : Catch : End Try
                        Case 2
                            Try : ModifiedItemsLeftCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(5).Value).checked = CheckedValue : Catch : End Try
                        Case 3
                            Try : ModifiedItemsRightCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(8).Value).checked = CheckedValue : Catch : End Try
                        Case 4
                            Try : DeletesRightCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(5).Value).checked = CheckedValue : Catch : End Try
                        Case 5
                            Try : DeletesLeftCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(8).Value).checked = CheckedValue : Catch : End Try
                    End Select
                    ' After any single change the check-all box shows Indeterminate.
                    ' CheckBoxCheckAll_CheckedChanged exits on that state, so the other rows keep
                    ' their values.
                    CheckBoxCheckAll.CheckState = CheckState.Indeterminate
150:
                ElseIf e.ColumnIndex = 6 Then
160:                Me.Tag = DataGridViewChanges.Rows(e.RowIndex).Cells(6).Tag
170:                Select Case Me.Tag
                        ' Only modified rows carry action Tag 2 or 3, so clicks on new or deleted
                        ' rows (Tags 0, 1, 4) change nothing. Me.Tag only holds the current value
                        ' for the Select. Each click flips the icon and the direction, 2 to 3 or 3
                        ' to 2.
                        Case 2 'from Right to left
220:                        DataGridViewChanges.Rows(e.RowIndex).Cells(6).Value = GetSyncAction(3)
230:                        DataGridViewChanges.Rows(e.RowIndex).Cells(6).Tag = 3
235:                        If DataGridViewChanges.Rows(e.RowIndex).Tag = 2 Then
                                ' A row Tag of 2 means the row came from the modified-left
                                ' collection, keyed by column 5. Any other row Tag is treated as
                                ' modified-right, keyed by column 8.
                                Try : ModifiedItemsLeftCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(5).Value).tag = 3 : Catch : End Try
                            Else
                                Try : ModifiedItemsRightCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(8).Value).tag = 3 : Catch : End Try
                            End If
                        ' This is the reverse flip. The item Tag is set to the same value as the
                        ' cell Tag, so the grid and the collection stay in step.
                        Case 3 'from left to right
240:                        DataGridViewChanges.Rows(e.RowIndex).Cells(6).Value = GetSyncAction(2)
250:                        DataGridViewChanges.Rows(e.RowIndex).Cells(6).Tag = 2
255:                        If DataGridViewChanges.Rows(e.RowIndex).Tag = 2 Then
                                Try : ModifiedItemsLeftCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(5).Value).tag = 2 : Catch : End Try
                            Else
                                Try : ModifiedItemsRightCollection.Item(DataGridViewChanges.Rows(e.RowIndex).Cells(8).Value).tag = 2 : Catch : End Try
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                        "FormChanges_DataGridViewChanges_CellContentClick()", "")
        End Try
    End Sub
    ''' <summary>
    ''' On a right-click, selects the row under the mouse unless it is already selected. The context
    ''' menu then acts on that row.
    ''' </summary>
    Private Sub DataGridViewChanges_CellMouseDown(sender As Object,
                                                  e As DataGridViewCellMouseEventArgs) _
                                                   Handles DataGridViewChanges.CellMouseDown
        Try
            If e.Button = MouseButtons.Right Then
                ' Row index -1 is the header row, which is skipped. An already selected row is
                ' left as it is, so an existing multi-row selection is kept.
                If e.RowIndex >= 0 AndAlso Not DataGridViewChanges.Rows(e.RowIndex).Selected Then
                    DataGridViewChanges.ClearSelection()
                    DataGridViewChanges.Rows(e.RowIndex).Selected = True
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Sorts by folder (column 2), left subject (column 4) or right subject (column 7). Each click
    ''' first sorts the other two columns ascending and clears their sort glyphs, then sorts the
    ''' clicked column.
    ''' </summary>
    Private Sub DataGridViewChanges_ColumnHeaderMouseClick(sender As Object,
                                                           e As DataGridViewCellMouseEventArgs) _
                                                           Handles DataGridViewChanges.ColumnHeaderMouseClick
        Try
            If e.ColumnIndex = 2 Then
                DataGridViewChanges.Sort(DataGridViewChanges.Columns(4), System.ComponentModel.ListSortDirection.Ascending)
                DataGridViewChanges.Columns(4).HeaderCell.SortGlyphDirection = SortOrder.None
                DataGridViewChanges.Sort(DataGridViewChanges.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
                DataGridViewChanges.Columns(7).HeaderCell.SortGlyphDirection = SortOrder.None
                ' The clicked column's glyph records its last direction. None or Descending gives
                ' Ascending, and Ascending gives Descending, so repeated clicks toggle the order.
                If DataGridViewChanges.Columns(2).HeaderCell.SortGlyphDirection = SortOrder.Descending _
                    Or DataGridViewChanges.Columns(2).HeaderCell.SortGlyphDirection = SortOrder.None Then
                    DataGridViewChanges.Sort(DataGridViewChanges.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                    DataGridViewChanges.Columns(2).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    DataGridViewChanges.Sort(DataGridViewChanges.Columns(2), System.ComponentModel.ListSortDirection.Descending)
                    DataGridViewChanges.Columns(2).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
            ElseIf e.ColumnIndex = 4 Then
                DataGridViewChanges.Sort(DataGridViewChanges.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                DataGridViewChanges.Columns(2).HeaderCell.SortGlyphDirection = SortOrder.None
                DataGridViewChanges.Sort(DataGridViewChanges.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
                DataGridViewChanges.Columns(7).HeaderCell.SortGlyphDirection = SortOrder.None
                If DataGridViewChanges.Columns(4).HeaderCell.SortGlyphDirection = SortOrder.Descending _
                    Or DataGridViewChanges.Columns(4).HeaderCell.SortGlyphDirection = SortOrder.None Then
                    DataGridViewChanges.Sort(DataGridViewChanges.Columns(4), System.ComponentModel.ListSortDirection.Ascending)
                    DataGridViewChanges.Columns(4).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    DataGridViewChanges.Sort(DataGridViewChanges.Columns(4), System.ComponentModel.ListSortDirection.Descending)
                    DataGridViewChanges.Columns(4).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
            ElseIf e.ColumnIndex = 7 Then
                DataGridViewChanges.Sort(DataGridViewChanges.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                DataGridViewChanges.Columns(2).HeaderCell.SortGlyphDirection = SortOrder.None
                DataGridViewChanges.Sort(DataGridViewChanges.Columns(4), System.ComponentModel.ListSortDirection.Ascending)
                DataGridViewChanges.Columns(4).HeaderCell.SortGlyphDirection = SortOrder.None
                If DataGridViewChanges.Columns(7).HeaderCell.SortGlyphDirection = SortOrder.Descending _
                    Or DataGridViewChanges.Columns(7).HeaderCell.SortGlyphDirection = SortOrder.None Then
                    DataGridViewChanges.Sort(DataGridViewChanges.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
                    DataGridViewChanges.Columns(7).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    DataGridViewChanges.Sort(DataGridViewChanges.Columns(7), System.ComponentModel.ListSortDirection.Descending)
                    DataGridViewChanges.Columns(7).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                                                            "FormChanges_DataGridViewChanges_ColumnHeaderMouseClick()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shortens the shown folder paths again when the folder column is resized, so the truncation
    ''' matches the new width.
    ''' </summary>
    Private Sub DataGridViewChanges_ColumnWidthChanged(sender As Object,
                                           e As DataGridViewColumnEventArgs) _
                                            Handles DataGridViewChanges.ColumnWidthChanged
        Try
            If e.Column.Index = 2 Then ChangeFolderNameString() 'if column resized in gridview then update the shown folder names
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fits each full path from column 3 into column 2, keeping the end of the path and prefixing
    ''' "...". It assumes about 5 pixels per character, less 6 characters of margin.
    ''' </summary>
    Private Sub ChangeFolderNameString()
        Dim Row As DataGridViewRow, Start As Long = 0, Length As Long = 0
        Try
            For Each Row In DataGridViewChanges.Rows
                If Not String.IsNullOrEmpty(Row.Cells(3).Value) Then
                    Length = Row.Cells(3).Value.length
                    ' Example: a 40-character path in a 150-pixel cell gives Start = 40 - 30 + 6 =
                    ' 16, so "..." plus the last 24 characters is shown. At 250 pixels, Start is
                    ' -4 and the full path is shown. At 20 pixels, Start is 42 and only "..." is
                    ' shown.
                    Start = Length - (Row.Cells(2).Size.Width \ 5) + 6
                    If Start <= 0 Then
                        Start = 0
                        Row.Cells(2).Value = Row.Cells(3).Value.ToString.Substring(Start)
                    ElseIf Start < Length Then
                        Row.Cells(2).Value = "..." & Row.Cells(3).Value.ToString.Substring(Start)
                    Else
                        Row.Cells(2).Value = "..."
                    End If
                    ' Yields to the UI after each row, since grids with many rows can take a while
                    ' to recompute.
                    Application.DoEvents()
                End If
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Saves the "show changes" checkbox state to the user settings right away, so the choice
    ''' persists even if the form is cancelled.
    ''' </summary>
    Private Sub CheckBoxShow_Click(sender As Object, e As EventArgs) Handles CheckBoxShow.Click
        Try
            SettingsFormSettings.Default.CheckShowChanges = CheckBoxShow.CheckState
            SettingsFormSettings.Default.Save()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                        "FormChanges_CheckBoxShow_Click()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Shows the PST names and loads the translated texts before the form appears.
    ''' FormChanges_Shown depends on NoSubject being set here.
    ''' </summary>
    Private Sub FormChanges_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            LabelPSTNames.Text = PSTNames
            Call FillTexts()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_Load()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Pulls each visible caption from the language resources, keyed by the form name. A failure is
    ''' rethrown after logging, so FormChanges_Load logs it a second time.
    ''' </summary>
    Private Sub FillTexts()
        Try
            NoSubject = GetString(Me.Name, "NoSubject")
            Me.Text = GetString(Me.Name, "Me.Text")
            Label2.Text = GetString(Me.Name, "Label2.Text")
            CheckBoxShow.Text = GetString(Me.Name, "CheckBoxShow.Text")
            ButtonHelp.Text = GetString(Me.Name, "ButtonHelp.Text")
            ButtonApply.Text = GetString(Me.Name, "ButtonApply.Text")
            ButtonCancel.Text = GetString(Me.Name, "ButtonCancel.Text")
            DataGridViewColumnFolder.HeaderText = GetString(Me.Name, "DataGridViewColumnFolder.HeaderText")
            DataGridViewPST1.HeaderText = GetString(Me.Name, "DataGridViewPST1.HeaderText")
            DataGridViewPST2.HeaderText = GetString(Me.Name, "DataGridViewPST2.HeaderText")
            OpenItemToolStripMenuItem.Text = GetString(Me.Name, "OpenItemToolStripMenuItem.Text")
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FillTexts_Load()", "")
            Throw New System.Exception("Error have been already logged in FillTexts_Load()")
        End Try
    End Sub
    ''' <summary>
    ''' Maps an action code to its icon. Codes 0 and 1 are new items, 2 and 3 are update directions
    ''' that the grid toggles, and 4 is a delete.
    ''' </summary>
    Private Function GetSyncAction(Direction As Int16) As System.Drawing.Image
        Try
            Select Case Direction
                Case 0 'new item from right to left
                    Return My.Resources.sync2pst_changes_newleft
                Case 1 'new item from left to right
                    Return My.Resources.sync2pst_changes_newright
                Case 2 'updated item from left to right
                    Return My.Resources.sync2pst_syncleft_16x16
                Case 3 'updated item from right to left
                    Return My.Resources.sync2pst_syncright_16x16
                Case 4 'deleted item, doesn't matter from left or right
                    Return My.Resources.sync2pst_changes_delete
                ' Any other code returns Nothing, which leaves the action cell without an image.
                Case Else
                    Return Nothing
            End Select
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Opens the context help page only when the helper library object exists.
    ''' </summary>
    Private Sub ButtonHelp_Click(sender As Object, e As EventArgs) Handles ButtonHelp.Click
        Try
            If FTMainVariables.oLib4Team IsNot Nothing Then FTMainVariables.oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "Form_Changes_ButtonHelp_Click()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Applies the check-all state to every grid row and to the Checked flag of every item in all
    ''' six collections.
    ''' </summary>
    Private Sub CheckBoxCheckAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCheckAll.CheckedChanged
        Dim State As Boolean
        Try
            ' The early exit for Indeterminate also stops CellContentClick, when it sets
            ' Indeterminate, from overwriting every row.
            If CheckBoxCheckAll.CheckState = CheckState.Indeterminate Then Exit Sub 'leave if some thing is checked and other is not, we need user input
            If CheckBoxCheckAll.CheckState = CheckState.Checked Then
                State = True
            ElseIf CheckBoxCheckAll.CheckState = CheckState.Unchecked Then
                State = False
            End If
            ' The grid and each collection have their own Try. A failure in one, such as a
            ' collection that is Nothing, is logged and the remaining ones are still updated.
            Try
                For Each dr As DataGridViewRow In DataGridViewChanges.Rows
                    dr.Cells(0).Value = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged1()", "")
            End Try
            ' New and modified collections are iterated as FTItem and delete collections as
            ' FTDeletedItem. An element of another type fails the cast and ends only that
            ' collection's loop.
            Try
                For Each dbItem As FTItem In NewItemsLeftCollection
                    dbItem.Checked = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged2()", "")
            End Try
            Try
                For Each dbItem As FTItem In NewItemsRightCollection
                    dbItem.Checked = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged3()", "")
            End Try
            Try
                For Each dbItem As FTItem In ModifiedItemsLeftCollection
                    dbItem.Checked = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged4()", "")
            End Try
            Try
                For Each dbItem As FTItem In ModifiedItemsRightCollection
                    dbItem.Checked = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged5()", "")
            End Try
            Try
                For Each dbItem As FTDeletedItem In DeletesRightCollection
                    dbItem.Checked = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged6()", "")
            End Try
            Try
                For Each dbItem As FTDeletedItem In DeletesLeftCollection
                    dbItem.Checked = State
                Next
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "FormChanges_CheckBoxCheckAll_CheckedChanged7()", "")
            End Try
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "Form_Changes_BCheckBoxCheckAll_CheckedChanged()", "")
        End Try
    End Sub
    ''' <summary>
    ''' The folder collection is stored before any load. It must not be Nothing, because
    ''' UpdateFolderInfo calls Contains on it for every folder change.
    ''' </summary>
    Public Sub New(ByRef DefaultFolderCollection As Collection)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DefaultFolderCollection = DefaultFolderCollection
    End Sub
    ''' <summary>
    ''' Closing by any route, including the title-bar close, stops a LoadItems loop that is still
    ''' running.
    ''' </summary>
    Private Sub FormChanges_FormClosing(sender As System.Object,
                                   e As System.Windows.Forms.FormClosingEventArgs) _
                                   Handles Me.FormClosing
        CancellationPending = True
    End Sub
    ''' <summary>
    ''' Setting DialogResult to Cancel closes a form shown modally, so Escape works like Cancel
    ''' without setting ApplyChanges.
    ''' </summary>
    Private Sub FormChanges_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message,
                "FormChanges.FormChanges_KeyDown()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the grid's keys so Escape also works when the grid has focus.
    ''' </summary>
    Private Sub DataGridViewChanges_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewChanges.KeyDown
        FormChanges_KeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards keys so Escape also works when the check-all box has focus.
    ''' </summary>
    Private Sub CheckBoxCheckAll_KeyDown(sender As Object, e As KeyEventArgs) Handles CheckBoxCheckAll.KeyDown
        FormChanges_KeyDown(sender, e)
    End Sub
    ''' <summary>
    ''' Forwards keys so Escape also works when the show-changes box has focus.
    ''' </summary>
    Private Sub CheckBoxShow_KeyDown(sender As Object, e As KeyEventArgs) Handles CheckBoxShow.KeyDown
        FormChanges_KeyDown(sender, e)
    End Sub
End Class
