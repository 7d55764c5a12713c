' Shared state and helpers for the synchronization: the error logger, a logging object, the SQLite
' connection and the collections of new, modified and deleted items for each side.
' GetFoundItemsCount sums those collections, so all of them must exist before it reports anything.
' The other helpers check files and registry values, pick the filter settings for an item type,
' and test categories and dates against those settings. They also write trace lines and release
' COM objects, and most of them log through ErrLog only when it is set.
Option Strict Off
Option Explicit On

#Region "Namespaces"

Imports System.Drawing
Imports System.IO

Imports Sync2PST.Synchronization

#End Region

Module FTMainVariables
    
#Region "Public Constants"
    Public Const MAPI_E_NOT_FOUND As Integer = -2147221233
    Public Const MAPI_E_NOT_ENOUGH_DISK As Integer = -2147221235 'Not enough disk space
#End Region

#Region "private variabels"
    ''' <summary>
    ''' With Option Strict Off, the integer -1 is converted to the string "-1" at initialization.
    ''' </summary>
    Public OutlookVersion As String = -1
    Public oLib4Team As JaldaRel.Licensing.Wrapper.CLib4Team
#End Region

#Region "Public Variables"
    Public ErrLog As FTErrLogger
    Public NewItemsLeftCollection As Collection
    Public NewItemsRightCollection As Collection
    Public ModifiedItemsLeftCollection As Collection
    Public ModifiedItemsRightCollection As Collection
    Public NewPairsCollection As Collection
    Public DeletesLeftCollection As Collection
    Public DeletesRightCollection As Collection
    Public tmpRdoStoreID1 As String
    Public tmpRdoStoreID2 As String
    Public PSTNames As String
    Public DefaultPSTStorePath As String
    Public ActivationState As Integer
    Public SQLConnection As System.Data.SQLite.SQLiteConnection
#End Region

#Region "public Functions"
    ''' <summary>
    ''' Maps item type codes 0 through 5 to fixed numbers, so type 3 gives 13. Any other code,
    ''' negative or above 5, gives 0.
    ''' </summary>
    Public Function ItemTypeToFolderType(ByVal ItemType As Long) As Long
        If ItemType = 0 Then
            Return 6
        ElseIf ItemType = 1 Then
            Return 9
        ElseIf ItemType = 2 Then
            Return 10
        ElseIf ItemType = 3 Then
            Return 13
        ElseIf ItemType = 4 Then
            Return 11
        ElseIf ItemType = 5 Then
            Return 12
        Else
            Return 0
        End If
    End Function

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Public Function FileExists(ByVal fName As String) As Boolean
        ' A trailing backslash is rejected because Dir on a path ending in a separator lists that
        ' directory's contents. Dir also accepts wildcards, so a matching pattern returns True.
        If fName = "" Or Right(fName, 1) = "\" Then
            FileExists = False
        Else
            FileExists = Dir(fName) <> ""
        End If
    End Function

    Public Function GetFoundItemsCount() As Long
        ' Returns 0 when any of the six collections is Nothing, even if the others hold items.
        ' NewPairsCollection is not part of the count.
        If DeletesLeftCollection Is Nothing Or DeletesRightCollection Is Nothing Or ModifiedItemsLeftCollection Is Nothing Or ModifiedItemsRightCollection Is Nothing Or NewItemsLeftCollection Is Nothing Or NewItemsRightCollection Is Nothing Then
            Return 0
        End If
        Return DeletesLeftCollection.Count + DeletesRightCollection.Count + ModifiedItemsLeftCollection.Count + ModifiedItemsRightCollection.Count + NewItemsLeftCollection.Count + NewItemsRightCollection.Count
    End Function

    ''' <summary>
    ''' Returns True only when the file can be opened for reading. ExceptionMessage is set only on
    ''' failure and is left unchanged when FilePath is empty or Nothing.
    ''' </summary>
    Public Function CheckFile(ByVal FilePath As String, ByRef ExceptionMessage As String) As Boolean
        Try
            If String.IsNullOrEmpty(FilePath) Then
                Return False
            End If
            ' UNC paths first get a network connection so the open below can reach the share. A
            ' one-character path makes Substring throw, and the Catch then returns False with that
            ' message.
            If FilePath.Substring(0, 2) = "\\" Then
                Dim NetworkConnection As New FTNetworkConnection()
                NetworkConnection.ConnectNetwork(FilePath)
            End If
            Dim Info As New FileInfo(FilePath)
            ' FileShare.ReadWrite lets the open succeed while another process has the file open
            ' for writing. The stream is closed at once, so only openability is tested.
            Dim Stream As FileStream = Info.Open(FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            If Not Stream Is Nothing Then
                Stream.Close()
            End If
            Return True
        Catch ex As Exception
            ExceptionMessage = ex.Message
            Return False
        End Try
    End Function

    Public Function ReadRegistryValue(ByVal Key As Short, ByVal sKey As String, ByVal sKeyName As String, ByRef oNameValue As Object) As Boolean
        Try
            ' Only HKEY_CURRENT_USER is matched explicitly, and every other Key value reads from
            ' HKEY_LOCAL_MACHINE.
            Select Case Key
                Case RegKeys.HKEY_CURRENT_USER
                    oNameValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & sKey, sKeyName, Nothing)
                Case Else 'HKEY_LOCAL_MACHINE
                    oNameValue = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & sKey, sKeyName, Nothing)
            End Select

            ' The result stays False when the key or value is missing, because GetValue then
            ' yields Nothing.
            If Not oNameValue Is Nothing Then ReadRegistryValue = True
        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ModuleMains.ReadRegistryValue()", "")
            ReadRegistryValue = False
        End Try
    End Function

    Public Function GetSettings(ByVal DefItemType As Integer) As Object
        Try
            ' An unknown item type, or any failure while fetching a settings object, returns the
            ' universal filter defaults.
            Select Case DefItemType
                Case FTItemType.Calendar 'Calendar
                    Return SettingsCalendarFilter.Default
                Case FTItemType.Contact 'Contact
                    Return SettingsContactFilter.Default
                Case FTItemType.Task 'Task
                    Return SettingsTaskFilter.Default
                Case FTItemType.Journal 'Journal
                    Return SettingsJournalFilter.Default
                Case FTItemType.Mail
                    Return SettingsEmailFilter.Default
                Case Else
                    Return SettingsUniversalFilter.Default
            End Select
        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ModuleMains_GetSettings()", "")
            Return SettingsUniversalFilter.Default
        End Try
    End Function

    ''' <summary>
    ''' Returns True at the first category that the settings contain. Contains is called late-bound,
    ''' so CategoriesSettings may be any object with that member. A Nothing array or a failing
    ''' Contains is logged and then replaced with a generic exception.
    ''' </summary>
    Public Function ExistCategory(ByRef Categories() As Object, ByVal CategoriesSettings As Object) As Boolean
        Dim Result As Boolean = False
        Dim Category As String = ""
        Try
            For Each Category In Categories
                If CategoriesSettings.Contains(Category) Then
                    Result = True
                    Exit For
                End If
            Next
            Return Result
        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ModuleMains_ExistCategory()", "")
            Throw New System.Exception("Error have been already logged in ModuleMains_ExistCategory()")
        End Try
    End Function

    ''' <summary>
    ''' For mail, calendar and journal items with SyncInLast set, the cutoff lies SyncWeeks times 7
    ''' days back. With SyncWeeks 2, an item dated 20 days ago is before the 14-day cutoff and gives
    ''' True. For tasks with SyncDoNotCompleted set, only a Status equal to ftTaskComplete gives
    ''' True.
    ''' </summary>
    Public Function CheckDateStatus(ByVal myDate As Date, ByRef Settings As Object, Optional ByVal Status As Long = -1) As Boolean
        Try
