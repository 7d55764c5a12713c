' Applies a computed set of changes between two Redemption mail stores, a left and a right, and
' records every synchronized pair in the SQLite table tblItems, where columns 1 to 5 describe the
' left-store item and columns 6 to 10 its right-store partner. Apply runs fixed phases in order:
' insert new pairs, mirror deletions from each side onto the other, copy new items across, then
' copy modifications from each side over their partners. The work lists live in shared collections
' on FTMainVariables, and the deletion phase removes partners from the modified lists, so it has
' to run before the modification phase. Each phase advances one shared counter through
' ProgressPlus and polls CancellationPending. A full-disk MAPI error surfaces as
' FTOutOfDiskSpaceException, while other failures are logged through FTMainVariables.ErrLog.
Imports Redemption
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports JaldaRel.FileSystem
Imports JaldaRel.Database
Imports JaldaRel.Helpers.LanguageHelper

''' <summary>
''' Hidden from COM. Callers must set StoreLeft and StoreRight before Apply, because the delete,
''' copy and modify phases dereference them without checking for Nothing.
''' </summary>
<ComVisible(False)> Public Class FTChangesApplier
    ''' <summary>
    ''' Number of items processed in the current run. ProgressPlus increments it and clamps it to
    ''' ProgressBarMaximum, so it stays between 0 and that maximum.
    ''' </summary>
    Private ProgressBarValue As Int32
    Private ProgressBarStep As Int32
    ''' <summary>
    ''' Last percentage that ProgressPlus reported. An event fires only when the new rounded
    ''' percentage is higher than this value, so a run raises at most one event per percentage
    ''' point, however many items it holds.
    ''' </summary>
    Private ProgressBarPreviousValue As Int32
    ''' <summary>
    ''' Status text sent as the UserState of each ProgressChanged event. The phases swap in a
    ''' folder-specific message only while this text is non-empty, and the new text travels with the
    ''' next percentage change.
    ''' </summary>
    Private ProgresReportDescription As String
    ''' <summary>
    ''' Total item count for the current run. ProgressPlus divides by it, and the closing event of
    ''' Apply and ApplyNewPairsOnly reports it as is.
    ''' </summary>
    Private ProgressBarMaximumValue As Int32
    Private StoreLeftValue As RDOStore
    Private StoreRightValue As RDOStore

    ''' <summary>
    ''' Apply sets it to the checked total through this property, while ApplyNewPairsOnly writes the
    ''' backing field directly.
    ''' </summary>
    Property ProgressBarMaximum() As Int32
        Get
            Return ProgressBarMaximumValue
        End Get
        Set(ByVal value As Int32)
            ProgressBarMaximumValue = value
        End Set
    End Property

    ''' <summary>
    ''' ProgressPlus raises it with a rounded percentage. Apply also raises it with 0 before any
    ''' work, and both Apply and ApplyNewPairsOnly raise it with ProgressBarMaximum and an empty
    ''' status at the end.
    ''' </summary>
    Public Event ProgressChanged(ByVal Value As Integer, ByVal UserState As Object)
    ''' <summary>
    ''' Polled between phases and inside every item loop. Once it is True, the running loop leaves
    ''' with Exit Sub and Apply starts no further phase.
    ''' </summary>
    Public Property CancellationPending() As Boolean

    ''' <summary>
    ''' Left store. Its message IDs go into EntryID1 of tblItems. It receives the copies listed in
    ''' NewItemsLeftCollection and the deletions and modifications found on the right side.
    ''' </summary>
    Public Property StoreLeft As RDOStore
        Get
            Return StoreLeftValue
        End Get
        Set(ByVal value As RDOStore)
            StoreLeftValue = value
        End Set
    End Property

    ''' <summary>
    ''' Right store. Its message IDs go into EntryID2. It receives the copies listed in
    ''' NewItemsRightCollection and the deletions and modifications found on the left side.
    ''' </summary>
    Public Property StoreRight As RDOStore
        Get
            Return StoreRightValue
        End Get
        Set(ByVal value As RDOStore)
            StoreRightValue = value
        End Set
    End Property

    ''' <summary>
    ''' Counts one processed item and raises ProgressChanged when the rounded percentage rises.
    ''' Example with ProgressBarMaximum 200: the first item gives 0.5, which Math.Round takes to 0
    ''' because ties go to the even value, so nothing is raised; the second item gives 1 and raises
    ''' 1; the third gives 1.5, rounded to 2, and raises 2.
    ''' </summary>
    Private Sub ProgressPlus()
        ' Any exception is swallowed so that progress reporting never stops a phase. This covers
        ' an exception thrown by an event handler, and the failed conversion to Int32 when
        ' ProgressBarMaximum is 0 and the quotient 0/0 is not a number.
        Try
            ProgressBarValue += 1
            ' Clamping means extra calls beyond the counted total can never push the percentage
            ' past 100.
            If ProgressBarValue > ProgressBarMaximum Then
                ProgressBarValue = ProgressBarMaximum
            End If
            Dim CurrentValue As Int32 = Math.Round((ProgressBarValue / ProgressBarMaximum) * 100, 0)
            If CurrentValue > ProgressBarPreviousValue Then
                ProgressBarPreviousValue = CurrentValue
                RaiseEvent ProgressChanged(CurrentValue, ProgresReportDescription)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs all phases for one sync. LeftDeletedItemsID, RightDeletedItemsID and SyncID are only
    ''' passed on to ProcessDeletes, which uses them to choose how a deleted partner is removed.
    ''' Only a full disk, or a failure that is logged here, escapes as an exception.
    ''' </summary>
    Public Sub Apply(ByVal LeftDeletedItemsID As String, ByVal RightDeletedItemsID As String, ByVal SyncID As Int32)
        Try
            ' Errors from handlers of the opening event are ignored. Later events are guarded only
            ' where they pass through ProgressPlus.
            Try
                RaiseEvent ProgressChanged(0, "")
            Catch
            End Try

            ' New pairs are added to ItemCount's total because ItemCount leaves them out. An Int32
            ' overflow inside ItemCount is logged there and rethrown, so it reaches the generic
            ' catch below.
            Dim ItemsCount As Int64 = FTMainVariables.NewPairsCollection.Count + ItemCount

            ' With every list empty the method ends here. No closing ProgressChanged is raised,
            ' and the progress fields keep their values from the previous run.
            If ItemsCount <= 0 Then
                Exit Sub
            End If

            ProgresReportDescription = GetString("FormMain", "LabelStatus.Text.1.2")
            ProgressBarValue = 0
            ' CInt throws OverflowException for a total above Int32.MaxValue. That exception is
            ' caught by the generic handler, logged and rethrown as a plain exception.
            ProgressBarMaximum = CInt(ItemsCount)

            ' Each later phase starts only if no cancellation arrived during the one before it.
            If CancellationPending = False Then

                ' New pairs are committed first, so the tblItems lookups of the later phases can
                ' already see these rows.
                ProcessNewPairs()

                If CancellationPending = False Then

                    ' Deletions found on the left are mirrored in StoreRight with Chose 1. Their
                    ' right-side partners are also removed from ModifiedItemsRightCollection,
                    ' which is why this must come before ProcessModifiedItems.
                    ProcessDeletes(FTMainVariables.DeletesLeftCollection, StoreRight, 1, LeftDeletedItemsID, RightDeletedItemsID, SyncID)

                    If CancellationPending = False Then

                        ' This is the mirror of the previous call: right-side deletions are
                        ' applied to StoreLeft, and their partners leave
                        ' ModifiedItemsLeftCollection.
                        ProcessDeletes(FTMainVariables.DeletesRightCollection, StoreLeft, 2, LeftDeletedItemsID, RightDeletedItemsID, SyncID)

                        If CancellationPending = False Then

                            ' New items are copied only after both delete passes, so the deletion
                            ' lookups never see the rows this phase adds.
                            ProcessNewItems()

                            If CancellationPending = False Then

                                ' Changes from the left list are written into StoreRight. Chose 0
                                ' makes the method find the partner through EntryID1 and store the
                                ' partner's ID in EntryID2.
                                ProcessModifiedItems(FTMainVariables.ModifiedItemsLeftCollection, StoreRight, StoreLeft, 0)

                                If CancellationPending = False Then

                                    ' Changes from the right list are written into StoreLeft.
                                    ' Chose -1 swaps the column roles, so the partner's ID is
                                    ' stored in EntryID1.
                                    ProcessModifiedItems(FTMainVariables.ModifiedItemsRightCollection, StoreLeft, StoreRight, -1)

                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The description is cleared before the final event so that event carries an empty
            ' status. Its value is ProgressBarMaximum, an item count rather than a percentage.
            ProgresReportDescription = ""
            RaiseEvent ProgressChanged(ProgressBarMaximum, "")

        Catch hr As FTOutOfDiskSpaceException
            ' A new FTOutOfDiskSpaceException with the same message and inner exception is thrown.
            ' Callers can therefore tell a full disk apart from other failures, which the handler
            ' below turns into generic exceptions.
            Throw New FTOutOfDiskSpaceException(hr.Message, hr.InnerException)

        Catch ex As Exception
            ' Other errors are logged once here and replaced by a generic exception whose text
            ' only says they were logged. The original type, message and stack trace do not reach
            ' the caller.
            If FTMainVariables.ErrLog Is Nothing = False Then
                FTMainVariables.ErrLog.Log(Err, ex.Message, "ClassApplyChanges_ApplyChanges()", "")
            End If
            Throw New Exception("Error have been already logged in ClassApplyChanges_ApplyChanges()")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the six change lists and leaves out NewPairsCollection. The Counts are Int32 and are
    ''' added as Int32 before widening to Int64, so a sum past Int32.MaxValue raises an overflow,
    ''' which is logged and rethrown as a generic exception.
    ''' </summary>
    Private Function ItemCount() As Int64
        Try
            ItemCount = FTMainVariables.DeletesLeftCollection.Count + FTMainVariables.DeletesRightCollection.Count + _
                FTMainVariables.ModifiedItemsLeftCollection.Count + FTMainVariables.ModifiedItemsRightCollection.Count + _
                FTMainVariables.NewItemsLeftCollection.Count + FTMainVariables.NewItemsRightCollection.Count
        Catch ex As Exception
            If FTMainVariables.ErrLog Is Nothing = False Then
                FTMainVariables.ErrLog.Log(Err, ex.Message, "ClassApplyChanges_ItemCount()", "")
            End If
            Throw New Exception("Error have been already logged in ClassApplyChanges_ItemCount()")
        End Try
    End Function

    ''' <summary>
    ''' Public total that includes new pairs. On any error, including a sum above Int32.MaxValue, it
    ''' logs and returns 1, so a failure never yields 0.
    ''' </summary>
    Public Function GetItemsCount() As Int64
        Try
            Return FTMainVariables.NewPairsCollection.Count + FTMainVariables.DeletesLeftCollection.Count + _
                FTMainVariables.DeletesRightCollection.Count + FTMainVariables.ModifiedItemsLeftCollection.Count + _
                FTMainVariables.ModifiedItemsRightCollection.Count + FTMainVariables.NewItemsLeftCollection.Count + _
                FTMainVariables.NewItemsRightCollection.Count
        Catch ex As Exception
            If FTMainVariables.ErrLog Is Nothing = False Then
                FTMainVariables.ErrLog.Log(Err, ex.Message, "ClassApplyChanges_ItemCount()", "")
            End If
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Inserts only the new pairs, with progress scaled to NewPairsCollection. Unlike Apply, it
    ''' raises no opening event and does not check CancellationPending before it starts, although
    ''' ProcessNewPairs still polls it for each item.
    ''' </summary>
    Public Sub ApplyNewPairsOnly()
        Try
            ProgresReportDescription = GetString("FormMain", "LabelStatus.Text.1.2")
            ProgressBarValue = 0
            ' This writes the backing field directly. With an empty collection the maximum is 0,
            ' ProcessNewPairs commits an empty batch, and the closing event reports 0.
            ProgressBarMaximumValue = FTMainVariables.NewPairsCollection.Count

            ProcessNewPairs()

            ' The counter is set to full even when a cancellation stopped ProcessNewPairs early,
            ' because that method returns normally on cancel.
            ProgressBarValue = ProgressBarMaximum
            ProgresReportDescription = ""
            RaiseEvent ProgressChanged(ProgressBarMaximum, "")
        Catch ex As Exception
            ' The error is logged here and replaced by a generic exception. ProcessNewPairs has
            ' already reduced it to a plain message by this point.
            If FTMainVariables.ErrLog Is Nothing = False Then
                FTMainVariables.ErrLog.Log(Err, ex.Message, "ClassApplyChanges_ApplyNewPairsOnly()", "")
            End If
            Throw New Exception("Error have been already logged in ClassApplyChanges_ApplyNewPairsOnly()")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one tblItems row for each FTIPairItems entry in NewPairsCollection, inside a single
    ''' transaction. The rows are staged in a DataTable and written by one DataAdapter.Update after
    ''' the loop, so either every row of the pass is committed or none is.
    ''' </summary>
    Public Sub ProcessNewPairs()
        Dim sqlFactory As New SQLiteFactory()
        Dim tmpItem As FTIPairItems
        Try
            Using cnn As SQLiteConnection = FTDbProvider.GetSQLConnection()
                cnn.Open()
                Using trans As SQLiteTransaction = cnn.BeginTransaction()
                    Using da As SQLiteDataAdapter = CType(sqlFactory.CreateDataAdapter(), SQLiteDataAdapter)
                        Using parentCmdSelect As SQLiteCommand = cnn.CreateCommand()
                            parentCmdSelect.Transaction = trans
                            ' The condition is never true, so Fill loads no rows but still gives
                            ' the DataTable the tblItems column layout that NewRow and the command
                            ' builder depend on.
                            parentCmdSelect.CommandText = "SELECT * FROM tblItems WHERE 1=2"
                            da.SelectCommand = parentCmdSelect

                            Using cb As SQLiteCommandBuilder = CType(sqlFactory.CreateCommandBuilder(), SQLiteCommandBuilder)
                                cb.DataAdapter = da

                                ' The builder's generated INSERT is cloned so the adapter holds
                                ' its own command. The Using below disposes that clone, separately
                                ' from the builder.
                                da.InsertCommand = cb.GetInsertCommand().Clone()

                                Using da.InsertCommand

                                    ' Detaching the builder stops it from handling the adapter's
                                    ' row-update events during Update, while the cloned INSERT
                                    ' stays assigned.
                                    cb.DataAdapter = Nothing

                                    Using tmpDataTable As New DataTable()
                                        da.Fill(tmpDataTable)
                                        ' A Nothing entry aborts the whole pass before any row is
                                        ' written. The throw skips Update, and disposing the
                                        ' uncommitted transaction rolls it back.
                                        For Each tmpItem In FTMainVariables.NewPairsCollection
                                            If tmpItem Is Nothing Then
                                                Throw New Exception("tmpItem Is Nothing")
                                            End If
                                            Dim tmpDataRow As DataRow
                                            Try
                                                tmpDataRow = tmpDataTable.NewRow()
                                            Catch ex As Exception
                                                Throw New Exception("Error creating new Database Table Row: " & ex.Message)
                                            End Try
                                            Try
                                                ' Columns 1 to 5 hold the left-store item and
                                                ' columns 6 to 10 its right-store partner, the same
                                                ' layout the other phases use. Column 0 is not
                                                ' assigned here, and columns 5 and 10 are written as
                                                ' NULL.
                                                tmpDataRow(1) = tmpItem.LeftEntryID
                                                tmpDataRow(2) = tmpItem.LeftSubject
                                                tmpDataRow(3) = tmpItem.LeftCompanyName
                                                ' Modification times are stored as Int64 counts of
                                                ' 100-nanosecond intervals from ToFileTimeUtc, the
                                                ' same encoding used when new items are recorded.
                                                tmpDataRow(4) = tmpItem.LeftLastModified.ToFileTimeUtc()
                                                tmpDataRow(5) = DBNull.Value
                                                tmpDataRow(6) = tmpItem.RightEntryID
                                                tmpDataRow(7) = tmpItem.RightSubject
                                                tmpDataRow(8) = tmpItem.RightCompanyName
                                                tmpDataRow(9) = tmpItem.RightLastModified.ToFileTimeUtc()
                                                tmpDataRow(10) = DBNull.Value
                                                tmpDataRow(11) = tmpItem.FolderID
                                                tmpDataRow(12) = tmpItem.UnRead
                                            Catch ex As Exception
                                                Throw New Exception("Error setting database table row fields: " & ex.Message)
                                            End Try
                                            Try
                                                tmpDataTable.Rows.Add(tmpDataRow)
                                            Catch ex As Exception
                                                Throw New Exception("Error adding item metadata to Database: " & ex.Message)
                                            End Try
                                            ' Progress counts each staged row. A cancellation
                                            ' leaves through Exit Sub, which skips Update and
                                            ' Commit, so nothing from this pass reaches the table.
                                            tmpItem = Nothing
                                            ProgressPlus()
                                            If CancellationPending = True Then
                                                Exit Sub
                                            End If
                                        Next
                                        Try
                                            ' This inserts all staged rows through the cloned
                                            ' INSERT inside the open transaction. Its failure, or
                                            ' a failed Commit, is reported with a message template
                                            ' from the language resources.
                                            da.Update(tmpDataTable)
                                        Catch ex As Exception
                                            Throw New Exception(String.Format(GetString("Errors", "DbErr1"), ex.Message))
                                        End Try
                                        Try
                                            trans.Commit()
                                        Catch ex As Exception
                                            Throw New Exception(String.Format(GetString("Errors", "DbErr2"), ex.Message))
                                        End Try
                                    End Using
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Every failure leaves as a plain Exception that carries only the message, so the
            ' source type and stack trace are lost here.
            Throw New Exception(ex.Message)
        Finally
            tmpItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies each checked new item into the other store and stages a tblItems row that pairs the
    ''' source with its copy. NewItemsLeftCollection holds messages read from StoreRight and copied
    ''' into a StoreLeft folder; NewItemsRightCollection holds the reverse. Each copy is saved to
    ''' its store item by item, while all rows are inserted by one Update and committed after both
    ''' loops.
    ''' </summary>
    Private Sub ProcessNewItems()
        ' Number of items between forced garbage collections, so that dropped COM wrappers are
        ' finalized during long copy runs.
        Const tmpMaxCountOfItems As Int32 = 1000

        Dim sqlFactory As New SQLiteFactory()

        '- RDO objects
        Dim tmpRdoFolder As RDOFolder = Nothing
        Dim tmpRdoItem As RDOMail = Nothing
        Dim tmpRdoNewItem As RDOMail = Nothing

        ' Caches destination folders by the folder entry ID from the FTItem, so each folder is
        ' opened once per call rather than once per item. Both loops share this cache.
        Dim FoldersDictionary As New Dictionary(Of String, RDOFolder)

        Try
            Using cnn As SQLiteConnection = FTDbProvider.GetSQLConnection()
                cnn.Open()
                Dim LoopCounter As Int64 = 0
                Using trans As SQLiteTransaction = cnn.BeginTransaction()
                    Using da As SQLiteDataAdapter = CType(sqlFactory.CreateDataAdapter(), SQLiteDataAdapter)
                        Using parentCmdSelect As SQLiteCommand = cnn.CreateCommand()
                            parentCmdSelect.Transaction = trans
                            parentCmdSelect.CommandText = "SELECT * FROM tblItems WHERE 1=2"
                            da.SelectCommand = parentCmdSelect

                            Using cb As SQLiteCommandBuilder = CType(sqlFactory.CreateCommandBuilder(), SQLiteCommandBuilder)
                                cb.DataAdapter = da
                                da.InsertCommand = cb.GetInsertCommand.Clone
                                Using da.InsertCommand
                                    cb.DataAdapter = Nothing

                                    Using tmpDataTable As New DataTable()
                                        da.Fill(tmpDataTable)
                                        With tmpDataTable
                                            ' LoopCounter runs across both loops. It is tested
                                            ' before it is incremented, so the first collection
                                            ' happens at the 1001st item and then at every 1000th
                                            ' item after that.
                                            LoopCounter = 0
                                            FoldersDictionary.Clear()

                                            For Each tmpItem As FTItem In FTMainVariables.NewItemsLeftCollection
                                                ' A cancellation leaves inside the open transaction,
                                                ' so no row from this call is written, while copies
                                                ' already saved in the stores remain there.
                                                If CancellationPending = True Then Exit Sub
                                                Try
                                                    If tmpItem Is Nothing Then Throw New Exception("tmpItem Is Nothing")
                                                    With tmpItem
                                                        ' Unchecked items create nothing, but they still
                                                        ' count toward progress and toward LoopCounter.
                                                        If .Checked = True Then
                                                            Try
                                                                ' The destination folder comes from StoreLeft by the
                                                                ' item's left folder ID, and the source message
                                                                ' comes from StoreRight by the item's EntryID, so
                                                                ' this loop copies right-store messages into the
                                                                ' left store.
                                                                If FoldersDictionary.ContainsKey(.FolderLeftEntryID) = False Then
                                                                    tmpRdoFolder = StoreLeft.GetFolderFromID(.FolderLeftEntryID)
                                                                    Dim tmpDestFolderEntryID As String = tmpRdoFolder.EntryID
                                                                    FoldersDictionary.Add(.FolderLeftEntryID, tmpRdoFolder)
                                                                Else
                                                                    tmpRdoFolder = FoldersDictionary.Item(.FolderLeftEntryID)
                                                                End If

                                                                tmpRdoItem = StoreRight.GetMessageFromID(.EntryID)

                                                            Catch ex As Exception
                                                                Throw New Exception("Error retrieving folder/item: " & ex.Message)
                                                            End Try
                                                            If Not tmpRdoFolder Is Nothing Then
                                                                ' The status text is replaced only while a
                                                                ' description is already set and only when the text
                                                                ' differs. Apply's initial text therefore becomes a
                                                                ' per-folder message, but an empty description stays
                                                                ' empty.
                                                                Dim tmpProgessUpdateMessage As String = GetString("FormMain", "LabelStatus.Text.1.3") & " " & tmpRdoFolder.Name & " " & GetString("FormMain", "LabelStatus.Text.2.1")
                                                                If Not String.IsNullOrEmpty(ProgresReportDescription) And Not String.IsNullOrEmpty(tmpProgessUpdateMessage) Then
                                                                    If ProgresReportDescription <> tmpProgessUpdateMessage Then
                                                                        ProgresReportDescription = tmpProgessUpdateMessage
                                                                    End If
                                                                End If
                                                            End If
                                                            ' Both the folder and the source message must
                                                            ' resolve. If either does not, the throw ends the
                                                            ' whole method, not just this item.
                                                            If tmpRdoFolder Is Nothing = False And tmpRdoItem Is Nothing = False Then
                                                                Try
                                                                    ' The copy is created as IPM.Note and then given the
                                                                    ' source's message class before CopyTo, so it ends
                                                                    ' up with the source's class whatever that class is.
                                                                    tmpRdoNewItem = tmpRdoFolder.Items.Add("IPM.Note")
                                                                Catch ex As Exception
                                                                    Throw New Exception("Error creating new item: " & ex.Message)
                                                                End Try
                                                                If tmpRdoNewItem Is Nothing = False Then
                                                                    Try
                                                                        tmpRdoNewItem.MessageClass = tmpRdoItem.MessageClass
                                                                        ' Save writes the copy to the store at once, outside
                                                                        ' the SQLite transaction. A later failure or
                                                                        ' cancellation in this call therefore leaves the
                                                                        ' copy in place with no tblItems row.
                                                                        tmpRdoItem.CopyTo(tmpRdoNewItem)
                                                                        With tmpRdoNewItem
                                                                            .Fields(236912651) = False
                                                                            .Sent = tmpRdoItem.Sent
                                                                            ' SentOn is copied only when the source is marked as
                                                                            ' sent. Otherwise the copy keeps the value it
                                                                            ' received from CopyTo.
                                                                            If tmpRdoItem.Sent Then .SentOn = tmpRdoItem.SentOn
                                                                            .UnRead = tmpRdoItem.UnRead
                                                                            .Save()
                                                                        End With
                                                                    Catch ex As Exception
                                                                        ' Only HRESULT -2147221235 (MAPI_E_NOT_ENOUGH_DISK)
                                                                        ' becomes FTOutOfDiskSpaceException. Any other copy
                                                                        ' failure ends the method like the errors above, so
                                                                        ' no row pairs the source with a broken copy.
                                                                        If Marshal.GetHRForException(ex) = MAPI_E_NOT_ENOUGH_DISK Then
                                                                            Throw New FTOutOfDiskSpaceException(GetString("Errors", "NewItemCopyDiskSpace"), ex)
                                                                        End If
                                                                        Throw New Exception("Error copying item: " & ex.Message)
                                                                    End Try
                                                                Else
                                                                    Throw New Exception("tmpNewRdoItem Is Nothing 1")
                                                                End If
                                                            Else
                                                                Throw New Exception("(TmpRdoFolder Is Nothing) Or (tmpRdoItem Is Nothing) 1")
                                                            End If

                                                            Dim tmpDataRow As DataRow
                                                            Try
                                                                tmpDataRow = tmpDataTable.NewRow()
                                                            Catch ex As Exception
                                                                Throw New Exception("Error creating new Database Table Row: " & ex.Message)
                                                            End Try

                                                            Try
                                                                ' Here columns 1 to 4 describe the new copy in the
                                                                ' left store, and columns 6 to 9 describe the source
                                                                ' message in the right store. Column 12 takes the
                                                                ' source's UnRead.
                                                                tmpDataRow(1) = tmpRdoNewItem.EntryID
                                                                If tmpRdoNewItem Is Nothing = False Then
                                                                    If tmpRdoNewItem.Subject Is Nothing Then
                                                                        tmpDataRow(2) = ""
                                                                    Else
                                                                        tmpDataRow(2) = tmpRdoNewItem.Subject
                                                                    End If
                                                                End If
                                                                If tmpRdoNewItem Is Nothing = False Then
                                                                    ' The company column is filled only for the exact
                                                                    ' class IPM.Contact, read through tag 974520351. A
                                                                    ' null value, or any other class, including one that
                                                                    ' merely starts with IPM.Contact, gives an empty
                                                                    ' string.
                                                                    If tmpRdoNewItem.MessageClass = "IPM.Contact" Then
                                                                        If tmpRdoNewItem.Fields(CType(974520351, MAPITags)) Is Nothing Then
                                                                            tmpDataRow(3) = ""
                                                                        Else
                                                                            tmpDataRow(3) = tmpRdoNewItem.Fields(CType(974520351, MAPITags))
                                                                        End If
                                                                    Else
                                                                        tmpDataRow(3) = ""
                                                                    End If
                                                                End If
                                                                ' Column 4 uses the copy's own LastModificationTime
                                                                ' after Save, while column 9 uses the LastModified
                                                                ' value recorded on the FTItem.
                                                                tmpDataRow(4) = tmpRdoNewItem.LastModificationTime.ToFileTimeUtc()
                                                                tmpDataRow(5) = DBNull.Value
                                                                tmpDataRow(6) = tmpItem.EntryID
                                                                tmpDataRow(7) = tmpItem.RightSubject
                                                                tmpDataRow(8) = tmpItem.RightCompanyName
                                                                tmpDataRow(9) = tmpItem.LastModified.ToFileTimeUtc()
                                                                tmpDataRow(10) = DBNull.Value
                                                                tmpDataRow(11) = tmpItem.FolderID
                                                                tmpDataRow(12) = tmpRdoItem.UnRead
                                                            Catch ex As Exception
                                                                Throw New Exception("Error setting database table row fields: " & ex.Message)
                                                            End Try
                                                            Try
                                                                tmpDataTable.Rows.Add(tmpDataRow)
                                                            Catch ex As Exception
                                                                Throw New Exception("Error adding item metadata to Database: " & ex.Message)
                                                            End Try
                                                        End If
                                                    End With
                                                    tmpItem = Nothing
                                                    If CancellationPending = True Then Exit Sub
                                                    If LoopCounter >= tmpMaxCountOfItems Then
                                                        LoopCounter = 0
                                                        CleanMemory()
                                                    End If
                                                    LoopCounter += 1
                                                    ' Progress advances once for every entry that
                                                    ' finished without an exception, whether it was
                                                    ' checked or not.
                                                    ProgressPlus()
                                                Catch ex As FTOutOfDiskSpaceException
                                                    ' FTOutOfDiskSpaceException passes through unchanged.
                                                    ' Everything else is rethrown as a plain exception
                                                    ' that carries only the message.
                                                    Throw ex
                                                Catch ex As Exception
                                                    Throw New Exception(ex.Message)
                                                End Try
                                            Next

                                            ' In this second pass folders come from StoreRight and
                                            ' sources from StoreLeft, so left-store messages are
                                            ' copied into the right store. FoldersDictionary keeps
                                            ' the entries it gathered in the first loop.
                                            For Each tmpItem As FTItem In FTMainVariables.NewItemsRightCollection
                                                If CancellationPending = True Then Exit Sub
                                                Try
                                                    If tmpItem Is Nothing Then Throw New Exception("tmpItem Is Nothing")
                                                    With tmpItem
                                                        If .Checked = True Then
                                                            Try
                                                                If FoldersDictionary.ContainsKey(.FolderRightEntryID) = False Then
                                                                    tmpRdoFolder = StoreRight.GetFolderFromID(.FolderRightEntryID)
                                                                    Dim tmpDestFolderEntryID As String = tmpRdoFolder.EntryID
                                                                    FoldersDictionary.Add(.FolderRightEntryID, tmpRdoFolder)
                                                                Else
                                                                    tmpRdoFolder = FoldersDictionary.Item(.FolderRightEntryID)
                                                                End If

                                                                tmpRdoItem = StoreLeft.GetMessageFromID(.EntryID)

                                                            Catch ex As Exception
                                                                Throw New Exception("Error retrieving folder/item: " & ex.Message)
                                                            End Try
                                                            If Not tmpRdoFolder Is Nothing Then
                                                                Dim tmpProgessUpdateMessage As String = GetString("FormMain", "LabelStatus.Text.1.3") & " " & tmpRdoFolder.Name & " " & GetString("FormMain", "LabelStatus.Text.2.2")
                                                                If Not String.IsNullOrEmpty(ProgresReportDescription) And Not String.IsNullOrEmpty(tmpProgessUpdateMessage) Then
                                                                    If ProgresReportDescription <> tmpProgessUpdateMessage Then
                                                                        ProgresReportDescription = tmpProgessUpdateMessage
                                                                    End If
                                                                End If
                                                            End If
                                                            If tmpRdoFolder Is Nothing = False And tmpRdoItem Is Nothing = False Then
                                                                Try
                                                                    tmpRdoNewItem = tmpRdoFolder.Items.Add("IPM.Note")
                                                                Catch ex As Exception
                                                                    Throw New Exception("Error creating new item: " & ex.Message)
                                                                End Try
                                                                If tmpRdoNewItem Is Nothing = False Then
                                                                    Try
                                                                        tmpRdoNewItem.MessageClass = tmpRdoItem.MessageClass
                                                                        tmpRdoItem.CopyTo(tmpRdoNewItem)
                                                                        With tmpRdoNewItem
                                                                            .Fields(236912651) = False
                                                                            .Sent = tmpRdoItem.Sent
                                                                            If tmpRdoItem.Sent Then .SentOn = tmpRdoItem.SentOn
                                                                            .UnRead = tmpRdoItem.UnRead
                                                                            .Save()
                                                                        End With
                                                                    Catch ex As Exception
                                                                        If Marshal.GetHRForException(ex) = MAPI_E_NOT_ENOUGH_DISK Then
                                                                            Throw New FTOutOfDiskSpaceException(GetString("Errors", "NewItemCopyDiskSpace"), ex)
                                                                        End If
                                                                        Throw New Exception("Error copying item: " & ex.Message)
                                                                    End Try
                                                                Else
                                                                    Throw New Exception("tmpNewRdoItem Is Nothing 1")
                                                                End If
                                                            Else
                                                                Throw New Exception("(TmpRdoFolder Is Nothing) Or (tmpRdoItem Is Nothing) 1")
                                                            End If

                                                            Dim tmpDataRow As DataRow
                                                            Try
                                                                tmpDataRow = tmpDataTable.NewRow()
                                                            Catch ex As Exception
                                                                Throw New Exception("Error creating new Database Table Row: " & ex.Message)
                                                            End Try
                                                            Try
                                                                ' The column roles flip compared with the first
                                                                ' loop. Columns 1 to 4 now come from the left-store
                                                                ' source and columns 6 to 9 from the new right-store
                                                                ' copy, so the left store stays in columns 1 to 5.
                                                                tmpDataRow(1) = tmpItem.EntryID
                                                                tmpDataRow(2) = tmpItem.LeftSubject
                                                                tmpDataRow(3) = tmpItem.LeftCompanyName
                                                                tmpDataRow(4) = tmpItem.LastModified.ToFileTimeUtc()
                                                                tmpDataRow(5) = DBNull.Value
                                                                tmpDataRow(6) = tmpRdoNewItem.EntryID
                                                                If tmpRdoNewItem Is Nothing = False Then
                                                                    If tmpRdoNewItem.Subject Is Nothing Then
                                                                        tmpDataRow(7) = ""
                                                                    Else
                                                                        tmpDataRow(7) = tmpRdoNewItem.Subject
                                                                    End If
                                                                End If
                                                                If tmpRdoNewItem Is Nothing = False Then
                                                                    If tmpRdoNewItem.MessageClass = "IPM.Contact" Then
                                                                        If tmpRdoNewItem.Fields(CType(974520351, MAPITags)) Is Nothing Then
                                                                            tmpDataRow(8) = ""
                                                                        Else
                                                                            tmpDataRow(8) = tmpRdoNewItem.Fields(CType(974520351, MAPITags))
                                                                        End If
                                                                    Else
                                                                        tmpDataRow(8) = ""
                                                                    End If
                                                                End If
                                                                tmpDataRow(9) = tmpRdoNewItem.LastModificationTime.ToFileTimeUtc()
                                                                tmpDataRow(10) = DBNull.Value
                                                                tmpDataRow(11) = tmpItem.FolderID
                                                                tmpDataRow(12) = tmpRdoItem.UnRead
                                                            Catch ex As Exception
                                                                Throw New Exception("Error setting database table row fields: " & ex.Message)
                                                            End Try
                                                            Try
                                                                tmpDataTable.Rows.Add(tmpDataRow)
                                                            Catch ex As Exception
                                                                Throw New Exception("Error adding item metadata to Database: " & ex.Message)
                                                            End Try
                                                        End If
                                                    End With
                                                    tmpItem = Nothing
                                                    If CancellationPending = True Then Exit Sub
                                                    If LoopCounter >= tmpMaxCountOfItems Then
                                                        LoopCounter = 0
                                                        CleanMemory()
                                                    End If
                                                    LoopCounter += 1
                                                    ProgressPlus()
                                                Catch ex As FTOutOfDiskSpaceException
                                                    Throw ex
                                                Catch ex As Exception
                                                    Throw New Exception(ex.Message)
                                                End Try
                                            Next

                                        End With
                                        Try
                                            ' The rows from both loops are inserted together, so
                                            ' an exception anywhere in either loop leaves none of
                                            ' them in tblItems.
                                            da.Update(tmpDataTable)
                                        Catch ex As Exception
                                            Throw New Exception(String.Format(GetString("Errors", "DbErr1"), ex.Message))
                                        End Try
                                        Try
                                            trans.Commit()
                                            trans.Dispose()
                                        Catch ex As Exception
                                            Throw New Exception(String.Format(GetString("Errors", "DbErr2"), ex.Message))
                                        End Try
                                    End Using
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As FTOutOfDiskSpaceException
            ' Disk-full errors propagate unchanged. Anything else has the method name appended,
            ' and Apply then logs it.
            Throw ex
        Catch ex As Exception
            Throw New Exception(ex.Message & " in ProcessNewItems()")
        Finally
            ' Only the COM references still held from the last processed item are released here.
            FTMainVariables.ReleaseComObject(tmpRdoFolder)
            FTMainVariables.ReleaseComObject(tmpRdoItem)
            FTMainVariables.ReleaseComObject(tmpRdoNewItem)

            tmpRdoFolder = Nothing
            tmpRdoItem = Nothing
            tmpRdoNewItem = Nothing

            ' The collection runs on success, error and cancellation alike. Anything it throws is
            ' ignored, so it cannot hide the original exception.
            Try
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Forces a full collection and waits for pending finalizers, which lets the wrappers of
    ''' dropped COM objects release their references. The copy and modify loops call it once per
    ''' 1000 items.
    ''' </summary>
    Private Sub CleanMemory()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors deletions. For each checked FTDeletedItem it looks up the pair row, deletes the
    ''' partner message from Store and removes the row. Chose 1 means the deletion happened on the
    ''' left, so the lookup matches EntryID1 and returns the partner from EntryID2; any other value
    ''' swaps the columns. Unlike the other phases, it commits in Finally, so work done before a
    ''' cancel or error is kept.
    ''' </summary>
    Private Sub ProcessDeletes(ByRef DeletedItems As Collection, ByRef Store As RDOStore, ByVal Chose As Int32, ByVal LeftDeletedItemsID As String, ByVal RightDeletedItemsID As String, ByVal SyncID As Int32)
        Dim tmpFTDelItem As FTDeletedItem
        ' Entry ID of the folder behind the last status message. The start value -1 only forces
        ' the first folder lookup.
        Dim tmpRdoFolderEntryID As String = "-1"

        Dim tmpFTItemEntryID As String = ""
        Dim tmpFTItemID As Int64 = -1

        Dim tmpRdoFolder As RDOFolder = Nothing

        Dim tmpRdoItem1 As Object = Nothing

        Dim objDB As SQLiteDataReader
        Dim cmd As New SQLiteCommand

        Dim trans As SQLiteTransaction = Nothing

        ' True when the two Deleted Items folders passed by Apply are themselves an active synced
        ' pair for SyncID. It decides which flag is passed to Delete.
        Dim IsDestSyncFolderDeletedItems As Boolean = False

        Dim cnn As SQLiteConnection = Nothing
        Try
            cnn = FTDbProvider.GetSQLConnection()
            With cnn
                ' The connection is opened only if GetSQLConnection did not already return an open
                ' one.
                If (.State <> ConnectionState.Open) Then
                    .Open()
                End If
            End With

            Try
                ' The check runs only when both folder IDs are non-empty. An error is logged and
                ' leaves the flag False, and the deletes still go ahead.
                If Not String.IsNullOrEmpty(LeftDeletedItemsID) And Not String.IsNullOrEmpty(RightDeletedItemsID) Then
                    Using attach_dest_items_deleted_check_command As SQLiteCommand = cnn.CreateCommand
                        attach_dest_items_deleted_check_command.CommandText = "SELECT COUNT(*) FROM tblFolders WHERE SyncID = @SyncID AND Active = 1 AND EntryID1 = @EntryID1 AND EntryID2 = @EntryID2"
                        attach_dest_items_deleted_check_command.Parameters.AddWithValue("@SyncID", SyncID)
                        attach_dest_items_deleted_check_command.Parameters.AddWithValue("@EntryID1", LeftDeletedItemsID)
                        attach_dest_items_deleted_check_command.Parameters.AddWithValue("@EntryID2", RightDeletedItemsID)
                        Using attach_dest_items_deleted_check_reader As SQLiteDataReader = attach_dest_items_deleted_check_command.ExecuteReader
                            If attach_dest_items_deleted_check_reader.Read Then
                                ' COUNT(*) always returns one row, and any value above 0 counts as
                                ' a match.
                                If attach_dest_items_deleted_check_reader.GetInt32(0) > 0 Then
                                    IsDestSyncFolderDeletedItems = True
                                End If
                            End If
                            attach_dest_items_deleted_check_reader.Close()
                        End Using
                    End Using
                End If
            Catch ex As Exception
                If FTMainVariables.ErrLog Is Nothing = False Then
                    FTMainVariables.ErrLog.Log(Err, ex.Message, "FTChangesApplier_ProcessDeletes()", "")
                End If
            End Try

