' Runs a two-stage synchronization between two PST stores on a background thread. Each PST is
' opened through its own Redemption session, and that session lasts only for one stage. A caller
' starts the worker with FTSyncParams whose SyncAction selects the stage; OnDoWork runs
' Synchronize or ApplySyncChanges and returns the same parameters advanced to the next action, so
' the caller runs the worker again with that result to continue. Synchronize empties the shared
' FTMainVariables change collections, then compares each folder pair through FTMainSync, either
' directly or via an IndexingWorker. ApplySyncChanges hands the stores to FTChangesApplier and
' records the sync time in SQLite. Both stages log on with LogonSessions and log off and release
' their COM objects in Finally blocks, while CancelSynchronization forwards a stop to every
' helper's own flag.
#Region "Imports"

Imports System.ComponentModel
Imports Redemption
Imports JaldaRel.FileSystem
Imports JaldaRel.OutlookFilters
Imports JaldaRel.UI
Imports JaldaRel.Database.FTDbProvider
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports JaldaRel.Helpers.FTOutlookProvider

#End Region 'Imports

#Region "FTOutlookSyncronizer Class"

''' <summary>
''' Hidden from COM although it is a public .NET type; progress and cancellation come from the
''' BackgroundWorker base, and the helpers' progress is relayed by the handlers at the end of the
''' class.
''' </summary>
<ComVisible(False)> _
Public Class FTOutlookSyncronizer : Inherits BackgroundWorker

#Region "Class Variables"

    ''' <summary>
    ''' Session for the left PST (PstPathLeft); created on demand by LogonSessions and set back to
    ''' Nothing by ResetSessions at the end of every stage, so no session outlives one run of
    ''' OnDoWork.
    ''' </summary>
    Private tmpRdoSession1 As RDOSession
    ''' <summary>
    ''' Session for the right PST, managed the same way as tmpRdoSession1.
    ''' </summary>
    Private tmpRdoSession2 As RDOSession

    Private ParentWindowValue As Integer

    Public Property ParentWindow() As Integer
        Get
            Return ParentWindowValue
        End Get
        Set(ByVal value As Integer)
            ParentWindowValue = value
        End Set
    End Property

    ''' <summary>
    ''' WithEvents: assigning a new FTMainSync in Synchronize moves the ProgressChanged handler to
    ''' it, and setting Nothing in its Finally block detaches the handler.
    ''' </summary>
    Private WithEvents Synchronizer As New FTMainSync
    ''' <summary>
    ''' WithEvents as well; each ApplySyncChanges call replaces it and then clears it, which moves
    ''' and detaches the progress handler.
    ''' </summary>
    Private WithEvents AppChanges As New FTChangesApplier
    ''' <summary>
    ''' Wraps the current Synchronizer; it is rebuilt in each Synchronize call and receives the
    ''' cancel flag from CancelSynchronization.
    ''' </summary>
    Private IndexingWorker As Synchronization.IndexingWorker


    ''' <summary>
    ''' Entry ID of the left store's Deleted Items folder; it is set only by
    ''' CreateDefaulFolderCollection in the Synchronize stage, so FTChangesApplier.Apply sees it
    ''' only when that stage ran on this same instance.
    ''' </summary>
    Private LeftDeletedItemsID As String
    Private RightDeletedItemsID As String

#End Region 'Class Variables