100:        With Settings
110:            If .DefaultItemType = FTItemType.Mail Or .DefaultItemType = FTItemType.Calendar Or .DefaultItemType = FTItemType.Journal Then 'Only calendar, journal and e-mail support "Do not sync objects older than"
120:                If .SyncInLast Then
130:                    If DateTime.Compare(myDate, Now.AddDays(-.SyncWeeks * 7)) < 0 Then Return True
                    End If
140:
                ElseIf .DefaultItemType = FTItemType.Task Then
150:                If .SyncDoNotCompleted Then
                        If Status = FTTaskState.ftTaskComplete Then
                            Return True
                        End If
                    End If
                End If
            End With

            Return False

        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ModuleMains_CheckDate()", "")
            Throw New System.Exception("Error have been already logged in ModuleMains_CheckDate()")
        End Try
    End Function

    ''' <summary>
    ''' Writes a sync trace line to the program's log, at debug level.
    ''' </summary>
    Public Sub WriteToLogIfNeed(ByVal Text As String, ByVal Level As LogEntriesEnum)
        If oLib4Team IsNot Nothing Then oLib4Team.LogMsg(Text, 0, "FTMainSync", JaldaRel.Licensing.Wrapper.ELogType.ltFiles, JaldaRel.Licensing.Wrapper.eLogLevel.DEBUG)
    End Sub

    ''' <summary>
    ''' Calls ReleaseComObject until the wrapper's count reaches zero and swallows any error. The
    ''' Finally then sets the caller's ByRef variable to Nothing, even if releasing threw.
    ''' </summary>
    Public Sub ReleaseComObject(ByRef Reference As Object)
        Try
            If Reference Is Nothing Then Return
            If System.Runtime.InteropServices.Marshal.IsComObject(Reference) Then
                While System.Runtime.InteropServices.Marshal.ReleaseComObject(Reference) > 0

                End While
            End If
        Catch
        Finally
            Reference = Nothing
        End Try
    End Sub

#End Region

End Module