100:        If cnn Is Nothing = False Then
110:            trans = cnn.BeginTransaction()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

120:        For Each tmpFTDelItem In DeletedItems
                Try
125:                If tmpFTDelItem.Checked = True Then
                        ' The folder is opened only when the item's folder differs from the
                        ' previous one, so a run of items in one folder opens it once. It feeds
                        ' only the status text. With Chose 1 it is read from StoreLeft, the side
                        ' where the deletion happened.
                        If tmpRdoFolderEntryID.Equals(tmpFTDelItem.FolderEntryID) = False Then
                            Dim tmpProgessUpdateMessage As String = ""
                            If Chose = 1 Then
129:                            tmpRdoFolder = StoreLeft.GetFolderFromID(tmpFTDelItem.FolderEntryID)
130:                            tmpRdoFolderEntryID = tmpRdoFolder.EntryID
                                If Not tmpRdoFolder Is Nothing Then
                                    tmpProgessUpdateMessage = GetString("FormMain", "LabelStatus.Text.1.4") & " " & tmpRdoFolder.Name & " " & GetString("FormMain", "LabelStatus.Text.2.2")
                                End If
                            Else
131:                            tmpRdoFolder = StoreRight.GetFolderFromID(tmpFTDelItem.FolderEntryID)
135:                            tmpRdoFolderEntryID = tmpRdoFolder.EntryID
                                If Not tmpRdoFolder Is Nothing Then
                                    tmpProgessUpdateMessage = GetString("FormMain", "LabelStatus.Text.1.4") & " " & tmpRdoFolder.Name & " " & GetString("FormMain", "LabelStatus.Text.2.1")
                                End If
                            End If
                            If Not String.IsNullOrEmpty(ProgresReportDescription) And Not String.IsNullOrEmpty(tmpProgessUpdateMessage) Then
                                If ProgresReportDescription <> tmpProgessUpdateMessage Then
                                    ProgresReportDescription = tmpProgessUpdateMessage
                                End If
                            End If
                        End If
                        ' Cancelling here jumps to Finally, which still commits the row deletions
                        ' made so far.
                        If CancellationPending = True Then Exit Sub
