' Runs folder-pair synchronizations one after another on a BackgroundWorker, fed from a locked
' queue. AddToIndex enqueues a job and starts the worker when it is idle. The worker loop passes
' each job to FTMainSync.Sync until the queue is empty and WaitForFinish has set FinishedAdding.
' WaitForFinish then pumps messages until the completed handler marks the run finished, and it
' rethrows any stored exception. Setting CancellationPending stops the loop after the current job.
Imports System.ComponentModel
Imports System.Threading
Imports Redemption
Imports JaldaRel.Helpers.LanguageHelper

Namespace Synchronization
Public Class IndexingWorker

    Private WithEvents worker As BackgroundWorker
    Private WithEvents m_synchronizer As FTMainSync

    'Queue
    Private queue As Queue(Of IndexingItem)

    Public Event indexingWorkerCompleted(ByVal exception As Exception)

    'Exception just in case
    Public resultException As Exception

    Private _CancellationPending As Boolean
    'Thread sync
    Private _FinishedAdding As Boolean
    ''' <summary>
    ''' True means no indexing run is active. IsRunning returns the opposite.
    ''' </summary>
    Private _WorkerCompletedIndexing As Boolean = True

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return Not WorkerCompletedIndexing
        End Get
    End Property

    'Constructor
    Sub New(ByRef Synchronizer As FTMainSync)
        queue = New Queue(Of IndexingItem)()
        worker = New BackgroundWorker()
        worker.WorkerSupportsCancellation = True
        m_synchronizer = Synchronizer
    End Sub
    Public Property CancellationPending() As Boolean
        Get
            Return _CancellationPending
        End Get
        Set(ByVal value As Boolean)
            _CancellationPending = value
            ' Also copied to the synchronizer's own flag, while the loop below checks it only
            ' between items.
            m_synchronizer.CancellationPending = value
        End Set
    End Property

    Private Property FinishedAdding() As Boolean
        Get
            Return _FinishedAdding
        End Get
        Set(ByVal value As Boolean)
            _FinishedAdding = value
        End Set
    End Property

    Private Property WorkerCompletedIndexing() As Boolean
        Get
            Return _WorkerCompletedIndexing
        End Get
        Set(ByVal value As Boolean)
            _WorkerCompletedIndexing = value
        End Set
    End Property

    ''' <summary>
    ''' Items added while a run is active are picked up by the running loop. Run starts a new run
    ''' only when idle, and that run goes on until the next WaitForFinish.
    ''' </summary>
    Public Sub AddToIndex(ByVal SyncDirection As Integer, ByRef LeftFolder As RDOFolder, ByRef RightFolder As RDOFolder, _
                          ByVal syncID As Integer, ByRef Categories As Collection)
        'Enqueue
        SyncLock queue
            queue.Enqueue(New IndexingItem(SyncDirection, LeftFolder, RightFolder, syncID, Categories))
        End SyncLock
        'Start the thread!
        Run()
    End Sub

    Private Sub worker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles worker.DoWork
        Try
            ' With FinishedAdding still False the loop keeps turning on an empty queue, polling
            ' without a pause, so items added later join the same run.
            While queue.Count > 0 Or Not FinishedAdding
                ' Default item is empty
                Dim item As New Nullable(Of IndexingItem)()
                SyncLock queue
                    If queue.Count > 0 Then
                        Try
                            item = queue.Dequeue
                        Catch ex As Exception
                            '.net is to much cool and have problem with locking..
                        End Try
                    End If
                End SyncLock


                If item.HasValue Then
                    ' Call method
                    m_synchronizer.Sync(item.Value._syncDirection, item.Value._leftFolder, item.Value._rightFolder, item.Value._syncId, _
                                      item.Value.Categories)
                End If
                'Re-reuest to cancel, break the loop
                If CancellationPending Then
                    e.Cancel = True
                    Exit While
                End If
            End While
        Catch ex As FTOutOfDiskSpaceException
            Throw New System.Exception(ex.Message)
        Catch ex As Exception
            Throw New System.Exception(String.Format(GetString("Errors", "IndexingCriticalFailure"), ex.Message))
        End Try
    End Sub

    Private Sub Run()
        ' A run starts only when none is active, work is queued, no cancellation is pending and
        ' the worker is not busy. The flags are set before RunWorkerAsync so a later AddToIndex
        ' sees the run as active. If starting throws, the run is marked finished again.
        If WorkerCompletedIndexing AndAlso queue.Count > 0 And Not CancellationPending And Not worker.IsBusy Then
            Try
                WorkerCompletedIndexing = False
                FinishedAdding = False
                ' Cleared so that an exception from an earlier run is not rethrown by the next
                ' WaitForFinish.
                resultException = Nothing
                worker.RunWorkerAsync()
            Catch ex As Exception
                WorkerCompletedIndexing = True
            End Try
        End If
    End Sub

    Public Sub WaitForFinish()
        FinishedAdding = True

        ' BackgroundWorker raises RunWorkerCompleted through the synchronization context of the
        ' thread that started it. DoEvents lets that thread process the callback, and without it a
        ' wait on the UI thread could not end.
        While Not WorkerCompletedIndexing
            Thread.Sleep(500)
            Application.DoEvents()
        End While
        If Not resultException Is Nothing Then
            Throw resultException
        End If
    End Sub

    Private Sub worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles worker.RunWorkerCompleted
        'Completed event
        If Not e.Error Is Nothing Then
            resultException = e.Error
        ElseIf (e.Cancelled) Then
            'ignore cancel for now
        End If
        ' A cancelled run ends like a normal one, and only an error is kept for WaitForFinish.
        WorkerCompletedIndexing = True
    End Sub

End Class
''' <summary>
''' One queued job holding the arguments for a single Sync call. The fields are ReadOnly, so a
''' queued item cannot be reassigned.
''' </summary>
Public Structure IndexingItem
    Public ReadOnly _syncDirection As Integer
    Public ReadOnly _leftFolder As RDOFolder
    Public ReadOnly _rightFolder As RDOFolder
    Public ReadOnly _syncId As Integer
    Public ReadOnly Categories As Collection
    Public Sub New(ByVal SyncDirection As Integer, ByRef LeftFolder As RDOFolder, ByRef RightFolder As RDOFolder, ByVal syncID As Integer, _
        ByVal Categories As Collection)
        _syncDirection = SyncDirection
        _leftFolder = LeftFolder
        _rightFolder = RightFolder
        _syncId = syncID
        Me.Categories = Categories
    End Sub
End Structure
End Namespace
