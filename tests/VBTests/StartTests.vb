Imports JaldaRel.Database
Imports JaldaRel.Helpers
Imports Redemption
Imports Sync2PST

''' <summary>
''' The program starts: FormMain's Load, the language file and the PST logon.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FormMainLoadsTextsAndBothPstTrees()
        Dim Folder As String = TempFolder()
        ' The two files differ so each tree can be checked against its own folders.
        Dim Left As String = MakePst(Path.Combine(Folder, "left.pst"), "Inbox", "Calendar|IPF.Appointment")
        Dim Right As String = MakePst(Path.Combine(Folder, "right.pst"), "Contacts|IPF.Contact")
        WithMain(Left, Right, Sub(Main)
            Assert.Equal("Open PST 1...", Main.ButtonPST1.Text)
            Assert.Equal("Start Sync", Main.ButtonStopSync.Text)
            ' Sorting makes the check independent of tree order. Deleted Items appears though it
            ' was not asked for.
            Assert.Equal({"Calendar", "Deleted Items", "Inbox"}, ChildNames(Main.TreeViewFolders1.Nodes(0)).OrderBy(Function(n) n).ToArray())
            Assert.Contains("Contacts", ChildNames(Main.TreeViewFolders2.Nodes(0)))
            ' With both stores loaded at start, Sync is enabled straight away.
            Assert.True(Main.ButtonSync.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub RestartLoadsOnceAndWaitsHiddenInTheTray()
        Dim Folder As String = TempFolder()
        Dim Left As String = MakePst(Path.Combine(Folder, "left.pst"), "Inbox")
        Dim Right As String = MakePst(Path.Combine(Folder, "right.pst"), "Inbox")
        ' My.Application is one per thread: the window thread's gets the argument.
        Dim CommandLine = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        RunOnUiThread(Sub()
                          ' The command line is set through reflection, because
                          ' InternalCommandLine is not public.
                          CommandLine.SetValue(Sync2PST.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)({"/restart"}))
                          Dim Loads As Integer = 0
                          ' The counter hooks the default FormMain instance that ShowMain is
                          ' expected to show.
                          AddHandler Sync2PST.My.MyProject.Forms.FormMain.Load, Sub() Loads += 1
                          Dim Main As FormMain = ShowMain(Left, Right)
                          Try
                              WaitFor(Function() Not Main.Visible)
                              Assert.Equal(1, Loads)
                              Assert.True(Main.NotifyIconTray.Visible)
                              ' The tree holds Inbox and Deleted Items, so the store loaded while
                              ' the window stayed hidden.
                              Assert.Equal(2, Main.TreeViewFolders2.Nodes(0).Nodes.Count)
                          Finally
                              ' Resetting the argument keeps later tests in this thread from
                              ' starting as a restart.
                              CommandLine.SetValue(Sync2PST.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)({}))
                              Main.Dispose()
                          End Try
                      End Sub)
    End Sub

    <Fact>
    Public Sub LanguageLookupIgnoresCaseTurnsBackslashNIntoLineBreakAndMarksAMissingKey()
        Dim Ini As String = Path.Combine(Path.GetDirectoryName(GetType(FormMain).Assembly.Location), "English.ini")
        ' The file's text is kept so Finally can restore it even if an assertion fails.
        Dim Original As String = File.ReadAllText(Ini)
        Try
            ' The spaces around the key and the \n in the value test trimming and line breaks.
            File.AppendAllText(Ini, vbCrLf & "[TestSection]" & vbCrLf & "  Two.Lines  = first\nsecond" & vbCrLf)
            Assert.Equal("Open PST 1...", LanguageHelper.GetString("formmain", "BUTTONPST1.TEXT"))
            ' Section and key are matched ignoring case, and \n becomes a carriage return alone,
            ' not CR LF.
            Assert.Equal("first" & vbCr & "second", LanguageHelper.GetString("TESTSECTION", "two.lines"))
            ' A missing key gives this marker instead of an empty string.
            Assert.Equal("<------->", LanguageHelper.GetString("FormMain", "NoSuchKey"))
        Finally
            File.WriteAllText(Ini, Original)
        End Try
    End Sub

    <Fact>
    Public Sub LogonPstStoreOpensAProtectedStoreWithTheSavedPasswordAndFailsWithAWrongOne()
        Dim Folder As String = TempFolder()
        Dim PstPath As String = Path.Combine(Folder, "locked.pst")
        Dim Creator As New RDOSession
        Creator.LogonPstStore(PstPath, TxStoreKind.skPstUnicode, "locked", "secret")
        Creator.Logoff()
        ' The password store keeps its data in this database, so the connection must exist before
        ' AddPassword.
        FTDbProvider.InitDB(Path.Combine(Folder, "test.db"))
        FTMainVariables.SQLConnection = FTDbProvider.GetSQLConnection()
        FTPasswordProvider.AddPassword(PstPath, "secret")

        ' An empty password makes LogonPSTStore fall back to the saved one, and the password that
        ' opened the store comes back through the ByRef argument.
        Dim Password As String = ""
        Dim Store As RDOStore = FTOutlookProvider.LogonPSTStore(New RDOSession, PstPath, TxStoreKind.skPstUnicode, Nothing, Password, False)
        Assert.NotNull(Store)
        Assert.Equal("secret", Password)

        Dim Wrong As String = "wrong"
        ' A non-empty wrong password is used as given. With AllowPrompt off, the COMException is
        ' not caught and reaches the test, and its message is recognised as a password error.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() FTOutlookProvider.LogonPSTStore(New RDOSession, PstPath, TxStoreKind.skPstUnicode, Nothing, Wrong, False))
        Assert.True(CBool(FTPasswordProvider.IsPstPasswordProtected(ex.Message)))
    End Sub

End Class