#Region "Background Worker Class"

    ''' <summary>
    ''' Progress reporting and cancellation are both switched on: ReportProgress throws without the
    ''' first, and CancelAsync throws without the second.
    ''' </summary>
    Public Sub New(ByVal ParentWindow As Integer)
        Me.ParentWindow = ParentWindow
        Me.WorkerSupportsCancellation = True
        Me.WorkerReportsProgress = True
    End Sub

    ''' <summary>
    ''' CancelAsync sets CancellationPending, which the stages poll between steps; the same request
    ''' is copied to the helpers' own flags because they loop without seeing this worker. Any
    ''' exception here is logged, not raised to the caller.
    ''' </summary>
    Public Sub CancelSynchronization()
        Try
            Me.CancelAsync()
            If Me.Synchronizer IsNot Nothing Then
                Me.Synchronizer.CancellationPending = True
            End If
            If Me.AppChanges IsNot Nothing Then
                Me.AppChanges.CancellationPending = True
            End If
            If Me.IndexingWorker IsNot Nothing Then
                Me.IndexingWorker.CancellationPending = True
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(
                Err(), ex.Message, "FTOutlookSyncronizer_CancelAsync()")
        End Try
    End Sub

    ''' <summary>
    ''' Runs one stage per call; MyBase.OnDoWork raises DoWork first, so handlers attached there run
    ''' before the stage. Example: SyncAction = Synchronize runs Synchronize and returns
    ''' ApplyChanges; feeding that result back runs ApplySyncChanges and returns FinishSync. Any
    ''' other action runs nothing and is returned unchanged.
    ''' </summary>
    Protected Overrides Sub OnDoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
        MyBase.OnDoWork(e)

        Dim tmpSyncParams As FTSyncParams
        tmpSyncParams = CType(e.Argument, FTSyncParams)

        ' A cancel before the stage starts skips it entirely, and e.Cancel marks the run as
        ' cancelled, so no e.Result is produced.
        If Me.CancellationPending Then
            e.Cancel = True
            Exit Sub
        ElseIf tmpSyncParams.SyncAction = FTSyncParams.FTSyncAction.Synchronize Then
            Me.Synchronize(tmpSyncParams)
        ElseIf tmpSyncParams.SyncAction = FTSyncParams.FTSyncAction.ApplyChanges Then
            ApplySyncChanges(tmpSyncParams)
        End If
        ' The action is not advanced when the stage was cancelled, so a cancelled run never hands
        ' back parameters for the next stage.
        If Me.CancellationPending Then
            e.Cancel = True
            Exit Sub
        ElseIf tmpSyncParams.SyncAction = FTSyncParams.FTSyncAction.Synchronize Then
            tmpSyncParams.SyncAction = FTSyncParams.FTSyncAction.ApplyChanges
        ElseIf tmpSyncParams.SyncAction = FTSyncParams.FTSyncAction.ApplyChanges Then
            tmpSyncParams.SyncAction = FTSyncParams.FTSyncAction.FinishSync
        End If

        If Me.CancellationPending Then
            e.Cancel = True
            Exit Sub
        Else
            e.Result = tmpSyncParams
        End If

        If Me.CancellationPending = True Then e.Cancel = True

    End Sub

    ''' <summary>
    ''' Second stage: reopens both PSTs and lets FTChangesApplier write the changes gathered by the
    ''' Synchronize stage into them. SyncParams is ByRef, so the SyncTime set in UpdatePSTSQLInfo
    ''' reaches the value OnDoWork returns.
    ''' </summary>
    Private Sub ApplySyncChanges(ByRef SyncParams As FTSyncParams)

        Dim StoreLeft As RDOStore = Nothing
        Dim StoreRight As RDOStore = Nothing
        Dim a As Integer
        Try
            ' A new applier each time, so a cancel flag left from an earlier run is not carried over.
            Me.AppChanges = New FTChangesApplier

            ' With nothing to apply, Exit Sub still runs the Finally block. LastSyncTime is then
            ' recorded (unless cancelled) under the store IDs kept in FTMainVariables from the
            ' most recent logon, and no PST is opened.
            If AppChanges.GetItemsCount() <= 0 Then
                Me.AppChanges = Nothing
                Exit Sub
            End If

            If Me.CancellationPending Then Exit Sub

            ' Opens both stores afresh because the Synchronize stage logged off and cleared its
            ' sessions. A failure raises FTOpenPSTException, which leaves this method after the
            ' Finally block has run.
            Me.LogonSessions( _
                SyncParams.PstPathLeft, _
                SyncParams.PstPathRight, _
                StoreLeft, _
                StoreRight, _
            False)

            If Me.CancellationPending Then Exit Sub

            Me.AppChanges.StoreLeft = StoreLeft
            Me.AppChanges.StoreRight = StoreRight

            If Me.CancellationPending Then Exit Sub

            a = 187

            If Me.AppChanges IsNot Nothing Then
                ' ApplyAllChanges selects the full pass, which also receives both Deleted Items
                ' IDs and the SyncID; otherwise only ProcessNewPairs runs.
                If SyncParams.ApplyAllChanges Then
                    a = 188
                    Me.AppChanges.Apply(Me.LeftDeletedItemsID, Me.RightDeletedItemsID, SyncParams.SyncID)
                Else
                    Me.AppChanges.ProcessNewPairs()
                End If
            End If

            ' Clearing the WithEvents field detaches its progress handler before the final 99
            ' report.
            Me.AppChanges = Nothing

            Me.ReportProgress(99)

        Catch ex As Exception
            Throw ex
        Finally
            ' tblSync is stamped after success, after an empty change set and also after an
            ' exception, but never after a cancel.
            If Me.CancellationPending = False Then
                Me.UpdatePSTSQLInfo( _
                    SyncParams.SyncDirection, _
                    FTMainVariables.tmpRdoStoreID1, _
                    FTMainVariables.tmpRdoStoreID2, _
                    SyncParams)
            End If

            ' Both sessions are logged off and released before the stores obtained from them are
            ' released.
            Me.ResetSessions()

            FTMainVariables.ReleaseComObject(StoreLeft)
            StoreLeft = Nothing
            FTMainVariables.ReleaseComObject(StoreRight)
            StoreRight = Nothing

            ' Forces a full collection and waits for finalizers, so COM wrappers not released
            ' explicitly are finalized before the method returns.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' First stage: opens both PSTs, prepares fresh shared change collections and the
    ''' default-folder map, then walks FoldersToSync pair by pair, resolving or creating each folder
    ''' and handing matched pairs to FTMainSync. Per-pair errors are logged and the loop continues;
    ''' errors outside the loop reach OnDoWork's caller after the Finally block.
    ''' </summary>
    Private Sub Synchronize(ByRef SyncParams As FTSyncParams)

        Dim a As Integer
        Dim DefaultFolder1, DefaultFolder2 As RDOFolder2
        Dim FolderEntryIDs As String()
        Dim FolderPair As String
        Dim index As Integer
        Dim StoreLeft As RDOStore = Nothing
        Dim StoreRight As RDOStore = Nothing

        Try

            a = 2

            Me.LogonSessions( _
                SyncParams.PstPathLeft, _
                SyncParams.PstPathRight, _
                StoreLeft, _
                StoreRight, _
            False)

            If Me.CancellationPending Then Exit Sub


            ' LogonSessions stores the opened stores' entry IDs in FTMainVariables; an empty one
            ' stops the run before the shared collections are replaced.
            If FTMainVariables.tmpRdoStoreID1 = "" Or FTMainVariables.tmpRdoStoreID2 = "" Then
                Throw New Exception("One of the sessions is corrupted")
            End If

            a = 10
            ' Each FTMainVariables collection for new, modified, paired and deleted items is
            ' replaced with an empty one, so nothing from an earlier run carries into this one.
            FTMainVariables.NewItemsLeftCollection = New Collection

            a = 20
            FTMainVariables.NewItemsRightCollection = New Collection

            a = 30
            FTMainVariables.ModifiedItemsLeftCollection = New Collection

            a = 40
            FTMainVariables.ModifiedItemsRightCollection = New Collection

            a = 50
            FTMainVariables.NewPairsCollection = New Collection

            a = 60
            FTMainVariables.DeletesLeftCollection = New Collection

            a = 70
            FTMainVariables.DeletesRightCollection = New Collection

            ' Maps the entry ID of each default folder in either store to a kind code, and fills
            ' LeftDeletedItemsID and RightDeletedItemsID as a side effect.
            SyncParams.DefaulFolderCollection = Me.CreateDefaulFolderCollection(StoreLeft, StoreRight)

            a = 80

            Me.Synchronizer = New FTMainSync
            ' Progress uses a scale of 100 per folder pair; for example, 4 pairs give a maximum of
            ' 400, which is reported after the loop.
            Me.Synchronizer.ProgressBarMaximum = SyncParams.FoldersToSync.Count * 100

            If Me.Synchronizer Is Nothing Then
                Throw New Exception("Synchronizer is Nothing")
            End If
            ' The indexing worker is built around this synchronizer, so it is recreated each time
            ' Synchronizer is.
            Me.IndexingWorker = New Synchronization.IndexingWorker(Me.Synchronizer)

            If Me.CancellationPending Then Exit Sub

            a = 100

            ' LogonSessions creates both sessions, so this is the normal path; a missing session
            ' fails the stage with an exception instead of syncing.
            If tmpRdoSession1 IsNot Nothing And tmpRdoSession2 IsNot Nothing Then

                If SyncParams.FoldersToSync IsNot Nothing Then
                    a = 106
                    ' An empty list ends the stage here; the Finally block still logs off and
                    ' reports 99.
                    If SyncParams.FoldersToSync.Count <= 0 Then
                        Exit Sub
                    End If

                    a = 90
                    ' Marks every folder row of this SyncID inactive before the pairs are
                    ' processed; a failure there is only logged.
                    Me.ResetSynchronizedFolders(SyncParams.SyncID)
                    If Me.CancellationPending Then Exit Sub

                    Dim Categories As Collection
                    ' Categories are read once and shared by every pair's Sync or AddToIndex call.
                    Categories = GetCategories()

                    a = 101
                    ' FoldersToSync is a 1-based Collection of strings of the form
                    ' leftEntryID%rightEntryID. Either side may be empty, meaning that folder is
                    ' created from the other side.
                    For index = 1 To SyncParams.FoldersToSync.Count
                        Try
                            If Me.CancellationPending Then Exit Sub

                            a = 105
                            FolderPair = CStr(SyncParams.FoldersToSync(index))

                            a = 108
                            ' Example: A1% splits into {A1, empty}, which takes the branch that
                            ' creates the right folder. A string without % gives one element, so
                            ' reading index 1 throws and the per-pair Catch logs it.
                            FolderEntryIDs = FolderPair.Split(CChar("%"))

                            If Not FolderEntryIDs(0) = "" Then
                                ' A pair of the top folders (the trees' root nodes) stands for the
                                ' stores: it is not compared; only its tblFolder record is updated,
                                ' under the store IDs.
                                If FolderEntryIDs(0) = StoreLeft.IPMRootFolder.EntryID Then
                                    Me.Synchronizer.UpdateTblFolder(StoreLeft.EntryID, StoreRight.EntryID, SyncParams.SyncID)
                                    GoTo NextIteration
                                End If


                                a = 110
                                DefaultFolder1 = CType(StoreLeft.GetFolderFromID(FolderEntryIDs(0)), RDOFolder2)
                            Else : DefaultFolder1 = Nothing
                            End If


                            If Not FolderEntryIDs(1) = "" Then
                                ' The right top folder gets the same treatment, stamped under the
                                ' same pair of store IDs.
                                If FolderEntryIDs(1) = StoreRight.IPMRootFolder.EntryID Then
                                    Me.Synchronizer.UpdateTblFolder(StoreLeft.EntryID, StoreRight.EntryID, SyncParams.SyncID)
                                    GoTo NextIteration
                                End If

                                a = 120
                                DefaultFolder2 = CType(StoreRight.GetFolderFromID(FolderEntryIDs(1)), RDOFolder2)

                                a = 130
                                ' A missing left folder is created through FTMapi.CreateFolder
                                ' from the right folder's path and default message class.
                                If DefaultFolder1 Is Nothing Then
                                    DefaultFolder1 = FTMapi.CreateFolder(StoreLeft, StoreRight, DefaultFolder2.FolderPath, DefaultFolder2.DefaultMessageClass)
                                End If

                                Try
                                    ' Replaces the raw pair with the resolved one, inserted at the
                                    ' front under a key equal to its text. A Remove or Add that
                                    ' throws, for instance on a key already present, is ignored
                                    ' and leaves the collection as far as it got.
                                    SyncParams.FoldersToSync.Remove(FolderPair)
                                    SyncParams.FoldersToSync.Add(DefaultFolder1.EntryID & "%" & DefaultFolder2.EntryID, _
                                                                 DefaultFolder1.EntryID & "%" & DefaultFolder2.EntryID, 1)
                                Catch
                                End Try

                            Else
                                ' Right side empty: the right folder is created from the left
                                ' folder's path and message class, and the pair is removed by
                                ' position rather than by key.
                                DefaultFolder2 = CType(FTMapi.CreateFolder(StoreRight, StoreLeft, DefaultFolder1.FolderPath, DefaultFolder1.DefaultMessageClass), RDOFolder2)
                                Try
                                    SyncParams.FoldersToSync.Remove(index)
                                    SyncParams.FoldersToSync.Add(DefaultFolder1.EntryID & "%" & DefaultFolder2.EntryID, _
                                                                 DefaultFolder1.EntryID & "%" & DefaultFolder2.EntryID, 1)
                                Catch
                                End Try
                            End If
                            a = 160
                            If Me.Synchronizer IsNot Nothing Then

                                ' Only pairs whose folders hold the same default item type are
                                ' compared; mismatched pairs are skipped without an error.
                                If DefaultFolder1.DefaultItemType = DefaultFolder2.DefaultItemType Then
                                    ' When the main form enables the indexing thread, the pair is
                                    ' queued to the indexing worker instead of being synced
                                    ' directly.
                                    If Not Me.IndexingWorker Is Nothing AndAlso My.Forms.FormMain.UseIndexingThread() Then
                                        Me.IndexingWorker.AddToIndex(SyncParams.SyncDirection, DefaultFolder1, DefaultFolder2, SyncParams.SyncID, Categories)

                                    Else
                                        a = 170
                                        Me.Synchronizer.Sync(SyncParams.SyncDirection, _
                                               DefaultFolder1, DefaultFolder2, _
                                               SyncParams.SyncID, Categories)
                                    End If
                                End If
                            Else
                                Throw New Exception("Synchronizer Is Nothing")
                            End If
                            ' Waiting here, before the folders are released below, means each
                            ' queued pair finishes before the next pair is resolved.
                            If Not Me.IndexingWorker Is Nothing AndAlso My.Forms.FormMain.UseIndexingThread() Then
                                Me.IndexingWorker.WaitForFinish()
                            End If
                            ' Released per pair, so only one pair's folders are held at a time.
                            FTMainVariables.ReleaseComObject(DefaultFolder2)
                            FTMainVariables.ReleaseComObject(DefaultFolder1)
                            DefaultFolder1 = Nothing
                            DefaultFolder2 = Nothing

                        Catch ex As Exception
                            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(
                                Err(), ex.Message, "FTOutlookSyncronzer_Synchronize()")
                        End Try
                        If Me.CancellationPending Then Exit Sub