137:                    If cnn Is Nothing = False Then
140:                        cmd = cnn.CreateCommand()
                        Else
                            Throw New Exception("SQLConnection Is Nothing")
                        End If
150:                    If cmd Is Nothing = False Then
160:                        With cmd
170:                            If Chose = 1 Then
180:                                .CommandText = "SELECT ID, EntryID2 FROM tblItems WHERE EntryID1 = @EntryID AND FolderID = @FolderID"
                                Else
190:                                .CommandText = "SELECT ID, EntryID1 FROM tblItems WHERE EntryID2 = @EntryID AND FolderID = @FolderID"
                                End If
                                .Parameters.AddWithValue("@EntryID", tmpFTDelItem.DeletedItemEntryID)
                                .Parameters.AddWithValue("@FolderID", tmpFTDelItem.FolderID)
                                ' These are reset for each item so that an item with no row cannot
                                ' reuse the previous item's partner. Example: with no match, the
                                ' ID stays -1 and the partner ID stays empty, so no message is
                                ' deleted and the later DELETE for ID -1 removes nothing.
                                tmpFTItemID = -1
                                tmpFTItemEntryID = ""
                                tmpRdoItem1 = Nothing
200:                            objDB = .ExecuteReader()
210:                            .Dispose()
                            End With
                        Else
                            Throw New Exception("SQLCommand Is Nothing")
                        End If
