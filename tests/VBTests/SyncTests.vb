Imports Sync2PST

''' <summary>
''' Sync results on stand-in PST files: FTOutlookSyncronizer's compare pass, then its apply pass,
''' as FormMain runs them. Grouped by direction: two-way (0), left to right (1), right to left (2).
''' </summary>
Public Class SyncTests

    ''' <summary>
    ''' Tag in SyncHelpers shifts each integer ID into the high word and ORs in a type taken from
    ''' the value, so SentOn with a Date becomes &amp;H390000 Or &amp;H40 = &amp;H390040.
    ''' </summary>
    Private Const Sender As Integer = &HC1A, SentOn As Integer = &H39, Delivered As Integer = &HE06

    ''' <summary>Asserts that the item with this subject has these (property, value) pairs on that side.</summary>
    Private Shared Sub AssertProps(ByVal PstPath As String, ByVal FolderPath As String, ByVal Text As String, ByVal Props() As Object)
        ' The pair array is flat and alternates key and value, so {Subject, "X", &H1000, "Y"}
        ' gives keys {Subject, &H1000} at the even indexes.
        Dim Keys() As Object = Props.Where(Function(p, i) i Mod 2 = 0).ToArray()
        ' ItemProps hands multi-valued properties back as comma-joined text, so an expected string
        ' array is joined the same way: {"Work", "Home"} compares as "Work,Home", and the order of
        ' the categories counts.
        Dim Values() As Object = Props.Where(Function(p, i) i Mod 2 = 1).Select(Function(v) If(TypeOf v Is String(), String.Join(",", CType(v, String())), v)).ToArray()
        ' All keys are read in one store session, and the item is found by its exact subject, so
        ' Text must name an item that exists in that folder.
        Assert.Equal(Values, ItemProps(PstPath, FolderPath, Text, Keys))
    End Sub

#Region "Two-way"

    ''' <summary>
    ''' Each item (folder, subject, then property and value pairs) is new on the left in its own
    ''' folder, and another one is new on the right; a two-way sync copies both with their fields.
    ''' </summary>
    Private Shared Sub AssertTwoWayCopiesNewItems(ByVal Folders() As String, ByVal Items()() As Object)
        ' Both stores get the same folder list, so each folder has the same path on both sides and
        ' the pairs built below can name it once.
        Dim P() As String = NewPair(Folders, Folders)
        For Each Item In Items
            ' Item(0) is the folder path, Item(1) the subject, and the rest are property and value
            ' pairs; AddItem also writes the subject into the body and display name.
            AddItem(P(0), Item(0), Item(1), Item.Skip(2).ToArray())
            ' The right item gets a distinct subject, so items found by subject after the sync can
            ' be told apart by the side they came from.
            AddItem(P(1), Item(0), "Other " & Item(1), Item.Skip(2).ToArray())
        Next

        ' A folder spec may carry a class after the bar, and only the path before it is kept and
        ' doubled: "Calendar|IPF.Appointment" becomes "Calendar|Calendar", and "Inbox", which has
        ' no bar, becomes "Inbox|Inbox".
        Dim Run As SyncRun = Sync(0, P(0), P(1), Folders.Select(Function(f) f.Split("|"c)(0) & "|" & f.Split("|"c)(0)).ToArray())

        ' A failed pass does not throw out of Sync; its error sits in Completed, and a failed
        ' compare pass also skips the apply pass.
        Assert.Null(Run.Completed.Error)
        For Each Item In Items
            ' ItemSubjects sorts, so the expected pair is sorted too: "Report" gives {"Other
            ' Report", "Report"}.
            Dim Both() As String = {CStr(Item(1)), "Other " & CStr(Item(1))}.OrderBy(Function(s) s).ToArray()
            Assert.Equal(Both, ItemSubjects(P(0), Item(0)))
            Assert.Equal(Both, ItemSubjects(P(1), Item(0)))
            ' Subject is added to the expected pairs because AddItem set it from Text, not from
            ' the pair list.
            AssertProps(P(1), Item(0), Item(1), {Subject, Item(1)}.Concat(Item.Skip(2)).ToArray())
            ' The right item's copy on the left is checked only for the listed pairs, since its
            ' subject is already proven by the lookup.
            AssertProps(P(0), Item(0), "Other " & Item(1), Item.Skip(2).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub TwoWayCopiesNewMailsAppointmentsAndContactsWithTheirFields()
        ' Lids resolve through the set picked by their first letter: "C:8083" uses the C set with
        ' lid Convert.ToInt32("8083", 16) = 32899, and Keywords uses its own fixed set.
        AssertTwoWayCopiesNewItems({"Inbox", "Calendar|IPF.Appointment", "Contacts|IPF.Contact"}, {
            New Object() {"Inbox", "Report", Sender, "Anna", SentOn, #3/1/2024 9:30:00 AM#, Delivered, #3/1/2024 9:31:00 AM#, Keywords, New String() {"Work", "Home"}, Sensitivity, 1, Flags, 0},
            New Object() {"Calendar", "Meeting", "A:820D", #3/4/2024 10:00:00 AM#, "A:820E", #3/4/2024 11:00:00 AM#, Keywords, New String() {"Work"}, Sensitivity, 2},
            New Object() {"Contacts", "Bob Jones", &H3A16, "ACME", "C:8083", "bob@acme.example"}})
    End Sub

    <Fact>
    Public Sub TwoWayCopiesNewTasksJournalEntriesAndNotesWithTheirFields()
        ' A string value such as "Phone call" gives the text type &H1F, while Date values give
        ' &H40 and Integer values give &H3.
        AssertTwoWayCopiesNewItems({"Tasks|IPF.Task", "Journal|IPF.Journal", "Notes|IPF.StickyNote"}, {
            New Object() {"Tasks", "Budget", "T:8105", #3/8/2024#, "T:8104", #3/1/2024#, "T:8101", 1, Sensitivity, 1},
            New Object() {"Journal", "Call", "J:8706", #3/1/2024 2:00:00 PM#, "J:8708", #3/1/2024 2:10:00 PM#, "J:8700", "Phone call"},
            New Object() {"Notes", "Milk", Keywords, New String() {"Home"}}})
    End Sub

    <Fact>
    Public Sub TwoWaySecondSyncFindsNoChangesAndTheRowsMatchThePairs()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        AddItem(P(0), "Inbox", "From left", Flags, 0)
        AddItem(P(1), "Inbox", "From right", Flags, 0)
        AddItem(P(0), "Inbox", "On both")
        AddItem(P(1), "Inbox", "On both")
        ' An empty folder path makes GetFolder return the store's top folder.
        AddItem(P(0), "", "In the top folder")
        ' Ticking the root node pairs the top folders, which stand for the stores.
        Sync(0, P(0), P(1), {"/|/", "Inbox|Inbox"})

        ' Pairing the roots pairs the stores, not the top folders' contents, so the item in the
        ' left top folder is not copied.
        Assert.Empty(ItemSubjects(P(1), ""))
        ' The root pair's row comes first and holds store EntryIDs; the 1L is there because the
        ' reader returns integer columns as Long.
        Dim Folders = Query("SELECT EntryID1, EntryID2, Active FROM tblFolders ORDER BY ID")
        Assert.Equal({StoreID(P(0)), StoreID(P(1)), 1L}, Folders(0))
        Assert.Equal({FolderID(P(0), "Inbox"), FolderID(P(1), "Inbox"), 1L}, Folders(1))
        Dim Rows = Query("SELECT EntryID1, Subject1, EntryID2, Subject2 FROM tblItems ORDER BY Subject1")
        ' Three rows prove that "On both", made separately on each side before the first sync, was
        ' matched into one row and not copied twice.
        Assert.Equal({"From left", "From right", "On both"}, Rows.Select(Function(r) CStr(r(1))).ToArray())
        For Each Row In Rows
            ' Subject1 serves as the lookup subject on both sides, and each row must hold the
            ' EntryIDs of exactly those items.
            Assert.Equal({ItemID(P(0), "Inbox", Row(1)), Row(1), ItemID(P(1), "Inbox", Row(1)), Row(1)}, Row)
        Next

        ' Nothing changed since the last sync, so the compare pass must find no items and no new
        ' pairs.
        Sync(0, P(0), P(1), {"/|/", "Inbox|Inbox"})
        Assert.Equal(0L, FTMainVariables.GetFoundItemsCount())
        Assert.Equal(0, FTMainVariables.NewPairsCollection.Count)
    End Sub

    <Fact>
    Public Sub TwoWayModifiedItemUpdatesItsPairAndTheConflictSettingDecides()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        AddItem(P(0), "Inbox", "Plan")
        AddItem(P(0), "Inbox", "Notes")
        Sync(0, P(0), P(1), {"Inbox|Inbox"})

        ' EditItem sleeps before each save, so edits made in this order get increasing
        ' modification times and the right Plan edit is the newer one.
        EditItem(P(1), "Inbox", "Notes", &H1000, "Right text")
        EditItem(P(0), "Inbox", "Plan", &H1000, "Left, older")
        EditItem(P(1), "Inbox", "Plan", &H1000, "Right, newer")
        Sync(0, P(0), P(1), {"Inbox|Inbox"})
        ' Notes was changed only on the right, so it flows left with no conflict.
        Assert.Equal("Right text", ItemProp(P(0), "Inbox", "Notes", &H1000))
        ' Under the setting NewPair restores, the newer right edit wins the conflict.
        Assert.Equal("Right, newer", ItemProp(P(0), "Inbox", "Plan", &H1000))

        ' IfConflict 1: the item with the older modification time wins.
        SettingsFormSettings.Default.IfConflict = 1
        ' The same order again keeps the left edit the older one, so only the conflict setting
        ' decides which text wins.
        EditItem(P(0), "Inbox", "Plan", &H1000, "Left, older")
        EditItem(P(1), "Inbox", "Plan", &H1000, "Right, newer")
        Sync(0, P(0), P(1), {"Inbox|Inbox"})
        Assert.Equal("Left, older", ItemProp(P(1), "Inbox", "Plan", &H1000))
        Assert.Equal("Left, older", ItemProp(P(0), "Inbox", "Plan", &H1000))
    End Sub

    <Fact>
    Public Sub TwoWayModifiedItemsUpdateOnlyTheirOwnPartnersAndRows()
        Dim Pairs() As String = {"Contacts|Contacts", "Inbox|Inbox"}
        Dim P() As String = NewPair({"Contacts|IPF.Contact", "Inbox"}, {"Contacts|IPF.Contact", "Inbox"})
        AddItem(P(0), "Contacts", "Anna", &H3A16, "ACME")
        For Each S In {"A", "B", "C"}
            AddItem(P(0), "Inbox", S)
        Next
        ' The first sync creates the right partners and their tblItems rows, which the edits below
        ' then change.
        Sync(0, P(0), P(1), Pairs)
        EditItem(P(0), "Contacts", "Anna", &H1000, "Anna edited")
        For Each S In {"A", "B", "C"}
            EditItem(P(0), "Inbox", S, &H1000, S & " edited")
        Next

        ' B's row and C's partner go while the changes wait: C's partner is made again.
        Sync(0, P(0), P(1), Pairs, BeforeApply:=Sub()
                                                     ' Raw SQL goes through the same database the
                                                     ' synchronizer uses, so this removes B's row between
                                                     ' the compare pass and the apply pass.
                                                     Query("DELETE FROM tblItems WHERE Subject1 = 'B'")
                                                     DeleteItem(P(1), "Inbox", "C")
                                                 End Sub)
        Assert.Equal("A edited", ItemProp(P(1), "Inbox", "A", &H1000))
        ' One row for A, with empty company columns, shows that the contact's update did not write
        ' into the mail's row.
        Assert.Equal({"A", "A", "", ""}, Query("SELECT Subject1, Subject2, CompanyName1, CompanyName2 FROM tblItems WHERE Subject1 = 'A'").Single())
        Assert.Equal("C edited", ItemProp(P(1), "Inbox", "C", &H1000))
        ' The recreated partner's new EntryID must replace the old one in C's row.
        Assert.Equal(ItemID(P(1), "Inbox", "C"), Query("SELECT EntryID2 FROM tblItems WHERE Subject1 = 'C'").Single()(0))
    End Sub

    <Fact>
    Public Sub TwoWayDeletionsFollowAndSyncedDeletedItemsFoldersGetNoSecondCopy()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        For Each S In {"Old offer", "Spam", "Twice"}
            AddItem(P(0), "Inbox", S)
        Next
        Sync(0, P(0), P(1), {"Inbox|Inbox"})

        ' Without the Deleted Items pair, the partner goes to its own Deleted Items folder.
        DeleteItem(P(1), "Inbox", "Old offer")
        ' Twice is deleted on both sides, so each copy ends in its own Deleted Items once, without
        ' error.
        DeleteItem(P(0), "Inbox", "Twice")
        DeleteItem(P(1), "Inbox", "Twice")
        Sync(0, P(0), P(1), {"Inbox|Inbox"})
        Assert.Equal({"Spam"}, ItemSubjects(P(0), "Inbox"))
        Assert.Equal({"Old offer", "Twice"}, ItemSubjects(P(0), "Deleted Items"))
        Assert.Equal({"Old offer", "Twice"}, ItemSubjects(P(1), "Deleted Items"))

        ' With it, the partner is removed for good and the deleted item reaches the other side once.
        DeleteItem(P(0), "Inbox", "Spam")
        ' Now that the Deleted Items folders are paired, their contents sync as well.
        Sync(0, P(0), P(1), {"Inbox|Inbox", "Deleted Items|Deleted Items"})
        Assert.Empty(ItemSubjects(P(1), "Inbox"))
        ' Spam shows up once on the right: its partner was moved there, and no second copy came
        ' over from the left Deleted Items.
        Assert.Equal({"Old offer", "Spam", "Twice"}, ItemSubjects(P(1), "Deleted Items"))
        Assert.Equal({"Old offer", "Spam", "Twice"}, ItemSubjects(P(0), "Deleted Items"))
        ' The count stays three, one row per original item, so pairing Deleted Items adds no rows
        ' for the copies.
        Assert.Equal(3L, Query("SELECT COUNT(*) FROM tblItems")(0)(0))
    End Sub

    <Fact>
    Public Sub TwoWayMailFilterExcludesPrivateAndOldMailsOnly()
        Dim Folders() As String = {"Inbox", "Calendar|IPF.Appointment"}
        Dim P() As String = NewPair(Folders, Folders)
        ' This sensitivity value is the one the test expects SyncPrivate = False to exclude.
        AddItem(P(0), "Inbox", "Private", Delivered, Now.AddDays(-1), Sensitivity, 2)
        ' Thirty days old is meant to fall outside the SyncInLast window, while the one-day-old
        ' mails fall inside it.
        AddItem(P(0), "Inbox", "Old", Delivered, Now.AddDays(-30))
        AddItem(P(1), "Inbox", "Recent", Delivered, Now.AddDays(-1))
        AddItem(P(1), "Calendar", "Private meeting", "A:820D", Now.AddDays(1), Sensitivity, 2)
        SettingsEmailFilter.Default.SyncPrivate = False
        SettingsEmailFilter.Default.SyncInLast = True

        Sync(0, P(0), P(1), {"Inbox|Inbox", "Calendar|Calendar"})

        Assert.Equal({"Recent"}, ItemSubjects(P(1), "Inbox"))
        Assert.Equal({"Old", "Private", "Recent"}, ItemSubjects(P(0), "Inbox"))
        ' The mail filter does not apply to calendar folders, so the private meeting is still
        ' copied.
        Assert.Equal({"Private meeting"}, ItemSubjects(P(0), "Calendar"))
    End Sub

    <Fact>
    Public Sub TwoWayTaskAndContactFiltersExcludeCompletedTasksAndUncheckedCategories()
        Dim Folders() As String = {"Tasks|IPF.Task", "Contacts|IPF.Contact"}
        Dim P() As String = NewPair(Folders, Folders)
        ' The category list comes from the default profile's Calendar folder.
        Dim Profile As String = Path.Combine(Path.GetDirectoryName(P(0)), "profile.pst")
        Dim List As String = "<categories><category name=""Work""/><category name=""Büro""/></categories>"
        ' The category XML is stored as hex of its UTF-8 bytes; BitConverter writes dash-separated
        ' pairs, so the dashes are stripped, and "Büro" checks that the non-ASCII bytes survive.
        File.WriteAllText(Profile, "<store><folder name=""Calendar"" class=""IPF.Appointment"" defaultFolder=""9""><message associated=""true""><prop tag=""001A001F"">IPM.Configuration.CategoryList</prop><prop tag=""7C080102"">" & BitConverter.ToString(Text.Encoding.UTF8.GetBytes(List)).Replace("-", "") & "</prop></message></folder></store>")
        AddItem(P(0), "Tasks", "Done", "T:8101", 2)
        ' Under SyncDoNotCompleted the test expects the item with 2 to be skipped and the one with
        ' 1 to be copied.
        AddItem(P(0), "Tasks", "Open", "T:8101", 1)
        AddItem(P(1), "Contacts", "Anna", Keywords, {"Work"})
        AddItem(P(1), "Contacts", "Bob", Keywords, {"Büro"})
        SettingsTaskFilter.Default.SyncDoNotCompleted = True
        SettingsContactFilter.Default.SyncCatergoriesCheck = True
        ' The settings keep the categories left unchecked.
        SettingsContactFilter.Default.SyncCetegoriesString = New Specialized.StringCollection From {"Büro"}
        ' The profile variable is saved and restored in Finally, so later tests do not read this
        ' profile even if Sync throws.
        Dim Before As String = Environment.GetEnvironmentVariable(Redemption.RDOSession.ProfileVariable)
        Environment.SetEnvironmentVariable(Redemption.RDOSession.ProfileVariable, Profile)
        Try
            Sync(0, P(0), P(1), {"Tasks|Tasks", "Contacts|Contacts"})
        Finally
            Environment.SetEnvironmentVariable(Redemption.RDOSession.ProfileVariable, Before)
        End Try

        Assert.Equal({"Open"}, ItemSubjects(P(1), "Tasks"))
        ' Only the contact whose category is not in the unchecked list is copied.
        Assert.Equal({"Anna"}, ItemSubjects(P(0), "Contacts"))
    End Sub

    <Fact>
    Public Sub TwoWayCancellingRecordsNoHalfAppliedPairs()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        For Each S In {"A", "B", "C"}
            AddItem(P(0), "Inbox", S)
        Next
        ' One synchronizer for every run, as FormMain keeps it. The first run is stopped while
        ' comparing, the second after the first copy.
        Dim Run As New SyncRun With {.OnProgress = Sub(r) r.Agent.CancelSynchronization()}
        ' The compare pass ends cancelled, so Sync skips the apply pass.
        Sync(0, P(0), P(1), {"Inbox|Inbox"}, Run)
        Assert.True(Run.Completed.Cancelled)
        Run.OnProgress = Sub(r)
                             ' This cancels only while applying, once the right folder holds one
                             ' copy.
                             If r.Applying AndAlso ItemSubjects(P(1), "Inbox").Length = 1 Then r.Agent.CancelSynchronization()
                         End Sub
        Sync(0, P(0), P(1), {"Inbox|Inbox"}, Run)
        Assert.True(Run.Completed.Cancelled)
        Assert.Equal({"A"}, ItemSubjects(P(1), "Inbox"))
        ' The one copy made got no row, and LastSyncTime keeps the 0 that SyncID inserted.
        Assert.Empty(Query("SELECT * FROM tblItems"))
        Assert.Equal(0L, Query("SELECT LastSyncTime FROM tblSync")(0)(0))

        Run.OnProgress = Nothing
        Sync(0, P(0), P(1), {"Inbox|Inbox"}, Run)
        ' The copy left by the cancelled run is matched, not copied again: three subjects and
        ' three rows.
        Assert.Equal({"A", "B", "C"}, ItemSubjects(P(1), "Inbox"))
        Assert.Equal(3L, Query("SELECT COUNT(*) FROM tblItems")(0)(0))
    End Sub

    <Fact>
    Public Sub TwoWayFullDiskIsReportedWithItsMessage()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        AddItem(P(0), "Inbox", "Large")
        ' The right store's next write goes to a device that is always full.
        Diagnostics.Process.Start("ln", "-s /dev/full " & P(1) & ".tmp").WaitForExit()

        Dim Run As SyncRun = Sync(0, P(0), P(1), {"Inbox|Inbox"})

        Assert.IsType(Of FTOutOfDiskSpaceException)(Run.Completed.Error)
        ' The error's message must be the localized "NewItemCopyDiskSpace" text.
        Assert.Equal(JaldaRel.Helpers.LanguageHelper.GetString("Errors", "NewItemCopyDiskSpace"), Run.Completed.Error.Message)
        Assert.Empty(ItemSubjects(P(1), "Inbox"))
        Assert.Empty(Query("SELECT * FROM tblItems"))
    End Sub

#End Region

#Region "Left to right"

    <Fact>
    Public Sub LeftToRightCopiesNewItemsAndCreatesMissingFoldersWithTheirTypes()
        Dim P() As String = NewPair({"Inbox", "Calendar|IPF.Appointment"}, {"Inbox"})
        ' The subfolder name is kept literally, percent sequence and all, and is made with its own
        ' task class and a contact subfolder.
        WithStore(P(0), Function(s) GetFolder(s, "Inbox").Folders.Add("Q1%2FQ2", "IPF.Task").Folders.Add("People", "IPF.Contact"))
        AddItem(P(0), "Calendar", "Meeting", "A:820D", #3/4/2024 10:00:00 AM#)
        AddItem(P(0), "Inbox\Q1%2FQ2\People", "Anna")
        AddItem(P(0), "Inbox", "From left")
        AddItem(P(1), "Inbox", "From right")

        ' An empty right side marks a folder missing there, which a left-to-right sync must
        ' create.
        Sync(1, P(0), P(1), {"Inbox|Inbox", "Calendar|", "Inbox\Q1%2FQ2\People|"})

        Assert.Equal("IPM.Appointment", FolderClass(P(1), "Calendar"))
        ' The parent folder, though not paired itself, is created with the class it had on the
        ' left.
        Assert.Equal("IPM.Task", FolderClass(P(1), "Inbox\Q1%2FQ2"))
        Assert.Equal("IPM.Contact", FolderClass(P(1), "Inbox\Q1%2FQ2\People"))
        Assert.Equal({"Meeting"}, ItemSubjects(P(1), "Calendar"))
        Assert.Equal({"Anna"}, ItemSubjects(P(1), "Inbox\Q1%2FQ2\People"))
        Assert.Equal({"From left", "From right"}, ItemSubjects(P(1), "Inbox"))
        ' Direction 1 never writes left, so the right-only item stays on the right.
        Assert.Equal({"From left"}, ItemSubjects(P(0), "Inbox"))
    End Sub

    <Fact>
    Public Sub LeftToRightModifiedItemUpdatesItsPairOnlyRightward()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        AddItem(P(0), "Inbox", "Draft")
        AddItem(P(0), "Inbox", "Minutes")
        ' A two-way sync first builds the pairs that the one-way sync then follows.
        Sync(0, P(0), P(1), {"Inbox|Inbox"})
        EditItem(P(0), "Inbox", "Draft", Subject, "Final")
        EditItem(P(1), "Inbox", "Minutes", &H1000, "Right text")

        Sync(1, P(0), P(1), {"Inbox|Inbox"})

        Assert.Equal({"Final", "Minutes"}, ItemSubjects(P(1), "Inbox"))
        ' The right edit is not sent back: the left body still holds the subject AddItem wrote.
        Assert.Equal("Minutes", ItemProp(P(0), "Inbox", "Minutes", &H1000))
    End Sub

    <Fact>
    Public Sub LeftToRightDeletionIsFollowedOnlyRightward()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        AddItem(P(0), "Inbox", "A")
        AddItem(P(0), "Inbox", "B")
        Sync(0, P(0), P(1), {"Inbox|Inbox"})
        DeleteItem(P(0), "Inbox", "A")
        DeleteItem(P(1), "Inbox", "B")

        Sync(1, P(0), P(1), {"Inbox|Inbox"})

        Assert.Empty(ItemSubjects(P(1), "Inbox"))
        ' The left deletion moves the right partner to Deleted Items, next to B, which was deleted
        ' by hand there.
        Assert.Equal({"A", "B"}, ItemSubjects(P(1), "Deleted Items"))
        Assert.Equal({"B"}, ItemSubjects(P(0), "Inbox"))
    End Sub

#End Region

#Region "Right to left"

    <Fact>
    Public Sub RightToLeftCopiesNewItemsAndCreatesMissingFoldersWithTheirTypes()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox", "Jobs|IPF.Task"})
        AddItem(P(1), "Jobs", "Paint the fence", "T:8105", #3/8/2024#)
        AddItem(P(1), "Inbox", "From right")
        AddItem(P(0), "Inbox", "From left")

        ' An empty left side marks Jobs as missing on the left.
        Sync(2, P(0), P(1), {"Inbox|Inbox", "|Jobs"})

        Assert.Equal("IPM.Task", FolderClass(P(0), "Jobs"))
        Assert.Equal({"Paint the fence"}, ItemSubjects(P(0), "Jobs"))
        Assert.Equal({"From left", "From right"}, ItemSubjects(P(0), "Inbox"))
        Assert.Equal({"From right"}, ItemSubjects(P(1), "Inbox"))
    End Sub

    <Fact>
    Public Sub RightToLeftModifiedItemUpdatesItsPairOnlyLeftward()
        Dim P() As String = NewPair({"Inbox", "Calendar|IPF.Appointment"}, {"Inbox", "Calendar|IPF.Appointment"})
        ' A received mail without a sent time: its copy gets the "no date" sent time.
        AddItem(P(0), "Inbox", "Invoice", Flags, 0)
        AddItem(P(0), "Inbox", "Agenda")
        AddItem(P(0), "Calendar", "Review", "A:820D", #3/4/2024 10:00:00 AM#)
        Sync(0, P(0), P(1), {"Inbox|Inbox", "Calendar|Calendar"})
        EditItem(P(1), "Inbox", "Invoice", Flags, 1)
        EditItem(P(1), "Calendar", "Review", "A:820D", #3/5/2024 10:00:00 AM#)
        EditItem(P(0), "Inbox", "Agenda", &H1000, "Left text")

        Sync(2, P(0), P(1), {"Inbox|Inbox", "Calendar|Calendar"})

        ' The flag change flows left to the paired item.
        Assert.Equal(1, ItemProp(P(0), "Inbox", "Invoice", Flags))
        Assert.Equal(#3/5/2024 10:00:00 AM#, ItemProp(P(0), "Calendar", "Review", "A:820D"))
        ' The left edit is not sent right, so the right body keeps its original text.
        Assert.Equal("Agenda", ItemProp(P(1), "Inbox", "Agenda", &H1000))
    End Sub

    <Fact>
    Public Sub RightToLeftDeletionIsFollowedOnlyLeftward()
        Dim P() As String = NewPair({"Inbox"}, {"Inbox"})
        AddItem(P(1), "Inbox", "A")
        AddItem(P(1), "Inbox", "B")
        Sync(0, P(0), P(1), {"Inbox|Inbox"})
        DeleteItem(P(1), "Inbox", "A")
        DeleteItem(P(0), "Inbox", "B")

        Sync(2, P(0), P(1), {"Inbox|Inbox"})

        Assert.Empty(ItemSubjects(P(0), "Inbox"))
        Assert.Equal({"A", "B"}, ItemSubjects(P(0), "Deleted Items"))
        ' The left deletion of B is not followed, so B stays on the right.
        Assert.Equal({"B"}, ItemSubjects(P(1), "Inbox"))
    End Sub

#End Region

End Class
