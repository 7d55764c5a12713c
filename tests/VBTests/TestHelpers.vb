Imports System.Threading
Imports Redemption

''' <summary>
''' Runs a test's steps on its own STA thread, as the program's window thread, with a fresh
''' settings and database folder, and makes stand-in PST files.
''' </summary>
Public Module TestHelpers

    Public Sub RunOnUiThread(ByVal Steps As Action)
        Dim Failure As Exception = Nothing
        Dim T As New Thread(Sub()
                                Try
                                    Steps()
                                Catch ex As Exception
                                    Failure = ex
                                End Try
                            End Sub)
        T.SetApartmentState(ApartmentState.STA)
        T.Start()
        T.Join()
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

End Module