220:                    If objDB Is Nothing = False Then
230:                        With objDB
240:                            If objDB.Read() = True Then
250:                                tmpFTItemID = .GetInt64(0)
260:                                tmpFTItemEntryID = .GetString(1)
                                End If
270:                            .Close()
                            End With
                        End If
280:                    If Chose = 1 Then
290:                        If FTMainVariables.ModifiedItemsRightCollection Is Nothing = False Then
                                ' The partner is removed from the opposite modified list by key,
                                ' so the later ProcessModifiedItems pass skips a pair whose other
                                ' half was deleted. A missing key or any other error here is
                                ' ignored.
                                Try
300:                                If FTMainVariables.ModifiedItemsRightCollection.Contains(tmpFTItemEntryID) = True Then
                                        FTMainVariables.ModifiedItemsRightCollection.Remove(tmpFTItemEntryID)
                                    End If
                                Catch
                                End Try
                            Else
                                ' A Nothing list fails only this item; the per-item catch logs it
                                ' and the loop continues.
                                Throw New Exception("ModifiedItemsRightCollection Is Nothing")
                            End If
                        Else
310:                        If FTMainVariables.ModifiedItemsLeftCollection Is Nothing = False Then
320:                            Try
330:                                If FTMainVariables.ModifiedItemsLeftCollection.Contains(tmpFTItemEntryID) = True Then
                                        FTMainVariables.ModifiedItemsLeftCollection.Remove(tmpFTItemEntryID)
                                    End If
                                Catch
                                End Try
                            Else
                                Throw New Exception("ModifiedItemsLeftCollection Is Nothing")
                            End If
                        End If
