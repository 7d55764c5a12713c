Imports System.Threading
Imports Redemption

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's steps on the window thread, and makes and reads
''' stand-in PST files.
''' </summary>
Public Module TestHelpers

    Private Invoker As Control

    ''' <summary>
    ''' Runs the steps on the one window thread of the test run, as the program has one.
    ''' </summary>
    Public Sub RunOnUiThread(ByVal Steps As Action)
        If Invoker Is Nothing Then
            Dim Ready As New ManualResetEvent(False)
            Dim UiThread As New Thread(Sub()
                                           Invoker = New Control
                                           Invoker.CreateControl()
                                           Ready.Set()
                                           Application.Run()
                                       End Sub)
            UiThread.IsBackground = True
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
            Ready.WaitOne()
        End If
        Dim Failure As Exception = Nothing
        Invoker.Invoke(New MethodInvoker(Sub()
                                             Try
                                                 Steps()
                                             Catch ex As Exception
                                                 Failure = ex
                                             End Try
                                         End Sub))
        If DialogFailure IsNot Nothing Then Failure = DialogFailure
        DialogFailure = Nothing
        If Failure IsNot Nothing Then Throw New Exception(Failure.ToString(), Failure)
    End Sub

    ''' <summary>Pumps the window messages until Condition holds; fails after a minute.</summary>
    Public Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Until As Date = Now.AddMinutes(1)
        While Not Condition()
            If Now > Until Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Public Function TempFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "Sync2PSTTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>Makes a PST file holding the named top folders (name or name|container class).</summary>
    Public Function MakePst(ByVal FilePath As String, ByVal ParamArray Folders() As String) As String
        Dim Session As New RDOSession
        Dim Store As RDOStore = Session.LogonPstStore(FilePath, TxStoreKind.skPstUnicode, IO.Path.GetFileNameWithoutExtension(FilePath))
        For Each Folder As String In Folders
            Dim Parts() As String = Folder.Split("|"c)
            Store.IPMRootFolder.Folders.Add(Parts(0), If(Parts.Length > 1, Parts(1), "IPF.Note"))
        Next
        Session.Logoff()
        Return FilePath
    End Function

    Public Function ChildNames(ByVal Node As TreeNode) As String()
        Return Node.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>Shows the main window on the PST files of the settings, as a start does.</summary>
    Public Function ShowMain(ByVal Left As String, ByVal Right As String) As Sync2PST.FormMain
        ' A new process starts with no store open.
        Sync2PST.FTMainVariables.tmpRdoStoreID1 = ""
        Sync2PST.FTMainVariables.tmpRdoStoreID2 = ""
        JaldaRel.StoreAccess.FTStoreProvider.Reset()
        Sync2PST.FTMainSettings.Default.PST1Path = Left
        Sync2PST.FTMainSettings.Default.PST2Path = Right
        Dim Main As Sync2PST.FormMain = Sync2PST.My.MyProject.Forms.FormMain
        Main.Show()
        Return Main
    End Function

    ''' <summary>Runs the steps on the main window shown on these PST files, then closes it.</summary>
    Public Sub WithMain(ByVal Left As String, ByVal Right As String, ByVal Steps As Action(Of Sync2PST.FormMain))
        RunOnUiThread(Sub()
                          Dim Main As Sync2PST.FormMain = ShowMain(Left, Right)
                          Try
                              Steps(Main)
                          Finally
                              Main.Dispose()
                          End Try
                      End Sub)
    End Sub

    ''' <summary>Runs a sync command and waits until all its passes are done.</summary>
    Public Sub SyncBy(ByVal Main As Sync2PST.FormMain, ByVal Command As Action)
        Command()
        WaitFor(Function() CInt(Main.ButtonStopSync.Tag) = 0)
    End Sub

End Module

''' <summary>
''' Answers the program's dialogs and message boxes as a user would.
''' </summary>
Public Module DialogHelpers

    ''' <summary>What went wrong while a dialog was answered; RunOnUiThread reports it.</summary>
    Public DialogFailure As Exception

    ''' <summary>Acts on the next modal window that opens on this thread, once Ready says it is.</summary>
    Public Sub WhenDialogShows(ByVal Act As Action(Of Form), Optional ByVal Ready As Func(Of Form, Boolean) = Nothing)
        Dim Known As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim Poll As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Poll.Tick, Sub()
                                  Dim Dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not Known.Contains(f))
                                  If Dialog Is Nothing OrElse (Ready IsNot Nothing AndAlso Not Ready(Dialog)) Then Exit Sub
                                  Poll.Stop()
                                  Try
                                      Act(Dialog)
                                  Catch ex As Exception
                                      DialogFailure = ex
                                      Dialog.Close()
                                  End Try
                              End Sub
        Poll.Start()
    End Sub

    Public Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Public Sub ClickButton(ByVal Dialog As Form, ByVal Text As String)
        AllControls(Dialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Text).PerformClick()
    End Sub

    ''' <summary>Answers the next message box with the button of that text; Seen gets its texts.</summary>
    Public Sub Answer(ByVal ButtonText As String, Optional ByVal Seen As List(Of String) = Nothing)
        WhenDialogShows(Sub(d)
                            ' A message box draws its text itself and keeps it in a field.
                            Dim Text As Reflection.FieldInfo = d.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            If Seen IsNot Nothing Then Seen.Add(If(Text Is Nothing, "", CStr(Text.GetValue(d)) & " ") & d.Text)
                            ClickButton(d, ButtonText)
                        End Sub)
    End Sub

    ''' <summary>Picks a file in the next file dialog; AlsoThen prepares for what the pick opens.</summary>
    Public Sub ChooseFile(ByVal FilePath As String, Optional ByVal AlsoThen As Action = Nothing)
        WhenDialogShows(Sub(d)
                            If AlsoThen IsNot Nothing Then AlsoThen()
                            AllControls(d).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FilePath
                            ClickButton(d, "Open")
                        End Sub)
    End Sub

    ''' <summary>Raises a control's event the way a mouse click on it does.</summary>
    Public Sub Raise(ByVal Target As Control, ByVal OnEvent As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod(OnEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, {Args})
    End Sub

End Module
