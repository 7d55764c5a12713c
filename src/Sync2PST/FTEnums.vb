''' <summary>
''' Direction of a sync run, as the buttons pass it: 1 copies left to right, 2 right to left.
''' </summary>
Public Enum FTSyncDirection
    LeftToRight = 1
    RightToLeft = 2
End Enum

''' <summary>
''' EqualsItems result for a row that is new on one side only; the same numbers as FTSyncDirection.
''' </summary>
Public Enum FTMergeResult
    LeftToRight = 1
    RightToLeft = 2
End Enum

Public Enum LogEntriesEnum
    fDebug = 0
End Enum

''' <summary>
''' Item types, in the numbering of the folders' DefaultItemType.
''' </summary>
Public Enum FTItemType
    Mail = 0
    Calendar = 1
    Contact = 2
    Task = 3
    Journal = 4
End Enum

Public Enum FTTaskState
    ftTaskComplete = 2
End Enum

''' <summary>
''' Values passed to FTTrayIcon.SetIcon.
''' </summary>
Public Enum TrayIconState
    EMPTY_MODE = 0
    APPLY_CHANGES_MODE = 1
    SYNC_ERROR_MODE = 2
End Enum

''' <summary>
''' The still icons of FTTrayIcon.GetSyncIcon; 3 to 14 are the animation frames.
''' </summary>
Public Enum FTTrayDirection
    ftNone = 0
    ftUnreadMail = 1
    Failed = 2
End Enum

''' <summary>
''' The licence state that the licensing wrapper reports once the trial is over.
''' </summary>
Public Enum ActivationStateEnum
    TrialEnd = 2
End Enum

''' <summary>
''' The hive FTMainVariables.ReadRegistryValue reads: 1 is HKEY_CURRENT_USER (any other value
''' reads HKEY_LOCAL_MACHINE).
''' </summary>
Public Enum RegKeys
    HKEY_CURRENT_USER = 1
End Enum