340:                    If Not tmpFTItemEntryID = "" Then
350:                        If Store Is Nothing = False Then
                                ' Any lookup failure is ignored and simply leaves the reference
                                ' Nothing, so no Delete is attempted.
                                Try
360:                                tmpRdoItem1 = Store.GetMessageFromID(tmpFTItemEntryID)
                                Catch
                                End Try
                            Else
                                Throw New Exception("Session Is Nothing")
                            End If
                            If CancellationPending = True Then Exit Sub
                            If tmpRdoItem1 Is Nothing = False Then
                                Try
                                    ' Delete gets 0 when the Deleted Items folders are a synced
                                    ' pair and 1 otherwise. Errors from Delete are ignored.
                                    If IsDestSyncFolderDeletedItems Then
370:                                    tmpRdoItem1.Delete(0)
                                    Else
                                        tmpRdoItem1.Delete(1)
                                    End If
                                Catch
                                End Try
                            End If
                        End If
380:                    If cnn Is Nothing = False Then
390:                        cmd = cnn.CreateCommand()
                        Else
                            Throw New Exception("SQLConnection Is Nothing")
                        End If
400:                    If cmd Is Nothing = False Then
410:                        With cmd
                                ' The row is deleted even when no partner message was found or
                                ' Delete failed, so the pair is dropped from tblItems either way.
                                ' Errors here are ignored.
                                Try