' Root-folder pairs jump here, skipping the sync, the release and the cancel check for that pair.
NextIteration:
                    Next index
                    a = 175
                    ' Reports the full folder-scale maximum, for example 400 for 4 pairs, with an
                    ' empty state once all pairs are done.
                    Me.ReportProgress(Me.Synchronizer.ProgressBarMaximum, "")
                End If
                If Me.CancellationPending Then Exit Sub

            Else : Throw New Exception("tmpRdoSession1 Or tmpRdoSession2 Is Nothing")
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, including early Exit Sub, cancel and exception, so the caller
            ' sees 99 at the end of this stage.
            Me.ReportProgress(99)

            Me.ResetSessions()

            ' The folder variables may still hold the last pair's objects after an exception or
            ' exit mid-pair, so they are released again here.
            FTMainVariables.ReleaseComObject(DefaultFolder2)
            FTMainVariables.ReleaseComObject(DefaultFolder1)
            FTMainVariables.ReleaseComObject(StoreLeft)
            FTMainVariables.ReleaseComObject(StoreRight)

            GC.Collect()
            GC.WaitForPendingFinalizers()

            StoreLeft = Nothing
            StoreRight = Nothing
            DefaultFolder1 = Nothing
            DefaultFolder2 = Nothing
            FolderEntryIDs = Nothing
            ' Clearing the WithEvents field detaches the progress handler; IndexingWorker keeps
            ' its reference to this synchronizer until the next run replaces it.
            Me.Synchronizer = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sets Active = 0 on every tblFolders row of this SyncID. SyncID is a Long, so concatenation
    ''' inserts plain digits; for example, SyncID 7 gives WHERE SyncID = 7. Errors are logged and
    ''' swallowed, so the folder loop still runs.
    ''' </summary>
    Private Sub ResetSynchronizedFolders(ByVal SyncID As Long)
        Dim cmd As New SQLiteCommand
        Dim conn As SQLiteConnection
        Dim a As Integer

        Try
            conn = GetSQLConnection()

            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If

            If conn IsNot Nothing Then
                a = 100
                cmd = conn.CreateCommand
            Else : Throw New Exception("SQLConnection Is Nothing")
            End If

            If cmd IsNot Nothing Then
                With cmd
                    a = 110
                    .CommandText = "UPDATE tblFolders SET Active = " & 0 & " WHERE SyncID = " & SyncID
                    a = 120
                    .ExecuteNonQuery()
                    a = 130
                    .Dispose()
                End With
            Else : Throw New Exception("SQLCommand Is Nothing")
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log( _
                Err(), ex.Message, "FTOutlookSynchronizer_ResetSynchronizedFolders()")
        Finally
            ' The connection is closed and disposed on every path, including when the update
            ' failed.
            If conn IsNot Nothing Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
            End If
            cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Stamps the tblSync row whose PstID1 and PstID2 equal the two store entry IDs with the
    ''' current time and the sync direction. The same instant is copied into SyncParams.SyncTime, so
    ''' the returned parameters and the database agree.
    ''' </summary>
    Private Sub UpdatePSTSQLInfo(ByVal SyncDirection As Short, ByVal StoreID1 As String, _
                                 ByVal StoreID2 As String, ByRef SyncParams As FTSyncParams)
        Dim cmd As New SQLiteCommand
        Dim conn As SQLiteConnection
        Dim a As Integer

        Try
            conn = GetSQLConnection()

            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If

            Dim CurrentTime As DateTime = Now
            SyncParams.SyncTime = CurrentTime

            If conn IsNot Nothing Then
                a = 100
                cmd = conn.CreateCommand
            Else : Throw New Exception("SQLConnection Is Nothing")
            End If

            If cmd IsNot Nothing Then
                With cmd
                    a = 110
                    ' LastSyncTime is stored as a Windows file time, the UTC count of
                    ' 100-nanosecond intervals since 1601, and SyncType as the numeric
                    ' SyncDirection. Only the two store IDs are bound as parameters.
                    .CommandText = "UPDATE tblSync SET LastSyncTime = " & CurrentTime.ToFileTime() & " , SyncType =  " & SyncDirection & " WHERE PstID1 = @PstID1 AND PstID2 = @PstID2"
                    ' A store ID of Nothing is bound as an empty string rather than as NULL.
                    .Parameters.AddWithValue("@PstID1", If(StoreID1, ""))
                    .Parameters.AddWithValue("@PstID2", If(StoreID2, ""))
                    a = 120
                    .ExecuteNonQuery()
                    a = 130
                    .Dispose()
                End With
            Else : Throw New Exception("SQLCommand Is Nothing")
            End If
        Catch ex As Exception
            ' Failures are logged and swallowed, so a failed stamp does not fail the stage.
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log( _
                Err(), ex.Message, "FTOutlookSynchronizer_UpdatePSTSQLInfo()")
        Finally
            If conn IsNot Nothing Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
            End If
            cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the left and right PST files in their own sessions, returns their stores through the
    ''' ByRef arguments and records each store's entry ID in FTMainVariables. Each path is checked
    ''' with CheckFile first; a failed check raises FTOpenPSTException carrying the description
    ''' CheckFile wrote into ErrDesc.
    ''' </summary>
    Private Sub LogonSessions( _
            ByVal PstPath1 As String, _
            ByVal PstPath2 As String, _
            ByRef RdoStore1 As RDOStore, _
            ByRef RdoStore2 As RDOStore, _
            Optional ByVal SavePassword As Boolean = False)

        Dim ErrDesc As String
        Dim a As Integer

        a = 100
        ' Sessions are created only when missing; ResetSessions sets them to Nothing at the end of
        ' each stage, so every stage starts with new ones.
        If tmpRdoSession1 Is Nothing Then
            a = 110
            tmpRdoSession1 = New RDOSession
        End If

        a = 102
        If tmpRdoSession2 Is Nothing Then
            a = 107
            tmpRdoSession2 = New RDOSession
        End If

        ErrDesc = ""

        If FTMainVariables.CheckFile(PstPath1, ErrDesc) Then
            Try

                ' Reset1 is called before logon whenever the provider holds a non-empty Password1
                ' recorded for another StorePath1. Password1 is read again for the logon below,
                ' after any reset.
                If ((Not String.IsNullOrEmpty(JaldaRel.StoreAccess.FTStoreProvider.Password1)) AndAlso JaldaRel.StoreAccess.FTStoreProvider.StorePath1 <> PstPath1) Then
                    JaldaRel.StoreAccess.FTStoreProvider.Reset1()
                End If
                ' A failed logon is swallowed here, and RdoStore1 keeps the value passed in
                ' (Nothing from both callers). The EntryID read below then throws, and the outer
                ' Catch turns that into FTOpenPSTException for this path. The same happens if the
                ' session was already logged on, because RdoStore1 is then never assigned.
                If (Not tmpRdoSession1.LoggedOn) Then
                    Try
                        RdoStore1 = LogonPSTStore(tmpRdoSession1, PstPath1, TxStoreKind.skPstUnicode, Nothing, JaldaRel.StoreAccess.FTStoreProvider.Password1, SavePassword)
                    Catch ex As Exception
                    End Try

                End If

                a = 160
                ' Read by the ID check in Synchronize and by UpdatePSTSQLInfo in the ApplyChanges
                ' stage.
                FTMainVariables.tmpRdoStoreID1 = RdoStore1.EntryID

            Catch ex As Exception
                Throw New FTOpenPSTException(
                    Err.Number, PstPath1)

            End Try
        Else
            Throw New FTOpenPSTException(
                Err.Number, PstPath1, ErrDesc, True)
        End If

        ErrDesc = ""

        ' The right PST follows the same steps with the second session and the provider's second
        ' password slot.
        If FTMainVariables.CheckFile(PstPath2, ErrDesc) Then
            Try
                If ((Not String.IsNullOrEmpty(JaldaRel.StoreAccess.FTStoreProvider.Password2)) AndAlso JaldaRel.StoreAccess.FTStoreProvider.StorePath2 <> PstPath2) Then
                    JaldaRel.StoreAccess.FTStoreProvider.Reset2()
                End If
                If (Not tmpRdoSession2.LoggedOn) Then
                    Try
                        RdoStore2 = LogonPSTStore(tmpRdoSession2, PstPath2, TxStoreKind.skPstUnicode, Nothing, JaldaRel.StoreAccess.FTStoreProvider.Password2, SavePassword)
                    Catch ex As Exception

                    End Try
                End If
                FTMainVariables.tmpRdoStoreID2 = RdoStore2.EntryID

            Catch ex As Exception
                Throw New FTOpenPSTException( _
                    Err.Number, PstPath2)
            End Try
        Else
            Throw New FTOpenPSTException( _
                Err.Number, PstPath2, ErrDesc, True)
        End If
    End Sub

    ''' <summary>
    ''' The inner Try/Finally makes the second reset run even when the first throws. The outer Catch
    ''' logs what reaches it instead of raising it into the calling stage's Finally block.
    ''' </summary>
    Private Sub ResetSessions()
        Try
            Try
                Me.ResetSession(tmpRdoSession1)
            Finally
                Me.ResetSession(tmpRdoSession2)
            End Try
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log( _
                Err(), ex.Message, "FTOutlookSynchronizer_ResetSessions()")
        End Try
    End Sub

    ''' <summary>
    ''' Logs off a logged-on session; then, in every case, releases the COM object and sets the
    ''' caller's field to Nothing through ByRef, which lets LogonSessions create a new session next
    ''' time. A logoff error is logged and replaced with a generic exception saying it was already
    ''' logged.
    ''' </summary>
    Private Sub ResetSession(ByRef Session As RDOSession)
        Dim a As Integer
        Try
            If Session IsNot Nothing Then
                a = 100
                If Session.LoggedOn Then
                    a = 110
                    Session.Logoff()
                End If
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log( _
                Err(), ex.Message, "FTOutlookSynchronizer_ResetSession()")
            Throw New Exception("Error have been already logged in FTOutlookSynchronizer_ResetSession()")
        Finally
            FTMainVariables.ReleaseComObject(Session)
            Session = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub




    ''' <summary>
    ''' Mirrors a folder's hierarchy into the default store of one session: Chose = 1 builds it in
    ''' tmpRdoSession2 from tmpRdoSession1, any other value the reverse. Names from GetFolderNames
    ''' are walked level by level; a missing level is created with the folder type of the matching
    ''' source folder and marked default when its source's entry ID is a key in DefaultFolders.
    ''' tmpFolder2 is ByRef and ends as the deepest folder reached.
    ''' </summary>
    Private Sub AddFolder(ByRef RdoFolder As Redemption.RDOFolder2, _
                          ByVal FolderPath As String, ByVal EntryID As String, _
                          ByVal MessageType As Long, ByRef tmpFolder2 As RDOFolder, _
                          ByVal Chose As Short, ByRef DefaultFolders As Collection)

        Dim tmpFolder, tmpFolder1 As RDOFolder
        tmpFolder = Nothing
        tmpFolder1 = Nothing
        Dim FolderPathParts() As String
        Dim FolderNames As String()
        Dim index As Integer
        Dim a As Integer

        Try
            a = 100
            ' Drops the first two characters of the path, for example \\Store\Inbox\Sub becomes
            ' Store\Inbox\Sub, so part 0 is the store name and part 1 the first folder.
            FolderPath = FolderPath.Remove(0, 2)
            a = 110
            FolderPathParts = FolderPath.Split(CChar("\"))
            a = 115
            FolderNames = CType(Me.GetFolderNames(RdoFolder), String())

            a = 120
            ' FolderPath grows by one part per level in the loop, for example Inbox and then
            ' Inbox\Sub, so it names the source folder at the current level.
            FolderPath = FolderPathParts(1)

            Try
                ' A failed lookup leaves tmpFolder Nothing, which selects creation of the first
                ' level below.
                If Chose = 1 Then
                    a = 122
                    tmpFolder = CType(tmpRdoSession2.Stores.DefaultStore.IPMRootFolder.Folders.Item(FolderNames(0)), RDOFolder)
                Else
                    a = 124
                    tmpFolder = CType(tmpRdoSession1.Stores.DefaultStore.IPMRootFolder.Folders.Item(FolderNames(0)), RDOFolder)
                End If
            Catch
            End Try


            If tmpFolder Is Nothing Then
                If Chose = 1 Then
                    tmpFolder1 = CType(tmpRdoSession1.Stores.DefaultStore.IPMRootFolder.Folders.Item(FolderNames(0)), RDOFolder)
                    a = 140
                    tmpFolder = CType(tmpRdoSession2.Stores.DefaultStore.IPMRootFolder.Folders.Add(FolderNames(0), FTMainVariables.ItemTypeToFolderType(tmpFolder1.DefaultItemType)), RDOFolder)
                Else
                    tmpFolder1 = CType(tmpRdoSession2.Stores.DefaultStore.IPMRootFolder.Folders.Item(FolderNames(0)), RDOFolder)
                    a = 150
                    tmpFolder = CType(tmpRdoSession1.Stores.DefaultStore.IPMRootFolder.Folders.Add(FolderNames(0), FTMainVariables.ItemTypeToFolderType(tmpFolder1.DefaultItemType)), RDOFolder)
                End If
                ' DefaultFolders is keyed by entry ID (see CreateDefaulFolderCollection), so
                ' Contains tests whether the source is a default folder. SetAsDefaultFolder is
                ' called late-bound through CObj, and its errors are ignored.
                If DefaultFolders.Contains(tmpFolder1.EntryID) Then
                    Try
                        CObj(tmpFolder).SetAsDefaultFolder(tmpFolder1.DefaultItemType)
                    Catch
                    End Try
                End If
            Else
                a = 160
                ' When the first level already exists, the walk continues from the folder the
                ' caller passed in tmpFolder2.
                tmpFolder = tmpFolder2
            End If

            If FolderNames.Length > 1 Then
                a = 170
                ' index runs from 1 to Length while FolderNames(index - 1) is the level being
                ' ensured. FolderNames(index) is looked up only while index < Length, so the last
                ' level has no lookahead.
                For index = 1 To FolderNames.Length

                    a = 210
                    ' Nothing here means the current level was not found. It is created under
                    ' tmpFolder2 and typed after the source folder at the accumulated FolderPath.
                    If tmpFolder Is Nothing Then
                        If Chose = 1 Then
                            tmpFolder1 = tmpRdoSession1.GetFolderFromPath(FolderPath)
                            a = 220
                            tmpFolder = CType(tmpFolder2.Folders.Add(FolderNames(index - 1), _
                                                                     FTMainVariables.ItemTypeToFolderType(tmpFolder1.DefaultItemType)), RDOFolder)
                        Else
                            tmpFolder1 = tmpRdoSession2.GetFolderFromPath(FolderPath)
                            tmpFolder = CType(tmpFolder2.Folders.Add(FolderNames(index - 1), _
                                                                     FTMainVariables.ItemTypeToFolderType(tmpFolder1.DefaultItemType)), RDOFolder)
                        End If
                        If DefaultFolders.Contains(tmpFolder1.EntryID) Then
                            Try
                                CObj(tmpFolder).SetAsDefaultFolder(tmpFolder1.DefaultItemType)
                            Catch
                            End Try
                        End If
                    End If


                    a = 230
                    tmpFolder2 = tmpFolder

                    a = 240
                    If index < FolderNames.Length Then
                        Try
                            tmpFolder = CType(tmpFolder2.Folders.Item(FolderNames(index)), RDOFolder)
                        Catch
                        End Try

                        a = 250
                        FolderPath = FolderPath & "\" & FolderPathParts(index + 1)
                    End If
                Next
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log( _
                Err(), ex.Message, "FTOutlookSynchronizer_AddFolder()")
        Finally
            FTMainVariables.ReleaseComObject(tmpFolder1)
            tmpFolder = Nothing
            tmpFolder1 = Nothing
            FolderNames = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder's own name and its ancestors' names, ordered from the outermost kept
    ''' ancestor down to the folder, as an Object that the caller casts to String(). Example: Sub
    ''' under Inbox under a top folder collects Sub, Inbox, top; the last one collected is dropped
    ''' and the rest are written backwards, giving {Inbox, Sub}. An error before the array is sized
    ''' leaves a single empty name.
    ''' </summary>
    Private Function GetFolderNames(ByRef RdoFolder As Redemption.RDOFolder2)
        Dim NameCollection As New Collection
        Dim FolderNames() As String = New String() {String.Empty}
        Dim ParentFolder As Redemption.RDOFolder2 = RdoFolder.Parent
        Dim index As Long
        Dim a As Integer
        Try
            a = 100
            NameCollection.Add(RdoFolder.Name)
            a = 110
            While ParentFolder IsNot Nothing
                a = 120
                ' Ancestors without a name are skipped, and a Parent call that throws ends the
                ' walk as if the top was reached.
                If ParentFolder.Name IsNot Nothing Then
                    a = 130
                    NameCollection.Add(ParentFolder.Name)
                End If
                Try
                    ParentFolder = CType(ParentFolder.Parent, RDOFolder2)
                Catch
                    ParentFolder = Nothing
                End Try
            End While

            a = 140
            ' The topmost entry is removed only when there is more than one, so a folder with no
            ' named ancestors still yields its own name.
            If NameCollection.Count > 1 Then
                NameCollection.Remove(NameCollection.Count)
            End If

            a = 150
            ReDim FolderNames(NameCollection.Count - 1)

            a = 160
            index = FolderNames.Length - 1

            a = 170
            For Each Folder As String In NameCollection
                a = 180
                If index < 0 Then
                    Exit For
                Else
                    a = 190
                    FolderNames(index) = Folder
                    a = 200
                    index -= 1
                End If
            Next

        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(
                Err(), ex.Message, "FTOutlookSynchronizer_getFolderNames()")
        Finally
            FTMainVariables.ReleaseComObject(ParentFolder)
            ParentFolder = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
        Return FolderNames
    End Function

    ''' <summary>
    ''' Builds a Collection keyed by entry ID whose items are kind codes for each default folder
    ''' found in either store: 3 Deleted Items, 4 Drafts, 5 Inbox, 6 Junk, 7 Outbox, 8 Sent Items,
    ''' with the same code for both stores. A folder a store lacks, or a duplicate key, throws
    ''' inside its own Try and is skipped. A cancel between lookups returns an empty collection
    ''' instead.
    ''' </summary>
    Private Function CreateDefaulFolderCollection(ByRef rdoStore1 As RDOStore, ByRef rdoStore2 As RDOStore) As Collection
        Dim tmpRdoCollection As New Collection
        Dim tmpRdoFolder As RDOFolder = Nothing

        Try

#Region "Get DeletedItems"

            Try
                tmpRdoFolder = rdoStore1.GetDefaultFolder(rdoDefaultFolders.olFolderDeletedItems)
                ' Kept for the Apply call of the ApplyChanges stage; RightDeletedItemsID is filled
                ' the same way from the second store.
                Me.LeftDeletedItemsID = tmpRdoFolder.EntryID
                tmpRdoCollection.Add(3, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

            Try
                tmpRdoFolder = rdoStore2.GetDefaultFolder(rdoDefaultFolders.olFolderDeletedItems)
                Me.RightDeletedItemsID = tmpRdoFolder.EntryID
                tmpRdoCollection.Add(3, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

#End Region 'Get DeletedItems

#Region "Get Drafts"


            Try
                tmpRdoFolder = rdoStore1.GetDefaultFolder(rdoDefaultFolders.olFolderDrafts)
                tmpRdoCollection.Add(4, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

            Try
                tmpRdoFolder = rdoStore2.GetDefaultFolder(rdoDefaultFolders.olFolderDrafts)
                tmpRdoCollection.Add(4, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If


#End Region 'Get Drafts

#Region "Get Inbox"


            Try
                tmpRdoFolder = rdoStore1.GetDefaultFolder(rdoDefaultFolders.olFolderInbox)
                tmpRdoCollection.Add(5, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

            Try
                tmpRdoFolder = rdoStore2.GetDefaultFolder(rdoDefaultFolders.olFolderInbox)
                tmpRdoCollection.Add(5, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If


#End Region 'Get Inbox

#Region "Get Junk"


            Try
                tmpRdoFolder = rdoStore1.GetDefaultFolder(rdoDefaultFolders.olFolderJunk)
                tmpRdoCollection.Add(6, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

            Try
                tmpRdoFolder = rdoStore2.GetDefaultFolder(rdoDefaultFolders.olFolderJunk)
                tmpRdoCollection.Add(6, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If


#End Region 'Get Junk

#Region "Get OutBox"


            Try
                tmpRdoFolder = rdoStore1.GetDefaultFolder(rdoDefaultFolders.olFolderOutbox)
                tmpRdoCollection.Add(7, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

            Try
                tmpRdoFolder = rdoStore2.GetDefaultFolder(rdoDefaultFolders.olFolderOutbox)
                tmpRdoCollection.Add(7, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If


#End Region 'Get OutBox

#Region "Get Sent Items"

            Try
                tmpRdoFolder = rdoStore1.GetDefaultFolder(rdoDefaultFolders.olFolderSentMail)
                tmpRdoCollection.Add(8, tmpRdoFolder.EntryID)
            Catch
            End Try

            If Me.CancellationPending Then
                Return New Collection
            End If

            Try
                tmpRdoFolder = rdoStore2.GetDefaultFolder(rdoDefaultFolders.olFolderSentMail)
                tmpRdoCollection.Add(8, tmpRdoFolder.EntryID)
            Catch
            End Try

#End Region 'Get Sent Items

        Catch
        Finally
            FTMainVariables.ReleaseComObject(tmpRdoFolder)
            tmpRdoFolder = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        Return tmpRdoCollection
    End Function

#End Region 'Background Worker Class

#Region "Event Handlers"

    ''' <summary>
    ''' Relays FTMainSync progress through this worker's ReportProgress, which raises
    ''' ProgressChanged on the context that called RunWorkerAsync.
    ''' </summary>
    Private Sub Synchronizer_ProgressChanged(ByVal Value As Integer, ByVal UserState As Object) Handles Synchronizer.ProgressChanged
        ReportProgress(Value, UserState)
    End Sub

    ''' <summary>
    ''' Same relay for FTChangesApplier during the ApplyChanges stage.
    ''' </summary>
    Private Sub AppChanges_ProgressChanged(ByVal Value As Integer, ByVal UserState As Object) Handles AppChanges.ProgressChanged
        ReportProgress(Value, UserState)
    End Sub

#End Region 'Event Handlers

End Class

#End Region 'FTOutlookSyncronizer Class
