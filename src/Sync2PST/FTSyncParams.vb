''' <summary>
''' Carries the parameters of one synchronization run: the action, the direction, the folders to
''' sync, the left and right PST paths and an ID. The constructor sets those, while SyncTime,
''' DefaulFolderCollection and ApplyAllChanges keep their default values until assigned.
''' </summary>
Public Class FTSyncParams
    Public Enum FTSyncAction
        Synchronize
        ApplyChanges
        FinishSync
    End Enum
    Public Property SyncAction As FTSyncAction
    Public Property SyncDirection As Short
    Public Property SyncTime As Date
    Public Property DefaulFolderCollection As Collection
    Public Property FoldersToSync As Collection
    Public Property PstPathLeft As String
    Public Property PstPathRight As String
    Public Property SyncID As Long
    Public Property ApplyAllChanges As Boolean
    ''' <summary>
    ''' FoldersToSync stores the caller's Collection object itself, so later changes to it show
    ''' here.
    ''' </summary>
    Public Sub New(SyncDirection As Short, ByRef FoldersToSync As Collection, PstPathLeft As String, PstPathRight As String, SyncID As Long, SynAction As FTSyncAction)
        Me.SyncDirection = SyncDirection
        Me.FoldersToSync = FoldersToSync
        Me.PstPathLeft = PstPathLeft
        Me.PstPathRight = PstPathRight
        Me.SyncID = SyncID
        Me.SyncAction = SynAction
    End Sub
End Class