420:                                .CommandText = "DELETE FROM tblItems WHERE ID = " & tmpFTItemID & ""
430:                                .ExecuteNonQuery()
440:                                .Dispose()
                                Catch
                                End Try
                            End With
                        Else
                            Throw New Exception("SQLCommand Is Nothing")
                        End If
                    End If
                    If CancellationPending = True Then Exit Sub
                    ' Progress advances for every entry, checked or not, unless an exception
                    ' skipped it.
                    ProgressPlus()
                Catch ex As Exception
                    If FTMainVariables.ErrLog Is Nothing = False Then
                        FTMainVariables.ErrLog.Log(Err, ex.Message, "FTChangesApplier_ProcessDeletes_For()", "")
                    End If
                    ' Only a COM error with code MAPI_E_NOT_ENOUGH_DISK stops the loop. Any other
                    ' failure is logged, and the loop moves on to the next entry.
                    Dim tmpComException As COMException = TryCast(ex, COMException)
                    If Not tmpComException Is Nothing Then
                        If tmpComException.ErrorCode = MAPI_E_NOT_ENOUGH_DISK Then
                            'MAPI_E_NOT_ENOUGH_DISK
                            Throw New FTOutOfDiskSpaceException(ex.Message, ex)
                        End If
                    End If
                End Try
            Next
        Catch hr As FTOutOfDiskSpaceException
            ' The exception is rethrown after Finally has committed. Errors outside the loop are
            ' only logged, so this method throws nothing but the disk-full exception.
            Throw New FTOutOfDiskSpaceException(hr.Message, hr.InnerException)
        Catch ex As Exception
            If FTMainVariables.ErrLog Is Nothing = False Then
                FTMainVariables.ErrLog.Log(Err, ex.Message, "ClassApplyChanges_ProcessDeletes()", "")
            End If
        Finally
            Try
                If trans Is Nothing = False Then
                    ' Commit runs on success, cancellation and error alike, and a failed commit is
                    ' ignored.
                    trans.Commit()
                    trans.Dispose()
                End If
            Catch
            End Try
            ' The connection is disposed explicitly because it was not acquired in a Using block.
            If cnn IsNot Nothing Then cnn.Dispose()

            FTMainVariables.ReleaseComObject(tmpRdoFolder)

            FTMainVariables.ReleaseComObject(tmpRdoItem1)

            tmpRdoFolder = Nothing
            tmpRdoItem1 = Nothing

            objDB = Nothing
            cmd = Nothing

            trans = Nothing

            tmpFTDelItem = Nothing

            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Copies each checked change across its pair and refreshes the pair's tblItems row.
    ''' ModifiedItems holds messages of Store2; the partner ID comes from tblItems and is opened in
    ''' Store1, where a missing partner is recreated. Chose 0 pairs the left list with StoreRight as
    ''' Store1, and Chose -1 pairs the right list with StoreLeft as Store1.
    ''' </summary>
    Private Sub ProcessModifiedItems(ByRef ModifiedItems As Collection, ByRef Store1 As RDOStore, ByRef Store2 As RDOStore, ByVal Chose As Int32)
        Const tmpMaxCountOfItems As Int32 = 1000

        Dim tmpFTItem As FTItem
        Dim tmpRdoItemLeft As RDOMail = Nothing
        Dim tmpRdoItemRight As RDOMail = Nothing
        Dim tmpMAPIUtils As New MAPIUtils()

        Dim tmpFTItemEntryID As String = ""
        Dim tmpFTItemID As Int64 = -1
        Dim tmpRdoFolderEntryID As String = ""
        Dim tmpRdoFolder As RDOFolder = Nothing
        ' Default item type of the current folder. It is only compared with FTItemType.Task.
        Dim tmpRdoFolderDefaultItemType As Int32 = -1
        Dim tmpContactCompany1 As String = ""
        Dim tmpContactCompany2 As String = ""
        Dim tmpstrSubject1 As String = ""
        Dim tmpstrSubject2 As String = ""

        Try
            Using cnn As SQLiteConnection = FTDbProvider.GetSQLConnection()
                cnn.Open()
                Using trans As SQLiteTransaction = cnn.BeginTransaction()
                    Using cmd As SQLiteCommand = cnn.CreateCommand()

                        ' VB Collection of Store1 folders keyed by the EntryID each folder
                        ' reports. It is kept for this call only.
                        Dim tmpRetColl As New Collection()

                        Dim LoopCount As Int64 = 0
                        For Each tmpFTItem In ModifiedItems
                            Try
                                If tmpFTItem.Checked = True Then
                                    Dim tmpProgessUpdateMessage As String = ""
                                    ' The status folder is the destination: the left-store folder
                                    ' for Chose -1 and the right-store folder otherwise. It is
                                    ' reopened only when the folder ID changes.
                                    If Chose = -1 Then
                                        If tmpRdoFolderEntryID.Equals(tmpFTItem.FolderLeftEntryID) = False Then
                                            tmpRdoFolder = StoreLeft.GetFolderFromID(tmpFTItem.FolderLeftEntryID)
                                            With tmpRdoFolder
                                                tmpRdoFolderEntryID = .EntryID
                                                tmpRdoFolderDefaultItemType = .DefaultItemType
                                                tmpProgessUpdateMessage = GetString("FormMain", "LabelStatus.Text.1.5") & " " & .Name & " " & GetString("FormMain", "LabelStatus.Text.2.1")
                                            End With
                                        End If
                                    Else
                                        If tmpRdoFolderEntryID.Equals(tmpFTItem.FolderRightEntryID) = False Then
                                            tmpRdoFolder = StoreRight.GetFolderFromID(tmpFTItem.FolderRightEntryID)
                                            With tmpRdoFolder
                                                tmpRdoFolderEntryID = .EntryID
                                                tmpProgessUpdateMessage = GetString("FormMain", "LabelStatus.Text.1.5") & " " & .Name & " " & GetString("FormMain", "LabelStatus.Text.2.2")
                                                tmpRdoFolderDefaultItemType = .DefaultItemType
                                            End With
                                        End If
                                    End If

                                    If CancellationPending = True Then Exit Sub

                                    If Not String.IsNullOrEmpty(ProgresReportDescription) And Not String.IsNullOrEmpty(tmpProgessUpdateMessage) Then
                                        If ProgresReportDescription <> tmpProgessUpdateMessage Then
                                            ProgresReportDescription = tmpProgessUpdateMessage
                                        End If
                                    End If

                                    ' Chose is an Int32 compared with Booleans. VB converts False
                                    ' to 0 and True to -1, so Chose 0 takes the right folder ID
                                    ' and Chose -1 the left one. And binds tighter than Or, so
                                    ' each cache test is paired with its own Chose test.
                                    If tmpRetColl.Contains(tmpFTItem.FolderRightEntryID) = True And Chose = False Or tmpRetColl.Contains(tmpFTItem.FolderLeftEntryID) = True And Chose = True Then
                                        If Chose = False Then
                                            tmpRdoFolder = tmpRetColl(tmpFTItem.FolderRightEntryID)
                                        Else
                                            tmpRdoFolder = tmpRetColl(tmpFTItem.FolderLeftEntryID)
                                        End If
                                    Else
                                        If Chose = False Then
                                            ' On a cache miss the folder is opened in Store1 and
                                            ' cached under the EntryID that the folder reports.
                                            tmpRdoFolder = Store1.GetFolderFromID(tmpFTItem.FolderRightEntryID)
                                        Else
                                            tmpRdoFolder = Store1.GetFolderFromID(tmpFTItem.FolderLeftEntryID)
                                        End If
                                        With tmpRdoFolder
                                            tmpRetColl.Add(tmpRdoFolder, .EntryID, Nothing, Nothing)
                                            tmpRdoFolderEntryID = .EntryID
                                            tmpRdoFolderDefaultItemType = .DefaultItemType
                                        End With
                                    End If

                                    If CancellationPending = True Then Exit Sub

                                    With cmd
                                        ' A single command serves every item, so its parameters
                                        ' are cleared first. The query mirrors ProcessDeletes: it
                                        ' matches EntryID1 for Chose 0 and EntryID2 for Chose -1,
                                        ' and returns the other column.
                                        .Parameters.Clear()
                                        If Chose = False Then
                                            .CommandText = "SELECT ID, EntryID2 FROM tblItems WHERE EntryID1 = @EntryID AND FolderID = @FolderID"
                                        Else
                                            .CommandText = "SELECT ID, EntryID1 FROM tblItems WHERE EntryID2 = @EntryID AND FolderID = @FolderID"
                                        End If
                                        .Parameters.AddWithValue("@EntryID", tmpFTItem.EntryID)
                                        .Parameters.AddWithValue("@FolderID", tmpFTItem.FolderID)
                                        ' These are reset so that an item with no row starts with
                                        ' ID -1 and an empty partner ID instead of the previous
                                        ' item's values.
                                        tmpFTItemID = -1
                                        tmpFTItemEntryID = ""
                                        tmpRdoItemLeft = Nothing
                                        tmpRdoItemRight = Nothing
                                        Using rd As SQLiteDataReader = cmd.ExecuteReader
                                            With rd
                                                If rd.Read Then
                                                    tmpFTItemID = .GetInt64(0)
                                                    tmpFTItemEntryID = .GetString(1)
                                                End If
                                            End With
                                        End Using
                                    End With
                                    If Not Store1 Is Nothing AndAlso Not Store2 Is Nothing Then
                                        Try
                                            ' tmpRdoItemLeft always holds the changed message from
                                            ' Store2, and tmpRdoItemRight always holds its partner
                                            ' in Store1, whichever side the names suggest. Lookup
                                            ' errors just leave them Nothing.
                                            tmpRdoItemLeft = Store2.GetMessageFromID(tmpFTItem.EntryID)
                                        Catch
                                        End Try
                                        If CancellationPending = True Then Exit Sub
                                        Try
                                            tmpRdoItemRight = Store1.GetMessageFromID(tmpFTItemEntryID)
                                        Catch
                                        End Try
                                        ' A missing partner is recreated in the cached Store1
                                        ' folder with the source's message class, so the copy
                                        ' below refills it and the UPDATE stores its new ID.
                                        If tmpRdoItemRight Is Nothing = True AndAlso Not tmpRdoFolder Is Nothing And Not tmpRdoItemLeft Is Nothing Then
                                            tmpRdoItemRight = tmpRdoFolder.Items.Add("IPM.Note")
                                            tmpRdoItemRight.MessageClass = tmpRdoItemLeft.MessageClass
                                        End If
                                    Else
                                        Throw New Exception("(Session1 Is Nothing) Or (Session2 Is Nothing) Is Nothing")
                                    End If
                                    If CancellationPending = True Then Exit Sub
                                    ' Both messages must exist before anything is copied. If
                                    ' either is still Nothing, the entry is skipped without an
                                    ' update but still counted for progress.
                                    If tmpRdoItemLeft Is Nothing = False And tmpRdoItemRight Is Nothing = False Then
                                        ' Mismatched message classes throw into the per-item
                                        ' catch, which leaves both messages and the row unchanged.
                                        If tmpRdoItemLeft.MessageClass.Equals(tmpRdoItemRight.MessageClass) Then
                                            ' Tag plus Chose picks the direction. With Chose 0 and
                                            ' Tag 2 the sum is 2, so the Store1 partner is copied
                                            ' onto the changed message; Chose -1 needs Tag 3 for
                                            ' the same result. Any other sum, for example Chose -1
                                            ' with Tag 2 giving 1, copies the changed message onto
                                            ' its partner, and only that direction clears the
                                            ' partner's recipients first.
                                            If tmpFTItem.Tag + Chose = 2 Then
                                                '- MessageClass = Local - the Winner.
                                                tmpRdoItemRight.CopyTo(tmpRdoItemLeft)
                                                With tmpRdoItemLeft
                                                    .Fields(236912651) = False
                                                    .UnRead = tmpRdoItemRight.UnRead
                                                    .Save()
                                                    Dim tmpSensitivity As Int64 = .Sensitivity
                                                    If tmpRdoFolderDefaultItemType = FTItemType.Task Then
                                                        Dim tmpStatus As Int32 = CInt(CObj(tmpRdoItemLeft).Status)
                                                    End If
                                                    Dim tmpLastModificationTime As Date = .LastModificationTime
                                                End With
                                            Else
                                                tmpRdoItemRight.Recipients.Clear()
                                                '- MessageClass = Remote - the Winner.
                                                tmpRdoItemLeft.CopyTo(tmpRdoItemRight)
                                                With tmpRdoItemRight
                                                    .Fields(236912651) = False
                                                    .UnRead = tmpRdoItemLeft.UnRead
                                                    .Save()
                                                    Dim tmpSensitivity As Int64 = .Sensitivity
                                                    If tmpRdoFolderDefaultItemType = FTItemType.Task Then
