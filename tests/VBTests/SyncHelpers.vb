Imports System.ComponentModel
Imports System.Threading
Imports JaldaRel.Database
Imports Redemption
Imports Sync2PST

''' <summary>
''' Builds and reads the items of stand-in PST files, and runs a sync the way FormMain does.
''' </summary>
Public Module SyncHelpers

    ''' <summary>Named property sets, by the letter a property name starts with ("A:820D").</summary>
    Private ReadOnly PropertySets As New Dictionary(Of Char, String) From {
        {"A"c, "{00062002-0000-0000-C000-000000000046}"}, {"T"c, "{00062003-0000-0000-C000-000000000046}"},
        {"J"c, "{0006200A-0000-0000-C000-000000000046}"}, {"C"c, "{00062004-0000-0000-C000-000000000046}"}}

    Public Const Subject As Integer = &H37, Sensitivity As Integer = &H36, Flags As Integer = &HE07
    Public Const Keywords As String = "Keywords"

    ''' <summary>The tag of a property: an ID (&amp;H37), a lid ("A:820D") or Keywords, typed by the value.</summary>
    Private Function Tag(ByVal Folder As RDOFolder, ByVal Key As Object, ByVal Value As Object) As Integer
        Dim Type As Integer = If(TypeOf Value Is Date, &H40, If(TypeOf Value Is Integer, &H3, If(TypeOf Value Is String(), &H101F, &H1F)))
        If TypeOf Key Is Integer Then Return (CInt(Key) << 16) Or Type
        If Key = Keywords Then Return Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", Keywords) Or Type
        Return Folder.GetIDsFromNames(PropertySets(Key.Chars(0)), Convert.ToInt32(Key.Substring(2), 16)) Or Type
    End Function

    ''' <summary>Opens a PST file, runs Work on it and logs off.</summary>
    Public Function WithStore(Of T)(ByVal PstPath As String, ByVal Work As Func(Of RDOStore, T)) As T
        Dim Session As New RDOSession
        Try
            Return Work(Session.LogonPstStore(PstPath))
        Finally
            Session.Logoff()
        End Try
    End Function

    ''' <summary>A folder by its path below the top ("Inbox\Sub"); "" is the top folder.</summary>
    Public Function GetFolder(ByVal Store As RDOStore, ByVal FolderPath As String) As RDOFolder
        Dim Folder As RDOFolder = Store.IPMRootFolder
        For Each Name As String In FolderPath.Split({"\"c}, StringSplitOptions.RemoveEmptyEntries)
            Folder = Folder.Folders(Name)
        Next
        Return Folder
    End Function

    ''' <summary>
    ''' Adds an item of the folder's type with the given (property, value) pairs. Text is its subject
    ''' and body (a note's subject is its first line), and a contact's display name.
    ''' </summary>
    Public Sub AddItem(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String, ByVal ParamArray Props() As Object)
        WithStore(PstPath, Function(Store)
                               Dim Folder As RDOFolder = GetFolder(Store, FolderPath)
                               SetProps(Folder, Folder.Items.Add(Folder.DefaultMessageClass), {Subject, Text, &H1000, Text, &H3001, Text}.Concat(Props).ToArray())
                               Return 0
                           End Function)
    End Sub

    ''' <summary>Sets properties of the item with this subject and saves it, as a user's edit does.</summary>
    Public Sub EditItem(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String, ByVal ParamArray Props() As Object)
        Thread.Sleep(20)
        WithStore(PstPath, Function(Store)
                               Dim Folder As RDOFolder = GetFolder(Store, FolderPath)
                               SetProps(Folder, FindItem(Folder, Text), Props)
                               Return 0
                           End Function)
    End Sub

    Private Sub SetProps(ByVal Folder As RDOFolder, ByVal Item As RDOMail, ByVal Props() As Object)
        For i As Integer = 0 To Props.Length - 1 Step 2
            Item.Fields(Tag(Folder, Props(i), Props(i + 1))) = Props(i + 1)
        Next
        Item.Save()
    End Sub

    ''' <summary>Deletes the item with this subject: to Deleted Items, as Outlook's Delete does.</summary>
    Public Sub DeleteItem(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String)
        WithStore(PstPath, Function(Store)
                               FindItem(GetFolder(Store, FolderPath), Text).Delete(1)
                               Return 0
                           End Function)
    End Sub

    Private Function FindItem(ByVal Folder As RDOFolder, ByVal Text As String) As RDOMail
        Return Folder.Items.Cast(Of RDOMail).FirstOrDefault(Function(m) m.Subject = Text)
    End Function

    ''' <summary>The subjects of a folder's items, sorted.</summary>
    Public Function ItemSubjects(ByVal PstPath As String, ByVal FolderPath As String) As String()
        Return WithStore(PstPath, Function(Store) GetFolder(Store, FolderPath).Items.Cast(Of RDOMail).Select(Function(m) m.Subject).OrderBy(Function(s) s).ToArray())
    End Function

    ''' <summary>Properties of the item with this subject; arrays as text.</summary>
    Public Function ItemProps(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String, ByVal ParamArray Keys() As Object) As Object()
        Return WithStore(PstPath, Function(Store)
                                      Dim Folder As RDOFolder = GetFolder(Store, FolderPath)
                                      Dim Item As RDOMail = FindItem(Folder, Text)
                                      Return Keys.Select(Function(k)
                                                             Dim V As Object = Item.Fields(Tag(Folder, k, ""))
                                                             Return If(TypeOf V Is Object(), String.Join(",", CType(V, Object())), V)
                                                         End Function).ToArray()
                                  End Function)
    End Function

    Public Function ItemProp(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String, ByVal Key As Object) As Object
        Return ItemProps(PstPath, FolderPath, Text, Key)(0)
    End Function

    Public Function ItemID(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String) As String
        Return WithStore(PstPath, Function(Store) FindItem(GetFolder(Store, FolderPath), Text).EntryID)
    End Function

    Public Function FolderClass(ByVal PstPath As String, ByVal FolderPath As String) As String
        Return WithStore(PstPath, Function(Store) GetFolder(Store, FolderPath).DefaultMessageClass)
    End Function

    ''' <summary>A tree node's name in FormMain: the folder's EntryID.</summary>
    Public Function FolderID(ByVal PstPath As String, ByVal FolderPath As String) As String
        Return WithStore(PstPath, Function(Store) GetFolder(Store, FolderPath).EntryID)
    End Function

    Public Function StoreID(ByVal PstPath As String) As String
        Return WithStore(PstPath, Function(Store) Store.EntryID)
    End Function

    ''' <summary>The rows an SQL statement gives; Values are bound to @p0, @p1 and so on.</summary>
    Public Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As List(Of Object())
        Dim Rows As New List(Of Object())
        Using Cnn = FTDbProvider.GetSQLConnection()
            Cnn.Open()
            Using Cmd = Cnn.CreateCommand()
                Cmd.CommandText = Sql
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Using Reader = Cmd.ExecuteReader()
                    While Reader.Read()
                        Dim Row(Reader.FieldCount - 1) As Object
                        Reader.GetValues(Row)
                        Rows.Add(Row)
                    End While
                End Using
            End Using
        End Using
        Return Rows
    End Function

    ''' <summary>The tblSync row of the two stores, added on the first pairing (as DefinePSTSQL).</summary>
    Public Function SyncID(ByVal Left As String, ByVal Right As String) As Long
        Dim Rows = Query("SELECT ID FROM tblSync WHERE PstID1 = @p0 AND PstID2 = @p1", StoreID(Left), StoreID(Right))
        If Rows.Count > 0 Then Return CLng(Rows(0)(0))
        Return CLng(Query("INSERT INTO tblSync (PstID1, PstID2, SyncType, LastSyncTime) VALUES (@p0, @p1, 0, 0); SELECT last_insert_rowid();", StoreID(Left), StoreID(Right))(0)(0))
    End Function

    ''' <summary>Runs the synchronizer's passes on its own thread and returns how the last one ended.</summary>
    Public Class SyncRun
        Public Agent As New FTOutlookSyncronizer(0)
        Public Params As FTSyncParams
        Public Completed As RunWorkerCompletedEventArgs
        ''' <summary>Called for each progress report, on the worker's thread.</summary>
        Public OnProgress As Action(Of SyncRun)
        Public Applying As Boolean
        Private Done As New ManualResetEvent(False)

        Public Sub New()
            AddHandler Agent.RunWorkerCompleted, Sub(s, e)
                                                     Completed = e
                                                     Done.Set()
                                                 End Sub
            AddHandler Agent.ProgressChanged, Sub(s, e)
                                                  If OnProgress IsNot Nothing Then OnProgress(Me)
                                              End Sub
        End Sub

        Public Sub Pass(ByVal Argument As FTSyncParams)
            Done.Reset()
            Applying = Argument.SyncAction = FTSyncParams.FTSyncAction.ApplyChanges
            ' Reports run at once on the worker's thread, so a test acts at a known point.
            Dim Previous As SynchronizationContext = SynchronizationContext.Current
            SynchronizationContext.SetSynchronizationContext(New InlineContext)
            Agent.RunWorkerAsync(Argument)
            SynchronizationContext.SetSynchronizationContext(Previous)
            If Not Done.WaitOne(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException()
        End Sub
    End Class

    Private Class InlineContext : Inherits SynchronizationContext
        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            d(state)
        End Sub
    End Class

    ''' <summary>
    ''' A sync as FormMain starts it: the collections reset, the compare pass, then (when it asks
    ''' for it) the apply pass with ApplyAllChanges. Pairs are "left folder|right folder" paths
    ''' ("/" the top folder, empty a folder still missing on that side). BeforeApply runs between
    ''' the passes, as a user's edits while Found Changes is open.
    ''' </summary>
    Public Function Sync(ByVal Direction As Short, ByVal Left As String, ByVal Right As String, ByVal Pairs() As String, Optional ByVal Run As SyncRun = Nothing, Optional ByVal BeforeApply As Action = Nothing) As SyncRun
        Run = If(Run, New SyncRun)
        Dim FoldersToSync As New Collection
        For Each Pair As String In Pairs
            Dim Sides() As String = Pair.Split("|"c)
            Dim Key As String = SideID(Left, Sides(0)) & "%" & SideID(Right, Sides(1))
            FoldersToSync.Add(Key, Key)
        Next
        FTMainVariables.NewItemsLeftCollection = New Collection
        FTMainVariables.NewItemsRightCollection = New Collection
        FTMainVariables.ModifiedItemsLeftCollection = New Collection
        FTMainVariables.ModifiedItemsRightCollection = New Collection
        FTMainVariables.NewPairsCollection = New Collection
        FTMainVariables.DeletesLeftCollection = New Collection
        FTMainVariables.DeletesRightCollection = New Collection
        Run.Params = New FTSyncParams(Direction, FoldersToSync, Left, Right, SyncID(Left, Right), FTSyncParams.FTSyncAction.Synchronize)
        Run.Pass(Run.Params)
        If Run.Completed.Error Is Nothing AndAlso Not Run.Completed.Cancelled Then
            Assert.Equal(FTSyncParams.FTSyncAction.ApplyChanges, Run.Params.SyncAction)
            Run.Params.ApplyAllChanges = True
            If BeforeApply IsNot Nothing Then BeforeApply()
            Run.Pass(Run.Params)
        End If
        Return Run
    End Function

    Private Function SideID(ByVal PstPath As String, ByVal FolderPath As String) As String
        Return If(FolderPath = "", "", FolderID(PstPath, FolderPath.TrimStart("/"c)))
    End Function

    ''' <summary>Two new PST files with these folders, a fresh database (as FormMain's Initialize) and default settings.</summary>
    Public Function NewPair(ByVal LeftFolders() As String, ByVal RightFolders() As String) As String()
        Dim Folder As String = TempFolder()
        FTDbProvider.InitDB(Path.Combine(Folder, "sync.db"))
        FTMainVariables.SQLConnection = FTDbProvider.GetSQLConnection()
        For Each Settings As Configuration.ApplicationSettingsBase In {SettingsFormSettings.Default, SettingsEmailFilter.Default, SettingsCalendarFilter.Default, SettingsContactFilter.Default, SettingsTaskFilter.Default, SettingsJournalFilter.Default}
            For Each Prop As Configuration.SettingsProperty In Settings.Properties
                Settings(Prop.Name) = New Configuration.SettingsPropertyValue(Prop).PropertyValue
            Next
        Next
        Return {MakePst(Path.Combine(Folder, "left.pst"), LeftFolders), MakePst(Path.Combine(Folder, "right.pst"), RightFolders)}
    End Function

End Module