344:                                                    Dim tmpStatus As Int32 = CInt(CObj(tmpRdoItemRight).Status)
                                                    End If
                                                    Dim tmpLastModificationTime As Date = .LastModificationTime
                                                End With
                                            End If

                                        Else
                                            Throw New Exception("(tmpRdoItemLeft Is Nothing) Or (tmpRdoItemRight Is Nothing) Is Nothing")
                                        End If

                                        Dim tmpsSQLString As String

                                        With cmd
                                            ' Company names come from tag 974520351 only for
                                            ' IPM.Contact messages. Single quotes are doubled
                                            ' because subjects and company names are spliced into
                                            ' the SQL text; for example, the subject it's done is
                                            ' written as 'it''s done'.
                                            tmpContactCompany1 = ""
                                            tmpContactCompany2 = ""
                                            If tmpRdoItemLeft.MessageClass = "IPM.Contact" Then
                                                If tmpRdoItemLeft.Fields(CType(974520351, MAPITags)) Is Nothing Then
                                                    tmpContactCompany1 = ""
                                                Else
                                                    tmpContactCompany1 = tmpRdoItemLeft.Fields(CType(974520351, MAPITags)).Replace("'", "''")
                                                End If

                                            End If

                                            If tmpRdoItemRight.MessageClass = "IPM.Contact" Then
                                                If tmpRdoItemRight.Fields(CType(974520351, MAPITags)) Is Nothing Then
                                                    tmpContactCompany2 = ""
                                                Else
                                                    tmpContactCompany2 = tmpRdoItemRight.Fields(CType(974520351, MAPITags)).Replace("'", "''")
                                                End If
                                            End If
                                            If tmpRdoItemLeft.Subject Is Nothing = True Then
                                                tmpstrSubject1 = ""
                                            Else
                                                tmpstrSubject1 = tmpRdoItemLeft.Subject.Replace("'", "''")
                                            End If
                                            If tmpRdoItemRight.Subject Is Nothing = True Then
                                                tmpstrSubject2 = ""
                                            Else
                                                tmpstrSubject2 = tmpRdoItemRight.Subject.Replace("'", "''")
                                            End If
                                            ' With Chose 0 the changed message is the left-store
                                            ' one, so its values go to columns 1, the partner's to
                                            ' columns 2, and the partner ID to EntryID2. With
                                            ' Chose -1 the roles swap, so column 1 still holds the
                                            ' left store and the partner ID goes to EntryID1.
                                            If Chose = 0 Then
                                                ' Times pass through MAPIUtils.HrLocalToGMT before
                                                ' ToFileTimeUtc. UnRead is read from the changed
                                                ' message, which matches its partner after the copy.
                                                ' When no row was found, the ID is -1 and the UPDATE
                                                ' matches nothing.
                                                tmpsSQLString = "UPDATE tblItems SET " & _
                                                    "EntryID2 = @PartnerID, " & _
                                                    "LastModificationTime2 = " & tmpMAPIUtils.HrLocalToGMT(tmpRdoItemRight.LastModificationTime).ToFileTimeUtc() & ", " & _
                                                    "LastModificationTime1 = " & tmpMAPIUtils.HrLocalToGMT(tmpRdoItemLeft.LastModificationTime).ToFileTimeUtc() & ", " & _
                                                    "Subject1 = '" & tmpstrSubject1 & "', " & _
                                                    "Subject2 = '" & tmpstrSubject2 & "', " & _
                                                    "CompanyName1 = '" & tmpContactCompany1 & "', " & _
                                                    "CompanyName2 = '" & tmpContactCompany2 & "', " & _
                                                    "UnRead = " & IIf(tmpRdoItemLeft.UnRead = True, 1, 0) & _
                                                    " WHERE ID = " & tmpFTItemID
                                            Else

                                                tmpsSQLString = "UPDATE tblItems SET " & _
                                                    "EntryID1 = @PartnerID, " & _
                                                    "LastModificationTime2 = " & tmpMAPIUtils.HrLocalToGMT(tmpRdoItemLeft.LastModificationTime).ToFileTimeUtc() & ", " & _
                                                    "LastModificationTime1 = " & tmpMAPIUtils.HrLocalToGMT(tmpRdoItemRight.LastModificationTime).ToFileTimeUtc() & ", " & _
                                                    "Subject1 = '" & tmpstrSubject2 & "', " & _
                                                    "Subject2 = '" & tmpstrSubject1 & "', " & _
                                                    "CompanyName1 = '" & tmpContactCompany2 & "', " & _
                                                    "CompanyName2 = '" & tmpContactCompany1 & "', " & _
                                                    "UnRead = " & IIf(tmpRdoItemLeft.UnRead = True, 1, 0) & _
                                                    " WHERE ID = " & tmpFTItemID
                                            End If
                                            .Parameters.Clear()
                                            ' The partner ID is bound as a parameter, so a partner
                                            ' recreated above has its new entry ID stored.
                                            .Parameters.AddWithValue("@PartnerID", tmpRdoItemRight.EntryID)
                                            .CommandText = tmpsSQLString
                                            .ExecuteNonQuery()
                                        End With
                                    End If
                                End If
                                tmpRdoFolder = Nothing
                                tmpRdoItemLeft = Nothing
                                tmpRdoItemRight = Nothing
                                If CancellationPending = True Then Exit Sub
                                ProgressPlus()

                                ' LoopCount is incremented before it is tested, so collection runs
                                ' after every 1000th entry that reaches this point. In
                                ' ProcessNewItems the first collection comes one item later.
                                LoopCount += 1
                                If LoopCount >= tmpMaxCountOfItems Then
                                    LoopCount = 0
                                    CleanMemory()
                                End If

                            Catch ex As Exception
                                ' Only the disk-full COM error escapes, as FTOutOfDiskSpaceException.
                                ' Any other failure is logged and skips the entry, and ProgressPlus
                                ' is not called for it.
                                If FTMainVariables.ErrLog Is Nothing = False Then
                                    FTMainVariables.ErrLog.Log(Err, ex.Message, "FTChangesApplier_ProcessModifiedItems_For()", "")
                                End If
                                Dim tmpComException As COMException = TryCast(ex, COMException)
                                If Not tmpComException Is Nothing Then
                                    If tmpComException.ErrorCode = MAPI_E_NOT_ENOUGH_DISK Then
                                        'MAPI_E_NOT_ENOUGH_DISK
                                        Throw New FTOutOfDiskSpaceException(GetString("Errors", "ModifiedItemCopyDiskSpace"), tmpComException)
                                    End If
                                End If
                            Finally
                                tmpRdoFolder = Nothing
                            End Try
                            tmpFTItem = Nothing
                        Next

                    End Using
                    ' Commit is reached only when the loop ends normally. A cancellation exits
                    ' inside the Using blocks, and disposing the uncommitted transaction discards
                    ' this call's updates, while copies already saved in the stores stay.
                    trans.Commit()
                End Using
            End Using
        Catch hr As FTOutOfDiskSpaceException
            ' Disk-full errors propagate unchanged. Others have the method name appended, and
            ' Apply then logs them.
            Throw hr
        Catch ex As Exception
            Throw New Exception(ex.Message & " in ProcessModifiedItems()")
        Finally
            FTMainVariables.ReleaseComObject(tmpRdoFolder)
            FTMainVariables.ReleaseComObject(tmpRdoItemLeft)
            FTMainVariables.ReleaseComObject(tmpRdoItemRight)
            ' MAPIUtils is created once per call and released here, together with any message
            ' references left from the last item.
            FTMainVariables.ReleaseComObject(tmpMAPIUtils)
            tmpRdoFolder = Nothing
            tmpFTItem = Nothing
            tmpRdoItemLeft = Nothing
            tmpRdoItemRight = Nothing
            tmpMAPIUtils = Nothing
            Try
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Catch
            End Try
        End Try
    End Sub

End Class
