' Synchronizes the items of two MAPI folders, a left one and a right one, by walking their sorted
' MAPI tables in step and checking each entry against pair records kept in SQLite. Sync first
' copies custom form descriptions that the target folder lacks. It then gets the tblFolders ID for
' the pair and lets SearchDeletes list stored pairs whose item has disappeared. Next,
' DefineFolderType builds one column and sort layout for the item type, and both tables are
' filtered and sorted with it. The merge loop hands rows with equal keys to EqualsItems and
' unmatched rows to LeftBigger or RightBigger, which only queue work into shared collections keyed
' by entry ID. Progress accumulates fractionally into ProgressChanged events, and
' CancellationPending is polled between steps.
Imports JaldaRel.Helpers
Imports JaldaRel.Database

<System.Runtime.InteropServices.ComVisible(False)>
Public Class FTMainSync
#Region " SyncItems "

#Region " Properties"

    ''' <summary>
    ''' Whole progress units reached so far. ProgressPlus adds to it, and SearchDeletes also adds to
    ''' it directly when its scan has no stored rows. ProgressPlus never lets it pass
    ''' ProgressBarMaximum. The direct addition in SearchDeletes does not clamp, but the next
    ''' ProgressPlus call clamps the value before reporting it.
    ''' </summary>
    Private ProgressBarValue As Integer
    Private ProgressBarStep As Integer
    ''' <summary>
    ''' Last value sent through ProgressChanged. ProgressPlus raises the event only when
    ''' ProgressBarValue has grown past this value. Once the value is clamped at the maximum,
    ''' further calls therefore stay silent instead of repeating the same number.
    ''' </summary>
    Private ProgressBarPreviousValue As Integer
    ''' <summary>
    ''' Localized status text passed as UserState with every ProgressChanged event. Sync sets it
    ''' before its table phases, so events raised inside SearchDeletes carry whatever text Sync set
    ''' last.
    ''' </summary>
    Private ProgresReportDescription As String

    ''' <summary>
    ''' Upper bound for ProgressBarValue, enforced in ProgressPlus. If it is left at 0, every report
    ''' clamps to 0. That never exceeds the previous value of 0, so no event is raised at all.
    ''' </summary>
    Public Property ProgressBarMaximum() As Integer
        Get
            Return ProgressBarMaximumValue
        End Get
        Set(ByVal value As Integer)
            ProgressBarMaximumValue = value
        End Set
    End Property

    Private ProgressBarMaximumValue As Integer
    ''' <summary>
    ''' Raised synchronously from ProgressPlus on the thread that runs the sync, with the clamped
    ''' whole-unit value and the current status text. Handlers finish before the scan continues.
    ''' </summary>
    Public Event ProgressChanged(ByVal Value As Integer, ByVal UserState As Object)
    Private _CancellationPending As Boolean
    ''' <summary>
    ''' Sync, SearchDeletes and SyncCustomForms poll this between phases and inside their row loops,
    ''' and return early once it is set. Their Finally blocks still release tables and rows.
    ''' Anything already queued into the result collections stays there.
    ''' </summary>
    Public Property CancellationPending() As Boolean
        Get
            Return _CancellationPending
        End Get
        Set(ByVal value As Boolean)
            _CancellationPending = value
        End Set
    End Property

    ''' <summary>
    ''' Turns fractional progress into whole units. Callers add a Double step to their own
    ''' accumulator and pass it ByRef; only the whole part moves into ProgressBarValue, and the
    ''' remainder stays with the caller. Example: steps of 0.3 give 0.3, 0.6 and 0.9, then 1.2,
    ''' which adds 1 and leaves about 0.2 for the next call. Any error inside is swallowed, so
    ''' progress reporting cannot stop a sync.
    ''' </summary>
    Private Sub ProgressPlus(ByRef MainProgressValue As Double)
        ' Int rounds down. An accumulator below 1 therefore changes nothing and keeps growing over
        ' later calls until it reaches a whole unit.
        Dim Step1 As Long = Int(MainProgressValue)
        Try
            If Step1 >= 1 Then
                ProgressBarValue += Step1

                ' Clamps so that larger steps cannot report more than the maximum. For example, 99
                ' plus 2 with a maximum of 100 reports 100.
                If ProgressBarValue > ProgressBarMaximum Then
                    ProgressBarValue = ProgressBarMaximum
                End If

                If ProgressBarValue > ProgressBarPreviousValue Then
                    ProgressBarPreviousValue = ProgressBarValue
                    RaiseEvent ProgressChanged(ProgressBarValue, ProgresReportDescription)
                End If

                ' Only the whole part is taken out, leaving the fraction for the next call.
                ' Without this subtraction, the same units would be added again on every later
                ' call.
                MainProgressValue -= Step1
            End If
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Synchronizes one folder pair under SyncID. SyncDirection is compared with
    ''' FTSyncDirection.LeftToRight and RightToLeft; any other value syncs both ways. Nothing is
    ''' written to items here except custom forms: rows are classified and queued into the new,
    ''' modified, pair and delete collections. Categories feeds the category filter. Any exception
    ''' ends this pair after it is logged, and nothing is rethrown to the caller.
    ''' </summary>
    Public Sub Sync(ByVal SyncDirection As Short, ByRef RdoFolderLeft As Redemption.RDOFolder, ByRef RdoFolderRight As Redemption.RDOFolder, ByVal SyncID As Long, ByRef Categories As Collection)
        Dim ProgressStep As Double
        Dim ProgressValue As Double
        Dim SensitivityLeft As Long
        Dim SensitivityRight As Long
        Dim CurrentStep As Integer
        ' Both tables start as new objects, so the Nothing checks below pass. Each is then
        ' replaced by its folder's Items.MAPITable and released in Finally.
        Dim tempTableLeft As New Redemption.MAPITable
        Dim tempTableRight As New Redemption.MAPITable
        Dim tempRowLeft As System.Array = Nothing
        Dim tempRowRight As System.Array = Nothing
        ' Starting values only: one False flag and one entry-ID column. DefineFolderType ReDims
        ' all three arrays for item types 0 to 6. ReDim leaves every sort flag False, so both
        ' tables sort in the same direction.
        Dim sortableFlagsAscending(0) As Boolean
        Dim sortCriterion() As Integer = {268370178}
        Dim Columns() As Integer = {268370178}
        ' Turns binary entry IDs into strings and filter dates from local time into GMT. One
        ' instance serves the whole pair and is released in Finally.
        Dim ctUtils As New Redemption.MAPIUtils
        Dim ColumnsCount As Integer
        Dim i As Integer
        Dim FolderID As Long
        Dim TotalItemsToProgress As Long

        Dim Settings As Object
        Dim CategoriesSettings As Object
        Dim CategoriesLeft() As Object = Nothing
        Dim CategoriesRight() As Object = Nothing
        Dim PrivateSync As Boolean
        Dim CategoriesSync As Boolean
        Dim CategoriesString As Object
        ' Conflict rule read once per pair from the settings. AddModifiedLeftItem and
        ' AddModifiedRightItem treat 0 as "the later change wins" and any other value as the
        ' reverse.
        Dim ifconflict As Long
        Dim CompanyNameLeft As String = ""
        Dim CompanyNameRight As String = ""
        ' Stays -1 until the left folder's item type is read, after both tables are prepared. It
        ' then drives the settings lookup, the number of compared columns and the company-name
        ' handling.
        Dim FolderLeftDefaultItemType As Long = -1

        Try
            ' Custom form descriptions are copied first. A one-way run copies only the source
            ' folder's forms to the target. A two-way run copies left to right, then right to
            ' left, so the second pass already sees the forms added by the first. SyncCustomForms
            ' logs its own errors, so a missing folder is reported only by the check below.
            If SyncDirection = FTSyncDirection.RightToLeft Then
                CurrentStep = 70
                SyncCustomForms(RdoFolderRight, RdoFolderLeft)
            ElseIf SyncDirection = FTSyncDirection.LeftToRight Then
                CurrentStep = 80
                SyncCustomForms(RdoFolderLeft, RdoFolderRight)
            Else
                CurrentStep = 90
                SyncCustomForms(RdoFolderLeft, RdoFolderRight)
                If Me.CancellationPending = True Then Exit Sub
                CurrentStep = 95
                SyncCustomForms(RdoFolderRight, RdoFolderLeft)
            End If

            ' Both folders are required from here on. Without them no tblFolders ID can be
            ' obtained, and the tblItems lookups need that ID.
            If Not RdoFolderLeft Is Nothing And Not RdoFolderRight Is Nothing Then
                CurrentStep = 100
                ' FolderID is the tblFolders row for this pair within SyncID. Every tblItems
                ' lookup below is scoped by it, so the delete search and the pair lookups depend
                ' on this call running first. On failure UpdateTblFolder logs and throws, so the
                ' pair is skipped.
                FolderID = UpdateTblFolder(RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SyncID)
            Else
                Throw New Exception("RdoFolderLeft Is Nothing or RdoFolderRight Is Nothing")
            End If

            If Me.CancellationPending = False Then
                CurrentStep = 110
                ' Status text shown while the left folder is scanned for deletions and its table
                ' is prepared.
                Me.ProgresReportDescription = LanguageHelper.GetString("FormMain", "LabelStatus.Text.1") & " " & RdoFolderLeft.Name & " " & LanguageHelper.GetString("FormMain", "LabelStatus.Text.2")

                If Not RdoFolderLeft Is Nothing Then
                    ' Left-side deletions are searched unless the run only changes the left
                    ' folder. Nmb 1 makes SearchDeletes read EntryID1, the tblItems column holding
                    ' left entry IDs.
                    If Not SyncDirection = FTSyncDirection.RightToLeft Then
                        CurrentStep = 120
                        SearchDeletes(RdoFolderLeft, DeletesLeftCollection, 1, FolderID)
                    End If
                    If Me.CancellationPending = True Then Exit Sub

                    CurrentStep = 140
                    ' Fills the shared Columns and sort arrays for the left folder. They must be
                    ' applied to the left table before DefineFolderType runs for the right folder,
                    ' because that later call overwrites the same arrays.
                    DefineFolderType(RdoFolderLeft, Columns, sortCriterion, sortableFlagsAscending)
                Else
                    Throw New Exception("RdoFolderLeft is Nothing")
                End If

                If Me.CancellationPending = True Then Exit Sub

                ' Filter settings come from the left folder's item type and are applied to both
                ' tables, so both sides are narrowed by the same rules. For item types without a
                ' filter class this is Nothing.
                Settings = GetFilterSettings(RdoFolderLeft.DefaultItemType, Categories)

                If Not tempTableLeft Is Nothing Then
                    CurrentStep = 145
                    tempTableLeft = RdoFolderLeft.Items.MAPITable
                    CurrentStep = 150
                    With tempTableLeft
                        Try
                            ' A failed filter is only logged; the table still gets its columns and
                            ' sort and is scanned.
                            FTMapi.ApplyMapiFilter(.Filter, RdoFolderLeft, Settings)
                        Catch ex As Exception
                            If Not ErrLog Is Nothing Then
                                ErrLog.Log(Err, ex.Message, "FTMainSync_Sync1()")
                            End If
                        End Try
                        CurrentStep = 170
                        ' Columns fix the row layout that all later index arithmetic depends on.
                        ' Sort then orders rows by the same criteria as the other table, which the
                        ' merge loop needs. goToFirst starts reading at the lowest key.
                        .Columns = Columns
                        CurrentStep = 180
                        .Sort(sortCriterion, sortableFlagsAscending)
                        CurrentStep = 190
                        .goToFirst()
                    End With
                Else
                    Throw New Exception("tempTableLeft is Nothing")
                End If

                If Me.CancellationPending = False Then
                    CurrentStep = 192
                    If Not RdoFolderRight Is Nothing Then
                        If Not SyncDirection = FTSyncDirection.LeftToRight Then
                            CurrentStep = 194
                            ' Right-side deletions are searched unless the run only changes the
                            ' right folder. Nmb 2 reads EntryID2.
                            SearchDeletes(RdoFolderRight, DeletesRightCollection, 2, FolderID)
                        End If
                        If Me.CancellationPending = True Then Exit Sub
                        CurrentStep = 198
                        ' Rebuilds the arrays with the right folder's own named-property tags,
                        ' which are resolved per folder. From here on, Columns holds the right
                        ' folder's layout. Its length depends only on the item type and the
                        ' settings, so the offsets used below fit both rows when both folders have
                        ' the same item type.
                        DefineFolderType(RdoFolderRight, Columns, sortCriterion, sortableFlagsAscending)
                    Else
                        Throw New Exception("RdoFolderRight is Nothing")
                    End If

                    If Me.CancellationPending = False Then
                        CurrentStep = 205
                        ' Status text for the main comparison phase.
                        Me.ProgresReportDescription = LanguageHelper.GetString("FormMain", "LabelStatus.Text.1.1") & " " & RdoFolderLeft.Name & " " & LanguageHelper.GetString("FormMain", "LabelStatus.Text.2")

                        If Not tempTableRight Is Nothing Then
                            tempTableRight = RdoFolderRight.Items.MAPITable
                            CurrentStep = 197
                            With tempTableRight
                                Try
                                    FTMapi.ApplyMapiFilter(.Filter, RdoFolderRight, Settings)
                                Catch ex As Exception
                                    If Not ErrLog Is Nothing Then
                                        ErrLog.Log(Err, ex.Message, "FTMainSync_Sync2()")
                                    End If
                                End Try
                                CurrentStep = 200
                                .Columns = Columns
                                CurrentStep = 210
                                .Sort(sortCriterion, sortableFlagsAscending)
                                CurrentStep = 220
                                .goToFirst()
                            End With
                        Else
                            Throw New Exception("tempTableRight is Nothing")
                        End If

                        ' Cached because it is needed for every row: for company names, for the
                        ' compared-column count and for the settings lookup.
                        FolderLeftDefaultItemType = RdoFolderLeft.DefaultItemType

                        CurrentStep = 225
                        ' The private, category and conflict settings are read once for the whole
                        ' pair and passed unchanged to every classification call.
                        CategoriesSettings = FTMainVariables.GetSettings(FolderLeftDefaultItemType)
                        CurrentStep = 227
                        PrivateSync = CategoriesSettings.SyncPrivate
                        CurrentStep = 228
                        CategoriesSync = CategoriesSettings.SyncCatergoriesCheck
                        CurrentStep = 229
                        CategoriesString = CategoriesSettings.SyncCetegoriesString
                        CurrentStep = 232
                        ifconflict = SettingsFormSettings.Default.IfConflict

                        If Me.CancellationPending = False Then
                            If Not tempTableLeft Is Nothing Then
                                CurrentStep = 230
                                ' GetRow returns the current row as an array in Columns order, or
                                ' Nothing when the table has no more rows. An empty table makes
                                ' the merge loop below skip straight to the remaining-rows
                                ' handling.
                                tempRowLeft = tempTableLeft.GetRow()
                            Else
                                Throw New Exception("tempTableLeft is Nothing")
                            End If

                            If Not tempTableRight Is Nothing Then
                                CurrentStep = 240
                                tempRowRight = tempTableRight.GetRow()
                            Else
                                Throw New Exception("tempTableRight is Nothing")
                            End If

                            CurrentStep = 362
                            ' Row counts after filtering, summed over both tables. The merge
                            ' spreads 80 progress units over this total.
                            TotalItemsToProgress = tempTableRight.RowCount + tempTableLeft.RowCount
                            CurrentStep = 361
                            If TotalItemsToProgress > 0 Then
                                CurrentStep = 365
                                ' Example: 30 left rows and 10 right rows give 80 / 40 = 2 units
                                ' per row consumed. With no rows the step stays 0, and the loops
                                ' below add nothing.
                                ProgressStep = 80 / TotalItemsToProgress
                            End If

                            If Not Columns Is Nothing Then
                                CurrentStep = 302
                                ' Compared columns run from index 2 to ColumnsCount. The last
                                ' seven columns form a fixed tail that is read by offset below;
                                ' for most types the first tail column is also the last key, so it
                                ' is included. Example: appointments with neither optional column
                                ' have 10 columns, which gives 3, so columns 2 and 3 are compared.
                                ColumnsCount = Columns.Length - 7
                                CurrentStep = 305
                                ' For contacts the first tail column is a fixed company name that
                                ' is not a sort key, so it is left out. Example: contacts with
                                ' company and email both on have 12 columns; 12 - 7 - 1 = 4, so
                                ' columns 2 to 4 are compared.
                                If FolderLeftDefaultItemType = 2 Or FolderLeftDefaultItemType = 7 Then
                                    ColumnsCount -= 1
                                End If
                            Else
                                Throw New Exception("Columns is Nothing")
                            End If

                            If Me.CancellationPending = True Then Exit Sub
                            CurrentStep = 307
                            ' Sorted merge: both tables are ordered by the same key columns, so
                            ' the side with the smaller key cannot find an equal partner later in
                            ' the other table. The loop runs while both sides still have a row;
                            ' rows left over on one side are handled after the loop.
                            Do While Not (tempRowLeft Is Nothing Or tempRowRight Is Nothing)
                                CurrentStep = 309
                                ' Columns 0 and 1, the entry ID and the modification time, are
                                ' never compared. Two rows count as the same item only when every
                                ' key column from 2 to ColumnsCount matches.
                                For i = 2 To ColumnsCount

                                    ' Set when this column counts as equal on both sides, either
                                    ' by value or because one side is missing and the other holds
                                    ' the empty value of its type.
                                    Dim emptycheck As Boolean = False

                                    CurrentStep = 250
                                    ' Equal values settle the column at once. Otherwise,
                                    ' missing-property codes are checked in both directions.
                                    If tempRowLeft(i).Equals(tempRowRight(i)) Then
                                        emptycheck = True
                                    Else
                                        CurrentStep = 260
                                        ' A missing property comes back as an Integer equal to
                                        ' MAPI_E_NOT_FOUND. It matches the other side when that
                                        ' side holds the empty value of its type: an empty string,
                                        ' the sentinel date that NormalizeDate also returns, or 0.
                                        ' Example: a missing left subject and a right subject of
                                        ' "" count as equal.
                                        If TypeName(tempRowLeft(i)).ToLower = "integer" Then
                                            CurrentStep = 270
                                            If tempRowLeft(i) = MAPI_E_NOT_FOUND Then
                                                CurrentStep = 280
                                                Select Case TypeName(tempRowRight(i)).ToLower
                                                    Case "string"
                                                        CurrentStep = 290
                                                        If tempRowRight(i) = "" Then emptycheck = True
                                                        Exit Select
                                                    Case "date"
                                                        CurrentStep = 300
                                                        If tempRowRight(i) = #1/1/4501# Then emptycheck = True
                                                        Exit Select
                                                    Case "integer"
                                                        CurrentStep = 310
                                                        If tempRowRight(i) = 0 Then emptycheck = True
                                                        Exit Select
                                                End Select
                                            End If
                                        End If

                                        CurrentStep = 320
                                        ' Same test with the sides swapped: a missing right value
                                        ' against an empty left value.
                                        If TypeName(tempRowRight(i)).ToLower = "integer" Then
                                            CurrentStep = 322
                                            If tempRowRight(i) = MAPI_E_NOT_FOUND Then
                                                CurrentStep = 325
                                                Select Case TypeName(tempRowLeft(i)).ToLower
                                                    Case "string"
                                                        CurrentStep = 327
                                                        If tempRowLeft(i) = "" Then emptycheck = True
                                                        Exit Select
                                                    Case "date"
                                                        CurrentStep = 333
                                                        If tempRowLeft(i) = #1/1/4501# Then emptycheck = True
                                                        Exit Select
                                                    Case "integer"
                                                        CurrentStep = 335
                                                        If tempRowLeft(i) = 0 Then emptycheck = True
                                                        Exit Select
                                                End Select
                                            End If
                                        End If
                                    End If

                                    CurrentStep = 330
                                    ' A matching column only moves the For loop to the next
                                    ' column. The rows are classified only when the last compared
                                    ' column has also matched.
                                    If emptycheck = True Then
                                        CurrentStep = 340
                                        If i = ColumnsCount Then
                                            CurrentStep = 350
                                            Dim MergeResult As Integer
                                            CurrentStep = 352
                                            ' Tail offsets follow the layout from
                                            ' DefineFolderType: Length - 7 company name (used for
                                            ' item types 2 and 7), - 6 sensitivity, - 5
                                            ' categories, - 4 status, - 3 filter date, - 2 message
                                            ' class, - 1 a flag word.
                                            SetCompanyName(FolderLeftDefaultItemType, tempRowLeft(Columns.Length - 7), tempRowRight(Columns.Length - 7), CompanyNameLeft, CompanyNameRight)
                                            CurrentStep = 355
                                            ' Normalizes sensitivity, categories and subject for
                                            ' both rows, so EqualsItems receives 0, an array and a
                                            ' string instead of missing-property codes.
                                            NormalizeValues(SensitivityLeft, tempRowLeft(Columns.Length - 6), CategoriesLeft, tempRowLeft(Columns.Length - 5), tempRowLeft(2))
                                            CurrentStep = 357
                                            NormalizeValues(SensitivityRight, tempRowRight(Columns.Length - 6), CategoriesRight, tempRowRight(Columns.Length - 5), tempRowRight(2))
                                            If Not ctUtils Is Nothing Then
                                                CurrentStep = 360
                                                ' Entry IDs go in as strings, modification times
                                                ' pass through NormalizeDate, and the filter dates
                                                ' are also converted to GMT. The last two arguments
                                                ' turn bit 1 of each flag word into an unread flag:
                                                ' a value with that bit set, such as 1 or 3, gives
                                                ' 0, while 0 or 2 gives 1.
                                                MergeResult = EqualsItems(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, SyncDirection, ctUtils.HrArrayToString(tempRowLeft(0)), NormalizeDate(tempRowLeft(1)), ctUtils.HrArrayToString(tempRowRight(0)), NormalizeDate(tempRowRight(1)), tempRowLeft(2), tempRowRight(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityLeft, SensitivityRight, CategoriesLeft, CategoriesRight, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, ctUtils.HrLocalToGMT(NormalizeDate(tempRowLeft(Columns.Length - 3))), ctUtils.HrLocalToGMT(NormalizeDate(tempRowRight(Columns.Length - 3))), tempRowLeft(Columns.Length - 4), CompanyNameLeft, CompanyNameRight, NormalizeMessageClass(tempRowLeft(Columns.Length - 2)), NormalizeMessageClass(tempRowRight(Columns.Length - 2)), IIf((tempRowLeft(Columns.Length - 1) And 1) = 1, 0, 1), IIf((tempRowRight(Columns.Length - 1) And 1) = 1, 0, 1))
                                            Else
                                                Throw New Exception("MAPIUtils Is Nothing")
                                            End If
                                            CurrentStep = 370
                                            ' The result says which row was used up. LeftToRight
                                            ' means the left item was new, so only the left row
                                            ' advances and the right row meets the next left row.
                                            ' RightToLeft advances only the right row. Any other
                                            ' result advances both rows, including a known pair, a
                                            ' new pair and the 0 returned after a logged error.
                                            If MergeResult = FTMergeResult.LeftToRight Then
                                                CurrentStep = 380
                                                GetRowLeft(tempTableLeft, tempRowLeft)
                                                CurrentStep = 390
                                            ElseIf MergeResult = FTMergeResult.RightToLeft Then
                                                CurrentStep = 400
                                                GetRowRight(tempTableRight, tempRowRight)
                                            Else
                                                CurrentStep = 410
                                                GetRowLeft(tempTableLeft, tempRowLeft)
                                                CurrentStep = 420
                                                GetRowRight(tempTableRight, tempRowRight)
                                                CurrentStep = 425
                                                ' Two rows were consumed here, so one extra step is
                                                ' added on top of the step added after the For loop.
                                                ProgressValue += ProgressStep
                                                CurrentStep = 427
                                                ProgressPlus(ProgressValue)
                                            End If
                                        End If
                                    Else
                                        CurrentStep = 30
                                        ' Unequal values of the same type decide which row is
                                        ' smaller. Values of different types that did not pass the
                                        ' empty-versus-missing test fall through to the skip
                                        ' below.
                                        If TypeName(tempRowLeft(i)) = TypeName(tempRowRight(i)) Then
                                            CurrentStep = 435
                                            If TypeName(tempRowLeft(i)) = "String" Then
                                                CurrentStep = 440
                                                ' String keys use String.CompareTo, which is
                                                ' culture-aware. If the left key is greater, the
                                                ' right row has no equal left row and is treated as
                                                ' unmatched. Pairing is correct only where this
                                                ' comparison orders keys the same way the MAPI sort
                                                ' did.
                                                If tempRowLeft(i).ToString().CompareTo(tempRowRight(i).ToString()) > 0 Then
                                                    ' LeftBigger queues work for the left folder, so it
                                                    ' is skipped when only the right folder may change.
                                                    ' The right row advances either way.
                                                    If SyncDirection <> FTSyncDirection.LeftToRight Then
                                                        If Not ctUtils Is Nothing Then
                                                            CurrentStep = 444
                                                            SetCompanyName(FolderLeftDefaultItemType, "", tempRowRight(Columns.Length - 7), CompanyNameLeft, CompanyNameRight)
                                                            CurrentStep = 445
                                                            NormalizeValues(SensitivityRight, tempRowRight(Columns.Length - 6), CategoriesRight, tempRowRight(Columns.Length - 5), tempRowRight(2))
                                                            CurrentStep = 450
                                                            LeftBigger(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, ctUtils.HrArrayToString(tempRowRight(0)), NormalizeDate(tempRowRight(1)), tempRowRight(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityRight, CategoriesRight, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, NormalizeDate(tempRowRight(Columns.Length - 3)), tempRowRight(Columns.Length - 4), CompanyNameRight, NormalizeMessageClass(tempRowRight(Columns.Length - 2)), IIf((tempRowRight(Columns.Length - 1) And 1) = 1, 0, 1))
                                                        Else
                                                            Throw New Exception("MAPIUtils Is Nothing")
                                                        End If
                                                    End If
                                                    CurrentStep = 460
                                                    GetRowRight(tempTableRight, tempRowRight)
                                                Else
                                                    ' Otherwise the left row is the unmatched one, and
                                                    ' RightBigger queues it for the right folder unless
                                                    ' only the left folder may change. A CompareTo
                                                    ' result of 0 for unequal values, possible with
                                                    ' culture-equal strings, also lands here.
                                                    If SyncDirection <> FTSyncDirection.RightToLeft Then
                                                        If Not ctUtils Is Nothing Then
                                                            CurrentStep = 464
                                                            SetCompanyName(FolderLeftDefaultItemType, tempRowLeft(Columns.Length - 7), "", CompanyNameLeft, CompanyNameRight)
                                                            CurrentStep = 465
                                                            NormalizeValues(SensitivityLeft, tempRowLeft(Columns.Length - 6), CategoriesLeft, tempRowLeft(Columns.Length - 5), tempRowLeft(2))
                                                            CurrentStep = 470
                                                            RightBigger(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, ctUtils.HrArrayToString(tempRowLeft(0)), NormalizeDate(tempRowLeft(1)), tempRowLeft(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityLeft, CategoriesLeft, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, NormalizeDate(tempRowLeft(Columns.Length - 3)), tempRowLeft(Columns.Length - 4), CompanyNameLeft, NormalizeMessageClass(tempRowLeft(Columns.Length - 2)), IIf((tempRowLeft(Columns.Length - 1) And 1) = 1, 0, 1))
                                                        Else
                                                            Throw New Exception("MAPIUtils Is Nothing")
                                                        End If
                                                    End If
                                                    CurrentStep = 480
                                                    GetRowLeft(tempTableLeft, tempRowLeft)
                                                End If
                                                ' Once a string column has decided the order, later
                                                ' columns are no longer compared.
                                                Exit For
                                            End If

                                            CurrentStep = 490
                                            ' Non-string values of the same type, such as dates or
                                            ' numbers, are compared with the late-bound > operator
                                            ' and then handled exactly like strings.
                                            If tempRowLeft(i) > tempRowRight(i) Then
                                                If SyncDirection <> FTSyncDirection.LeftToRight Then
                                                    If Not ctUtils Is Nothing Then
                                                        CurrentStep = 494
                                                        SetCompanyName(FolderLeftDefaultItemType, "", tempRowRight(Columns.Length - 7), CompanyNameLeft, CompanyNameRight)
                                                        CurrentStep = 495
                                                        NormalizeValues(SensitivityRight, tempRowRight(Columns.Length - 6), CategoriesRight, tempRowRight(Columns.Length - 5), tempRowRight(2))
                                                        CurrentStep = 500
                                                        LeftBigger(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, ctUtils.HrArrayToString(tempRowRight(0)), NormalizeDate(tempRowRight(1)), tempRowRight(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityRight, CategoriesRight, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, NormalizeDate(tempRowRight(Columns.Length - 3)), tempRowRight(Columns.Length - 4), CompanyNameRight, NormalizeMessageClass(tempRowRight(Columns.Length - 2)), IIf((tempRowRight(Columns.Length - 1) And 1) = 1, 0, 1))
                                                    Else
                                                        Throw New Exception("MAPIUtils Is Nothing")
                                                    End If
                                                End If
                                                CurrentStep = 510
                                                GetRowRight(tempTableRight, tempRowRight)
                                                Exit For
                                            Else
                                                If SyncDirection <> FTSyncDirection.RightToLeft Then
                                                    If Not ctUtils Is Nothing Then
                                                        CurrentStep = 514
                                                        SetCompanyName(FolderLeftDefaultItemType, tempRowLeft(Columns.Length - 7), "", CompanyNameLeft, CompanyNameRight)
                                                        CurrentStep = 515
                                                        NormalizeValues(SensitivityLeft, tempRowLeft(Columns.Length - 6), CategoriesLeft, tempRowLeft(Columns.Length - 5), tempRowLeft(2))
                                                        CurrentStep = 520
                                                        RightBigger(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, ctUtils.HrArrayToString(tempRowLeft(0)), NormalizeDate(tempRowLeft(1)), tempRowLeft(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityLeft, CategoriesLeft, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, NormalizeDate(tempRowLeft(Columns.Length - 3)), tempRowLeft(Columns.Length - 4), CompanyNameLeft, NormalizeMessageClass(tempRowLeft(Columns.Length - 2)), IIf((tempRowLeft(Columns.Length - 1) And 1) = 1, 0, 1))
                                                    Else
                                                        Throw New Exception("MAPIUtils Is Nothing")
                                                    End If
                                                End If
                                                CurrentStep = 530
                                                GetRowLeft(tempTableLeft, tempRowLeft)
                                                Exit For
                                            End If
                                        End If

                                        ' Reached only when the two types differ and no
                                        ' empty-versus-missing match applied. Both rows are
                                        ' skipped, and nothing is queued for either.
                                        CurrentStep = 920
                                        GetRowLeft(tempTableLeft, tempRowLeft)
                                        CurrentStep = 930
                                        GetRowRight(tempTableRight, tempRowRight)
                                        Exit For
                                    End If
#If DEBUG Then
                                    WriteToLogIfNeed(vbTab & "Done", LogEntriesEnum.fDebug)
#End If
                                    ' Cancellation is checked after each compared column.
                                    If Me.CancellationPending = True Then Exit Sub
                                Next
                                CurrentStep = 940
                                ' One progress step per pass of the loop, which is one row
                                ' consumed in the unmatched cases.
                                ProgressValue += ProgressStep
                                CurrentStep = 950
                                ProgressPlus(ProgressValue)
                                If Me.CancellationPending = True Then Exit Sub
                            Loop

                            '---------------- OTHER CASES -----------------------------------

                            CurrentStep = 960
                            ' Only one table can still have rows at this point. Remaining left
                            ' rows have no right partner and go to RightBigger unless only the
                            ' left folder may change. They are read through regardless, so
                            ' progress still completes.
                            If tempRowRight Is Nothing And Not tempRowLeft Is Nothing Then
                                CurrentStep = 970
                                Do While Not tempRowLeft Is Nothing
                                    If SyncDirection <> FTSyncDirection.RightToLeft Then
                                        If Not ctUtils Is Nothing Then
                                            CurrentStep = 980
                                            SetCompanyName(FolderLeftDefaultItemType, tempRowLeft(Columns.Length - 7), "", CompanyNameLeft, CompanyNameRight)
                                            CurrentStep = 990
                                            NormalizeValues(SensitivityLeft, tempRowLeft(Columns.Length - 6), CategoriesLeft, tempRowLeft(Columns.Length - 5), tempRowLeft(2))
                                            CurrentStep = 1000
                                            RightBigger(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, ctUtils.HrArrayToString(tempRowLeft(0)), NormalizeDate(tempRowLeft(1)), tempRowLeft(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityLeft, CategoriesLeft, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, NormalizeDate(tempRowLeft(Columns.Length - 3)), tempRowLeft(Columns.Length - 4), CompanyNameLeft, NormalizeMessageClass(tempRowLeft(Columns.Length - 2)), IIf((tempRowLeft(Columns.Length - 1) And 1) = 1, 0, 1))
                                        Else
                                            Throw New Exception("MAPIUtils Is Nothing")
                                        End If
                                    End If
                                    CurrentStep = 1100
                                    GetRowLeft(tempTableLeft, tempRowLeft)
                                    CurrentStep = 1110
                                    ProgressValue += ProgressStep
                                    CurrentStep = 1120
                                    ProgressPlus(ProgressValue)
                                    If Me.CancellationPending = True Then Exit Sub
                                Loop
                                CurrentStep = 1130

                            ElseIf tempRowLeft Is Nothing And Not tempRowRight Is Nothing Then
                                CurrentStep = 1140
                                ' Remaining right rows go to LeftBigger unless only the right
                                ' folder may change, and are read through in the same way.
                                Do While Not tempRowRight Is Nothing
                                    If SyncDirection <> FTSyncDirection.LeftToRight Then
                                        If Not ctUtils Is Nothing Then
                                            CurrentStep = 1150
                                            SetCompanyName(FolderLeftDefaultItemType, "", tempRowRight(Columns.Length - 7), CompanyNameLeft, CompanyNameRight)
                                            CurrentStep = 1160
                                            NormalizeValues(SensitivityRight, tempRowRight(Columns.Length - 6), CategoriesRight, tempRowRight(Columns.Length - 5), tempRowRight(2))
                                            CurrentStep = 1170
                                            LeftBigger(RdoFolderLeft.FolderPath, RdoFolderLeft.DefaultItemType, ctUtils.HrArrayToString(tempRowRight(0)), NormalizeDate(tempRowRight(1)), tempRowRight(2), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SensitivityRight, CategoriesRight, CategoriesSettings, PrivateSync, CategoriesSync, CategoriesString, ifconflict, NormalizeDate(tempRowRight(Columns.Length - 3)), tempRowRight(Columns.Length - 4), CompanyNameRight, NormalizeMessageClass(tempRowRight(Columns.Length - 2)), IIf((tempRowRight(Columns.Length - 1) And 1) = 1, 0, 1))
                                        Else
                                            Throw New Exception("MAPIUtils Is Nothing")
                                        End If
                                    End If

                                    CurrentStep = 1180
                                    GetRowRight(tempTableRight, tempRowRight)
                                    CurrentStep = 1190
                                    ProgressValue += ProgressStep
                                    CurrentStep = 1200
                                    ProgressPlus(ProgressValue)
                                    If Me.CancellationPending = True Then Exit Do
                                Loop
                            End If
                        End If
                    End If
                End If
            End If
#If DEBUG Then
            WriteToLogIfNeed("End Normal Sync", LogEntriesEnum.fDebug)
            WriteToLogIfNeed("", LogEntriesEnum.fDebug)
#End If
        Catch ex As Exception
            ' The exception is logged with its message and the pair stops. Entries queued so far
            ' remain, and Sync returns normally.
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FTMainSync_Sync()")
            End If
        Finally
            ' Releases the COM tables, rows and utility object. It then forces a collection and
            ' waits for finalizers, so wrappers that became unreachable are finalized before the
            ' next pair. This also runs on every early Exit Sub after a cancellation.
            ReleaseComObject(tempRowLeft)
            ReleaseComObject(tempRowRight)
            ReleaseComObject(tempTableLeft)
            ReleaseComObject(tempTableRight)
            ReleaseComObject(ctUtils)
            tempRowLeft = Nothing
            tempRowRight = Nothing
            sortableFlagsAscending = Nothing
            sortCriterion = Nothing
            Columns = Nothing
            tempTableLeft = Nothing
            tempTableRight = Nothing
            ctUtils = Nothing
            CategoriesSettings = Nothing
            CategoriesLeft = Nothing
            CategoriesRight = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Copies form-description hidden items from RdoFolder1 into Rdofolder2 when Rdofolder2 has
    ''' none with the same value in the compared property. The scan finishes before any copy is
    ''' made, so every check runs against Rdofolder2's hidden items as they were at the start.
    ''' Errors are logged and not rethrown.
    ''' </summary>
    Private Sub SyncCustomForms(ByRef RdoFolder1 As Redemption.RDOFolder, ByRef Rdofolder2 As Redemption.RDOFolder)
        Dim item1 As Object = Nothing
        Dim item2 As Object = Nothing
        Dim tempIsPresent As Boolean
        Dim formsCollection As New Collection
        Try
            Dim i As Integer = 100

            For Each item1 In RdoFolder1.HiddenItems()
                i = 110
                ' Only hidden items with this message class are considered, on either side.
                If item1.MessageClass.Equals("IPM.Microsoft.FolderDesign.FormsDescription") Then
                    i = 120
                    tempIsPresent = False
                    i = 130

                    ' Rdofolder2's hidden items are walked again for every candidate from
                    ' RdoFolder1. The first item with an equal value ends the inner loop.
                    For Each item2 In Rdofolder2.HiddenItems()
                        i = 140

                        If item2.MessageClass.Equals("IPM.Microsoft.FolderDesign.FormsDescription") Then
                            i = 150
                            If item1.Fields(805371934).Equals(item2.Fields(805371934)) Then
                                tempIsPresent = True
                                Exit For
                            End If
                        End If
                    Next

                    i = 160
                    If tempIsPresent = False Then
                        ' Keyed by entry ID, so each form is queued at most once.
                        If Not formsCollection.Contains(item1.EntryID) Then
                            formsCollection.Add(item1, item1.EntryID)
                        End If
                    End If
                    item1 = Nothing
                End If
                ' Cancellation is checked per hidden item. Cancelling before the copy phase means
                ' nothing is copied.
                If Me.CancellationPending = True Then Exit For
            Next
            If Me.CancellationPending = True Then Exit Sub

            i = 170
            ' Copy phase. A failing copy jumps to the Catch, so the forms after it in the
            ' collection are not copied.
            For Each item1 In formsCollection
                i = 180
                item1.CopyTo(Rdofolder2)
                If Me.CancellationPending = True Then Exit For
            Next

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_SyncCustomForms()")
            End If
        Finally
            ReleaseComObject(item1)
            ReleaseComObject(item2)
            item1 = Nothing
            item2 = Nothing
            formsCollection = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Fills both company-name outputs only for item types 2 and 7. For other types they are left
    ''' untouched, and in Sync they keep their starting empty strings. A missing value arrives as
    ''' the MAPI_E_NOT_FOUND integer and turns into its decimal text when assigned to a String;
    ''' matching it against MAPI_E_NOT_FOUND.ToString clears it. Callers pass "" for the side
    ''' without a row. Errors are logged and rethrown.
    ''' </summary>
    Private Sub SetCompanyName(ByVal DefaultItemType As Long, ByVal RowLeft As Object, ByVal RowRight As Object, _
                               ByRef tmpCompanyNameLeft As String, ByRef tmpCompanyNameRight As String)
        Dim Step1 As Integer
        Try
            If DefaultItemType = 2 Or DefaultItemType = 7 Then
                Step1 = 428
                tmpCompanyNameLeft = RowLeft

                If tmpCompanyNameLeft = MAPI_E_NOT_FOUND.ToString Then
                    tmpCompanyNameLeft = ""
                End If

                Step1 = 429
                tmpCompanyNameRight = RowRight
                If tmpCompanyNameRight = MAPI_E_NOT_FOUND.ToString Then
                    tmpCompanyNameRight = ""
                End If
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_SetCompanyName()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_SetCompanyName()")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the row's sensitivity into Sensitivity, turning MAPI_E_NOT_FOUND into 0. A subject
    ''' that is a missing-property integer becomes "". Categories that are an integer become a fresh
    ''' one-element array; otherwise the row's value is used as is. Errors are logged and rethrown,
    ''' which ends the pair in Sync.
    ''' </summary>
    Private Sub NormalizeValues(ByRef Sensitivity As Long, ByRef tempRowSensitivity As Long, _
    ByRef Categories As Object, ByRef tempRowCategories As Object, ByRef Subject As Object)
        Try
            Sensitivity = tempRowSensitivity
            If Sensitivity = MAPI_E_NOT_FOUND Then
                Sensitivity = 0
            End If

            If TypeName(Subject) = "Integer" Then
                Subject = ""
            End If
            If TypeName(tempRowCategories) = "Integer" Then
                ReDim Categories(0)
            Else
                Categories = tempRowCategories
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_NormalizeValues()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_NormalizeValues()")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the value as a Date when the column held a date, and the sentinel #1/1/4501#
    ''' otherwise, the same date the merge loop treats as empty. Example: a missing date column,
    ''' which arrives as the MAPI_E_NOT_FOUND integer, becomes #1/1/4501#. Errors are logged and
    ''' rethrown.
    ''' </summary>
    Private Function NormalizeDate(ByRef myDate As Object) As Date
        Try
            If TypeName(myDate) = "Date" Then
                Return CType(myDate, Date)
            Else
                Return #1/1/4501#
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_NormalizeDate()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_NormalizeDate()")
        End Try
    End Function

    ''' <summary>
    ''' Returns the column as a string, or "" when it holds anything else, such as a
    ''' missing-property code. Unlike the other normalizers it returns "" after an error instead of
    ''' rethrowing.
    ''' </summary>
    Private Function NormalizeMessageClass(ByVal MessageClass As Object) As String
        Try
            If TypeName(MessageClass) = "String" Then
                Return CType(MessageClass, String)
            Else
                Return ""
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_NormalizeMessageClass()")
            End If
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the tblFolders ID for this left/right pair within SyncID. An existing row is marked
    ''' Active = 1; otherwise a new active row is inserted. The entry IDs are bound as parameters,
    ''' and SyncID is a Long, so concatenating it inserts only digits and a possible minus sign.
    ''' Each call opens and closes its own connection in Finally. On any failure the error is logged
    ''' and rethrown as a general exception.
    ''' </summary>
    Public Function UpdateTblFolder(ByVal EntryIDLeft As String, ByVal EntryIDRight As String, ByVal SyncID As Long) As Long
        Dim tempReader As SQLite.SQLiteDataReader
        Dim tempSQLCommand As New SQLite.SQLiteCommand
        Dim SQLConnection As SQLite.SQLiteConnection
        Dim i As Integer

        Try
            SQLConnection = FTDbProvider.GetSQLConnection

            ' The connection comes from FTDbProvider and is opened here only if it is not open
            ' already. Finally closes and disposes it.
            If SQLConnection.State <> ConnectionState.Open Then
                SQLConnection.Open()
            End If

            If Not SQLConnection Is Nothing Then
                i = 100
                tempSQLCommand = SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not tempSQLCommand Is Nothing Then
                With tempSQLCommand
                    i = 220
                    .CommandText = "SELECT ID FROM tblFolders WHERE EntryID1 = @EntryID1 AND EntryID2 = @EntryID2 AND SyncID = " & SyncID
                    .Parameters.AddWithValue("@EntryID1", EntryIDLeft)
                    .Parameters.AddWithValue("@EntryID2", EntryIDRight)
                    i = 230
                    tempReader = .ExecuteReader
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not tempReader Is Nothing Then
                i = 250
                ' An existing pair row is reused, so items recorded in earlier runs keep their
                ' FolderID. Only the first matching row is read.
                If tempReader.Read Then
                    i = 260
                    UpdateTblFolder = tempReader.GetInt64(0)
                    i = 270
                    tempReader.Close()
                    If Not tempSQLCommand Is Nothing Then
                        With tempSQLCommand
                            i = 280
                            .Parameters.Clear()
                            .CommandText = "UPDATE tblFolders SET Active = " & 1 & " WHERE ID = " & UpdateTblFolder
                            i = 290
                            tempReader = .ExecuteReader
                        End With
                    Else
                        Throw New Exception("SQLCommand Is Nothing")
                    End If
                Else
                    i = 300
                    tempReader.Close()
                    i = 310
                    ' A new command is used so that the two parameters already added to the SELECT
                    ' command are not added a second time.
                    tempSQLCommand = SQLConnection.CreateCommand
                    i = 320
                    If Not tempSQLCommand Is Nothing Then
                        i = 330
                        With tempSQLCommand
                            i = 340
                            .CommandText = "INSERT INTO tblFolders (EntryID1, EntryID2, SyncID, Active) VALUES(@EntryID1, @EntryID2, '" & _
                                           SyncID & "', '" & 1 & "')"
                            .Parameters.AddWithValue("@EntryID1", EntryIDLeft)
                            .Parameters.AddWithValue("@EntryID2", EntryIDRight)
                            i = 350
                            .ExecuteNonQuery()
                            i = 360
                            ' last_insert_rowid returns the rowid just inserted on this
                            ' connection, and it is read as the new ID. If nothing can be read,
                            ' the function returns its default 0.
                            .CommandText = "SELECT last_insert_rowid();"
                            i = 370
                            tempReader = .ExecuteReader
                            If Not tempReader Is Nothing Then
                                i = 387
                                If tempReader.Read Then
                                    i = 390
                                    UpdateTblFolder = tempReader.GetInt64(0)
                                End If
                                i = 400
                                tempReader.Close()
                            End If
                        End With
                    End If
                End If
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_UpdateTblFolder()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_UpdateTblFolder()")
        Finally
            If Not SQLConnection Is Nothing Then
                If Not SQLConnection.State = ConnectionState.Closed Then SQLConnection.Close()
                SQLConnection.Dispose()
            End If
            tempReader = Nothing
            tempSQLCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists tblItems pairs of this folder whose item on this side is gone. It merges the folder's
    ''' items, sorted by entry ID, with the stored rows for FolderID, ordered by this side's entry
    ''' ID. Each stored row without a matching item is recorded as an FTDeletedItem in
    ''' delCollection. Nmb 1 reads the left columns, any other value the right ones. Errors are
    ''' logged but not rethrown, and whatever was collected stays.
    ''' </summary>
    Private Sub SearchDeletes(ByRef Folder As Redemption.RDOFolder, ByRef delCollection As Collection, _
    ByVal Nmb As Integer, ByVal FolderID As Long)
        Dim tempTable As New Redemption.MAPITable
        Dim Columns(0) As Integer
        Dim tempRow As System.Array = Nothing
        Dim ctUtils As New Redemption.MAPIUtils

        Dim tempReader As SQLite.SQLiteDataReader
        Dim tempSQLCommand As New SQLite.SQLiteCommand
        Dim SQLConnection As SQLite.SQLiteConnection
        Dim tempEntryID As String
        Dim i As Integer
        Dim RecCount As Long
        Dim TotalItemsToProgress As Long
        Dim ProgressStep As Double
        Dim ProgressValue As Double

        Dim finalCommandText As String
        Dim delItem As FTDeletedItem = Nothing
        Try
            SQLConnection = FTDbProvider.GetSQLConnection()

            If SQLConnection.State <> ConnectionState.Open Then
                SQLConnection.Open()
            End If

            i = 110
            If Not tempTable Is Nothing Then
                i = 120
                If Not Folder Is Nothing Then
                    i = 130
                    ' No filter is applied to this table, so an item counts as present even when
                    ' the sync filter would exclude it.
                    tempTable = Folder.Items.MAPITable
                Else
                    i = 140
                    Throw New Exception("Folder is Nothing")
                End If
            Else
                i = 180
                Throw New Exception("tempTable is Nothing")
            End If

            'define columns
            i = 162
            Columns(0) = 268370178 'entryID

            With tempTable
                i = 164
                .Columns = Columns
                i = 166
                ' Sorted by entry ID so the table can be walked in step with the ordered SQL rows
                ' below.
                .Sort(268370178, False)
                i = 170
                .goToFirst()
            End With

            i = 190
            If Not tempTable Is Nothing Then
                i = 200
                tempRow = tempTable.GetRow()
            Else
                i = 210
                Throw New Exception("tempTable is Nothing")
            End If

            i = 220

            If Not SQLConnection Is Nothing Then
                i = 230
                tempSQLCommand = SQLConnection.CreateCommand
            Else
                i = 240
                Throw New Exception("SQLConnection Is Nothing")
            End If
            i = 241
            ' ORDER BY 1 sorts by the first selected column, which in the row query is this side's
            ' entry ID. In the count query it has no effect on the single result.
            finalCommandText = " FROM tblItems WHERE FolderID = " & FolderID & " ORDER BY 1 ASC"
            i = 242
            If Not tempSQLCommand Is Nothing Then
                i = 243
                With tempSQLCommand
                    i = 244
                    ' Number of stored pair rows, used only to size the progress steps.
                    .CommandText = "SELECT Count(EntryID1)" & finalCommandText
                    i = 245
                    tempReader = .ExecuteReader
                End With
                i = 246
                If Not tempReader Is Nothing Then
                    i = 247
                    With tempReader
                        i = 248
                        .Read()
                        i = 249
                        If .HasRows Then
                            i = 250
                            RecCount = .GetInt32(0)
                        End If
                        i = 251
                        .Close()
                    End With
                End If
                i = 260
                With tempSQLCommand
                    i = 270
                    ' Column 0 is this side's entry ID, column 1 the other side's subject, and
                    ' column 2 the other side's entry ID, which becomes the pair entry ID and the
                    ' collection key.
                    If Nmb = 1 Then
                        i = 280
                        .CommandText = "SELECT EntryID1, Subject2, EntryID2 " & finalCommandText
                    Else
                        i = 290
                        .CommandText = "SELECT EntryID2, Subject1, EntryID1 " & finalCommandText
                    End If
                    i = 300
                    tempReader = .ExecuteReader
                    i = 310
                    .Dispose()
                End With
                i = 320
                If Not tempReader Is Nothing Then
                    i = 330
                    tempReader.Read()
                End If
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If
            If Me.CancellationPending = False Then

                i = 362
                TotalItemsToProgress = RecCount
                i = 361
                If TotalItemsToProgress > 0 Then
                    i = 365
                    ' This scan spreads 10 progress units over the stored rows. Example: 50 rows
                    ' give 0.2 units each. With the 80 units of the main merge, a two-way run with
                    ' both delete scans reaches 100.
                    ProgressStep = 10 / TotalItemsToProgress
                Else
                    i = 366
                    ' With no stored rows, all 10 units are added at once without an event. The
                    ' next ProgressPlus call clamps and reports them.
                    Me.ProgressBarValue += 10
                End If
                i = 350
                If Not tempReader Is Nothing Then
                    i = 360
                    With tempReader
                        i = 370
                        Do While Not tempRow Is Nothing And .HasRows
                            i = 375
                            tempEntryID = .GetString(0)
                            i = 380
                            ' Equal IDs mean the stored item still exists, so the folder row and
                            ' the stored row both advance.
                            If ctUtils.HrArrayToString(tempRow(0)) = tempEntryID Then
                                i = 390
                                If Not tempTable Is Nothing Then
                                    i = 400
                                    tempRow = tempTable.GetRow()
                                End If
                                i = 410
                                .Read()
                                i = 415
                                ProgressValue += ProgressStep
                                i = 417
                                ProgressPlus(ProgressValue)
                            Else
                                i = 420
                                ' The folder's ID is greater, so the stored ID would have appeared
                                ' earlier in the sorted folder table. It did not, which means the
                                ' item was deleted from this folder.
                                If ctUtils.HrArrayToString(tempRow(0)) > tempEntryID Then
                                    i = 430
                                    If Not delCollection Is Nothing Then
                                        i = 431
                                        delItem = New FTDeletedItem
                                        delItem.FolderPath = Folder.FolderPath
                                        delItem.DefaultItemType = Folder.DefaultItemType
                                        i = 432
                                        delItem.DeletedItemEntryID = tempEntryID
                                        i = 435
                                        delItem.PairItemEntryID = .GetString(2)
                                        i = 433
                                        delItem.Subject = .GetString(1)
                                        i = 434
                                        delItem.FolderID = FolderID
                                        i = 437
                                        delItem.FolderEntryID = Folder.EntryID
                                        Try
                                            ' Keyed by the pair's entry ID, so a pair is recorded
                                            ' at most once in this collection. An error while
                                            ' adding is ignored.
                                            If Not delCollection.Contains(.GetString(2)) Then
                                                i = 446
                                                'If the item isnt there yet - add it
                                                delCollection.Add(delItem, .GetString(2))
                                            End If
                                        Catch

                                        End Try
                                        delItem = Nothing
                                    Else
                                        i = 450
                                        Throw New Exception("delCollection Is Nothing")
                                    End If
                                    i = 460
                                    ' Only the stored row advances, so the same folder row is
                                    ' compared with the next stored row.
                                    .Read()

                                    i = 490
                                    ProgressValue += ProgressStep
                                    i = 500
                                    ProgressPlus(ProgressValue)
                                Else
                                    ' The folder's ID is smaller: that item has no stored record
                                    ' yet. This is not a deletion, so only the folder row
                                    ' advances.
                                    i = 470
                                    If Not tempTable Is Nothing Then
                                        i = 480
                                        tempRow = tempTable.GetRow()
                                    End If
                                End If
                            End If
                            If Me.CancellationPending = True Then Exit Sub
                        Loop

                        '------------------ OTHER CASES -----------------------------------------

                        i = 505
                        ' When the folder table runs out first, every remaining stored row has no
                        ' item left and is recorded as deleted.
                        If tempRow Is Nothing And .HasRows Then
                            i = 507
                            Do While .HasRows
                                i = 510
                                If Not delCollection Is Nothing Then
                                    i = 509
                                    tempEntryID = .GetString(0)
                                    i = 511
                                    delItem = New FTDeletedItem
                                    delItem.FolderPath = Folder.FolderPath
                                    delItem.DefaultItemType = Folder.DefaultItemType
                                    i = 512
                                    delItem.DeletedItemEntryID = tempEntryID
                                    i = 513
                                    delItem.Subject = .GetString(1)
                                    i = 514
                                    delItem.PairItemEntryID = .GetString(2)
                                    i = 515
                                    delItem.FolderID = FolderID
                                    i = 517
                                    delItem.FolderEntryID = Folder.EntryID

                                    If Not delCollection.Contains(.GetString(2)) Then
                                        i = 520
                                        'If the item isnt there yet - add it
                                        delCollection.Add(delItem, .GetString(2))
                                    End If
                                    delItem = Nothing
                                Else
                                    i = 530
                                    Throw New Exception("delCollection Is Nothing")
                                End If

                                i = 540
                                .Read()

                                i = 550
                                ProgressValue += ProgressStep
                                i = 560
                                ProgressPlus(ProgressValue)
                                If Me.CancellationPending = True Then Exit Sub
                            Loop
                        End If
                    End With
                End If
            End If

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_SearchDeletes()")
            End If
        Finally
            ' Closes this method's own connection, releases the COM objects, and forces a
            ' collection as Sync does.
            If Not SQLConnection Is Nothing Then
                If Not SQLConnection.State = ConnectionState.Closed Then SQLConnection.Close()
                SQLConnection.Dispose()
            End If
            ReleaseComObject(delItem)
            ReleaseComObject(tempTable)
            ReleaseComObject(tempRow)
            ReleaseComObject(ctUtils)
            delItem = Nothing
            tempTable = Nothing
            Columns = Nothing
            tempReader = Nothing
            tempSQLCommand = Nothing
            tempRow = Nothing
            ctUtils = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the next left row into the caller's variable; it becomes Nothing when the table is
    ''' exhausted, which ends Sync's loops. A failure is logged and rethrown, which ends the pair in
    ''' Sync.
    ''' </summary>
    Private Sub GetRowLeft(ByRef tempTableLeft As Object, ByRef tempRowLeft As Object)
        Try
            If Not tempTableLeft Is Nothing Then
                tempRowLeft = tempTableLeft.GetRow()
            Else
                Throw New Exception("tempTableLeft Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_GetRowLeft()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_GetRowLeft()")
        End Try
    End Sub

    ''' <summary>
    ''' Right-side counterpart of GetRowLeft, with the same end-of-table and error behaviour.
    ''' </summary>
    Private Sub GetRowRight(ByRef tempTableRight As Object, ByRef tempRowRight As Object)
        Try
            If Not tempTableRight Is Nothing Then
                tempRowRight = tempTableRight.GetRow()
            Else
                Throw New Exception("tempTableRight Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_GetRowRight()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_GetRowRight()")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the column list and sort criteria for the folder's item type from the settings.
    ''' Column 0 is the entry ID, column 1 a modification time and column 2 the first key, followed
    ''' by the optional keys and a tail whose last seven columns Sync reads by offset. Sort criteria
    ''' hold the keys plus one fixed column, and SortOrders gets the same length with all flags
    ''' False. Item types outside 0 to 6 leave the arrays unchanged. Errors are logged and rethrown.
    ''' </summary>
    Private Sub DefineFolderType(ByRef Folder As Redemption.RDOFolder, ByRef Columns() As Integer, _
    ByRef SortCriterias() As Integer, ByRef SortOrders() As Boolean)
        Dim i As Short = -1
        Dim CurrentStep As Integer

        Try
            Select Case Folder.DefaultItemType

                     '--------------------- APPOINTMENTS -------------------------------
                Case 1
                    With SettingsFormSettings.Default
                        CurrentStep = 140
                        ' Example: with start and end both on, Columns has 12 entries and
                        ' SortCriterias has 5: subject, start, end, the fixed named property added
                        ' below, and the fixed closing column.
                        ReDim Columns(9 + .AppStart + .AppEnd)
                        CurrentStep = 150
                        ReDim SortCriterias(2 + .AppStart + .AppEnd)
                        CurrentStep = 160
                        Columns(0) = 268370178 'entryID
                        CurrentStep = 170
                        Columns(1) = 805830720 'datetime
                        CurrentStep = 180
                        Columns(2) = 3604510 '"Subject"
                        CurrentStep = 190
                        SortCriterias(0) = 3604510 '"Subject"
                        CurrentStep = 200
                        If Not Folder Is Nothing Then
                            i = 3
                            CurrentStep = 205
                            If .AppStart = 1 Then
                                CurrentStep = 210
                                ' GetIDsFromNames resolves the named property within this folder's
                                ' store, so the tag can differ between folders. The Or fills in
                                ' the type bits the table needs.
                                Columns(i) = (Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", &H820D)) Or &H40
                                CurrentStep = 220
                                ' Sort slot i - 2 lines up with column i, because column 2 is sort
                                ' slot 0.
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If
                            CurrentStep = 225
                            If .AppEnd = 1 Then
                                CurrentStep = 230
                                Columns(i) = (Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", &H820E)) Or &H40
                                CurrentStep = 240
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If

                            CurrentStep = 250
                            ' This named property is always present, both as a key and as the last
                            ' compared column, which sits at Length - 7.
                            Columns(i) = Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", &H8217) Or &H3
                            CurrentStep = 260
                            SortCriterias(i - 2) = Columns(i)
                            i += 1
                            CurrentStep = 255
                            ' The fixed column that closes the sort criteria. In the tail it sits
                            ' at Length - 6, which Sync reads as sensitivity.
                            Columns(i) = 3538947
                            CurrentStep = 256
                            SortCriterias(i - 2) = 3538947
                            i += 1
                            CurrentStep = 257
                            ' Keywords sits at Length - 5, the offset Sync passes to
                            ' NormalizeValues as categories.
                            Columns(i) = Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E
                            i += 1
                            CurrentStep = 258
                            ' Sits at Length - 4; Sync passes this value to the classifiers as
                            ' Status.
                            Columns(i) = 268304387
                            i += 1
                            CurrentStep = 259
                            ' Sits at Length - 3; Sync converts this value to GMT and passes it as
                            ' the filter date.
                            Columns(i) = Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", &H8236) Or &H40
                            i += 1
                            CurrentStep = 261
                            Columns(i) = 1703966
                            i += 1
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
                        CurrentStep = 195
                        ' Last column. Sync tests bit 1 of this value to derive the unread flag.
                        Columns(i) = 235339779
                        CurrentStep = 270
                        ' ReDim gives one sort flag per sort criterion, all False.
                        ReDim SortOrders(2 + .AppStart + .AppEnd)
                        CurrentStep = 300
                    End With

                    '--------------------- CONTACTS -------------------------------
                Case 2
                    With SettingsFormSettings.Default
                        ' Example: with neither option there are 10 columns: FileAs at 2, the
                        ' fixed company name at 3 (Length - 7), then the fixed tail. The sort
                        ' criteria are FileAs and the fixed closing column.
                        ReDim Columns(9 + .ContactCompany + .ContactEmail)
                        CurrentStep = 340
                        ReDim SortCriterias(1 + .ContactCompany + .ContactEmail)
                        CurrentStep = 350
                        Columns(0) = 268370178 'entryID
                        CurrentStep = 360
                        Columns(1) = 805830720 'datetime
                        CurrentStep = 370
                        Columns(2) = 805371934 '"FileAs"
                        CurrentStep = 380
                        SortCriterias(0) = 805371934 ' "FileAs"
                        i = 3

                        ' The optional company-name key comes before the email key and is both
                        ' compared and sorted. A second, fixed company-name column follows the
                        ' options, and that one is what Sync reads by offset.
                        CurrentStep = 385
                        ' Company name
                        If .ContactCompany = 1 Then
                            CurrentStep = 390
                            Columns(i) = 974520350 '"CompanyName"
                            CurrentStep = 400
                            SortCriterias(i - 2) = Columns(i)
                            i += 1
                        End If

                        If Not Folder Is Nothing Then
                            CurrentStep = 405
                            If .ContactEmail <> 0 Then
                                CurrentStep = 410
                                Columns(i) = Folder.GetIDsFromNames("{00062004-0000-0000-C000-000000000046}", &H8083) Or &H1E
                                CurrentStep = 420
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
                        ' Company name
                        CurrentStep = 422
                        ' Fixed company-name column at Length - 7. It is not a sort key, which is
                        ' why its slot is skipped in the sort mapping below.
                        Columns(i) = 974520350 '"CompanyName"
                        i += 1

                        CurrentStep = 425
                        Columns(i) = 3538947
                        CurrentStep = 426
                        ' Uses slot i - 3 instead of i - 2, because the fixed company-name column
                        ' took a column index but no sort slot. Example: with no options, column 4
                        ' maps to sort slot 1.
                        SortCriterias(i - 3) = 3538947
                        i += 1

                        CurrentStep = 429
                        Columns(i) = Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E
                        i += 1

                        CurrentStep = 432
                        Columns(i) = 268304387
                        i += 1

                        CurrentStep = 433
                        ' Sits at Length - 3 for contacts, so the modification time doubles as the
                        ' filter date.
                        Columns(i) = 805830720 ' PR_LAST_MODIFICATION_TIME
                        i += 1

                        CurrentStep = 434
                        Columns(i) = 1703966
                        i += 1

                        CurrentStep = 436
                        Columns(i) = 235339779
                        CurrentStep = 430
                        ReDim SortOrders(1 + .ContactCompany + .ContactEmail)
                        CurrentStep = 440
                    End With

                    '--------------------- TASKS -------------------------------
                Case 3
                    With SettingsFormSettings.Default
                        ' Tasks: due, start and status are the optional keys, in that order.
                        ' Example with none: 9 columns, Length - 7 is the subject, so only the
                        ' subject is compared.
                        ReDim Columns(8 + .TaskStatus + .TaskStart + .TaskDue)
                        CurrentStep = 480
                        ReDim SortCriterias(1 + .TaskStatus + .TaskStart + .TaskDue)
                        CurrentStep = 490
                        Columns(0) = 268370178 'entryID
                        CurrentStep = 500
                        Columns(1) = 805830720 'datetime("PR_LAST_MODIFICATION_TIME")
                        CurrentStep = 510
                        Columns(2) = 3604510 'Subject
                        CurrentStep = 520
                        SortCriterias(0) = 3604510 'Subject
                        CurrentStep = 530
                        If Not Folder Is Nothing Then
                            i = 3
                            CurrentStep = 353
                            If .TaskDue = 1 Then
                                '"DueDate"
                                CurrentStep = 540
                                Columns(i) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", &H8105) Or &H40
                                CurrentStep = 550
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If

                            CurrentStep = 555
                            If .TaskStart = 1 Then
                                '"StartDate"
                                CurrentStep = 560
                                Columns(i) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", &H8104) Or &H40
                                CurrentStep = 570
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If

                            CurrentStep = 575
                            If .TaskStatus = 1 Then
                                '"Task Status" 
                                CurrentStep = 580
                                Columns(i) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", &H8101) Or &H3
                                CurrentStep = 590
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If
                            CurrentStep = 595
                            Columns(i) = 3538947
                            CurrentStep = 596
                            SortCriterias(i - 2) = 3538947
                            i += 1
                            CurrentStep = 597
                            Columns(i) = Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E
                            i += 1
                            CurrentStep = 598
                            ' The task-status property is added again as a fixed tail column at
                            ' Length - 4, which Sync passes to the classifiers as Status.
                            Columns(i) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", &H8101) Or &H3
                            i += 1
                            CurrentStep = 599
                            Columns(i) = 805830720 'PR_LAST_MODIFICATION_TIME
                            i += 1
                            CurrentStep = 601
                            Columns(i) = 1703966
                            i += 1
                            CurrentStep = 603
                            Columns(i) = 235339779
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
                        CurrentStep = 600
                        ReDim SortOrders(1 + .TaskStatus + .TaskStart + .TaskDue)
                        CurrentStep = 610
                    End With

                    '--------------------- JOURNAL -------------------------------
                Case 4
                    CurrentStep = 635
                    With SettingsFormSettings.Default
                        CurrentStep = 640
                        ' Journal: start, end and type are the optional keys, in that order. The
                        ' tail follows the same offsets as the other types.
                        ReDim Columns(8 + .JournalType + .JournalStart + .JournalEnd)
                        CurrentStep = 650
                        ReDim SortCriterias(1 + .JournalType + .JournalStart + .JournalEnd)
                        CurrentStep = 660
                        Columns(0) = 268370178 'entryID
                        CurrentStep = 670
                        Columns(1) = 805830720 'datetime
                        CurrentStep = 680
                        Columns(2) = 3604510 '"Subject"
                        CurrentStep = 690
                        SortCriterias(0) = 3604510 '"Subject"
                        If Not Folder Is Nothing Then
                            i = 3
                            CurrentStep = 695
                            If .JournalStart = 1 Then
                                'IntAdd
                                CurrentStep = 700
                                Columns(i) = (Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", &H8706)) Or &H40
                                CurrentStep = 710
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If
                            CurrentStep = 715
                            If .JournalEnd = 1 Then
                                'Datatime
                                CurrentStep = 720
                                Columns(i) = (Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", &H8708)) Or &H40
                                CurrentStep = 730
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If
                            CurrentStep = 735
                            If .JournalType <> 0 Then
                                'String8
                                CurrentStep = 740
                                Columns(i) = Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", &H8700) Or &H1E
                                CurrentStep = 750
                                SortCriterias(i - 2) = Columns(i)
                                i += 1
                            End If

                            CurrentStep = 755
                            Columns(i) = 3538947
                            CurrentStep = 757
                            SortCriterias(i - 2) = 3538947
                            i += 1

                            CurrentStep = 759
                            Columns(i) = Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E
                            i += 1
                            CurrentStep = 762
                            Columns(i) = 268304387
                            i += 1

                            CurrentStep = 763
                            ' Sits at Length - 3, so this named date is used as the filter date
                            ' for journal items.
                            Columns(i) = Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", 34566) Or &H40
                            i += 1

                            CurrentStep = 764
                            Columns(i) = 1703966
                            i += 1
                            CurrentStep = 765
                            Columns(i) = 235339779
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
                        CurrentStep = 760
                        ReDim SortOrders(1 + .JournalType + .JournalStart + .JournalEnd)
                        CurrentStep = 770
                    End With

                    '--------------------- NOTES -------------------------------
                Case 5
                    CurrentStep = 780
                    ' Notes use a fixed 10-column layout with no options. Subject appears at both
                    ' 2 and 3; with Length - 7 = 3, the subject is compared twice, and the tail
                    ' lands on the same offsets as for the other types.
                    ReDim Columns(9)
                    CurrentStep = 790
                    ReDim SortCriterias(1)
                    CurrentStep = 800
                    Columns(0) = 268370178 'entryID
                    CurrentStep = 810
                    Columns(1) = 805830720 'datetime
                    CurrentStep = 820
                    Columns(2) = 3604510 '"Subject"
                    CurrentStep = 824
                    Columns(3) = 3604510 '"Subject"
                    CurrentStep = 825
                    Columns(4) = 3538947
                    CurrentStep = 827
                    Columns(5) = 268304387
                    CurrentStep = 828
                    Columns(6) = 268304387
                    ' Name="<date last modified>"
                    CurrentStep = 829
                    Columns(7) = 805830720
                    CurrentStep = 831
                    Columns(8) = 1703966
                    CurrentStep = 822
                    Columns(9) = 235339779
                    CurrentStep = 830
                    ' Notes always use these two sort criteria, whatever the settings.
                    SortCriterias(0) = 268435486
                    SortCriterias(1) = 3538947
                    CurrentStep = 840
                    ReDim SortOrders(1)
                    CurrentStep = 850

                    '--------------------- EMALS -------------------------------
                Case 0
                    With SettingsFormSettings.Default

                        CurrentStep = 880
                        ' Mail: sender, then sent time, are the optional keys. Example with both:
                        ' 11 columns, comparing subject, sender and sent time at 2 to 4.
                        ReDim Columns(8 + .MailSent + .MailSender)
                        CurrentStep = 890
                        ReDim SortCriterias(1 + .MailSent + .MailSender)
                        CurrentStep = 900
                        Columns(0) = 268370178 'entryID
                        CurrentStep = 910
                        Columns(1) = 805830720 'datetime
                        CurrentStep = 920
                        Columns(2) = 3604510 '"Subject"
                        CurrentStep = 930
                        SortCriterias(0) = 3604510 '"Subject"
                        i = 3

                        CurrentStep = 935
                        If .MailSender = 1 Then
                            'skipping from
                            CurrentStep = 940
                            Columns(i) = 203358238
                            CurrentStep = 950
                            SortCriterias(i - 2) = 203358238
                            i += 1
                        End If
                        CurrentStep = 955
                        If .MailSent = 1 Then
                            'SentOn
                            CurrentStep = 960
                            Columns(i) = 3735616
                            CurrentStep = 970
                            SortCriterias(i - 2) = 3735616
                            i += 1
                        End If
                        CurrentStep = 975
                        Columns(i) = 3538947
                        CurrentStep = 977
                        SortCriterias(i - 2) = 3538947

                        i += 1
                        If Not Folder Is Nothing Then
                            CurrentStep = 979
                            Columns(i) = Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E
                        Else
                            Throw New Exception("Folder Is Nothing")
                        End If
                        i += 1
                        CurrentStep = 981
                        Columns(i) = 268304387
                        i += 1
                        CurrentStep = 982
                        ' Sits at Length - 3, so for mail this column, not column 1, is the filter
                        ' date.
                        Columns(i) = 235274304
                        i += 1
                        CurrentStep = 983
                        Columns(i) = 1703966
                        i += 1
                        CurrentStep = 985
                        Columns(i) = 235339779
                        CurrentStep = 980
                        ReDim SortOrders(1 + .MailSent + .MailSender)
                        CurrentStep = 990
                    End With

                    '--------------------- POSTS -------------------------------
                Case 6
                    With SettingsFormSettings.Default
                        CurrentStep = 1110
                        ' Posts: poster, then creation time, are the optional keys, followed by
                        ' the usual tail.
                        ReDim Columns(8 + .PostPoster + .PostCreation)
                        CurrentStep = 1120
                        ReDim SortCriterias(1 + .PostPoster + .PostCreation)
                        CurrentStep = 1130
                        Columns(0) = 268370178 'entryID
                        CurrentStep = 1140
                        Columns(1) = 805830720 'datetime
                        CurrentStep = 1150
                        Columns(2) = 3604510 '"Subject"
                        CurrentStep = 1160
                        SortCriterias(0) = 3604510 '"Subject"
                        CurrentStep = 1170
                        i = 3
                        CurrentStep = 1180
                        If .PostPoster = 1 Then
                            'skipping from
                            CurrentStep = 1190
                            Columns(i) = 203358238
                            CurrentStep = 1200
                            SortCriterias(i - 2) = 203358238
                            CurrentStep = 1210
                            i += 1
                        End If
                        CurrentStep = 1220
                        If .PostCreation = 1 Then
                            'creation time
                            CurrentStep = 1230
                            Columns(i) = 805765184
                            CurrentStep = 1240
                            SortCriterias(i - 2) = 805765184
                            CurrentStep = 1250
                            i += 1
                        End If
                        CurrentStep = 1255
                        Columns(i) = 3538947
                        CurrentStep = 1257
                        SortCriterias(i - 2) = 3538947
                        i += 1
                        If Not Folder Is Nothing Then
                            CurrentStep = 1259
                            Columns(i) = Folder.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E
                        Else
                            Throw New Exception("Folder Is Nothing")
                        End If
                        i += 1
                        CurrentStep = 1262
                        Columns(i) = 268304387
                        i += 1

                        CurrentStep = 1264
                        ' Sits at Length - 3 and serves as the filter date for posts.
                        Columns(i) = 805830720
                        i += 1

                        CurrentStep = 1265
                        Columns(i) = 1703966
                        i += 1
                        CurrentStep = 1267
                        Columns(i) = 235339779
                        CurrentStep = 1260
                        ReDim SortOrders(1 + .PostPoster + .PostCreation)
                    End With
            End Select

        Catch ex As Exception
            ' Logged and rethrown; in Sync this ends the pair.
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_DefineFolderType()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_DefineFolderType()")
        End Try
    End Sub

    ''' <summary>
    ''' Classifies two rows whose key columns matched by looking up each entry ID in tblItems. Both
    ''' stored: changes are queued as modified items and 0 is returned. Only the right stored: the
    ''' left item is queued as new for the right folder and LeftToRight is returned. Only the left
    ''' stored: the mirror case, returning RightToLeft. Neither stored: the rows are queued as a new
    ''' pair and 3 is returned. After a logged error, the result is the default 0.
    ''' </summary>
    Private Function EqualsItems(ByVal FolderPath As String, ByVal DefaultItemType As Integer, ByVal SyncDirection As Short, _
                                 ByRef LeftEntryID As String, ByRef LeftLastModTime As Date, _
                                 ByRef RightEntryID As String, ByRef RightLastModTime As Date, _
                                 ByVal LeftSubject As String, ByVal RightSubject As String, _
                                 ByVal FolderID As Long, ByVal FolderLeftEntryID As String, _
                                 ByVal FolderRightEntryID As String, ByVal SensitivityLeft As Long, _
                                 ByVal SensitivityRight As Long, ByRef CategoriesLeft() As Object, ByRef CategoriesRight() As Object, _
                                 ByRef Settings As Object, ByVal SyncPrivate As Boolean, ByVal SyncCategories As Boolean, _
                                 ByRef CategoriesSettings As Object, _
                                 ByVal ifconflict As Long, ByVal FilterDateLeft As Date, ByVal FilterDateRight As Date, _
                                 Optional ByVal Status As Long = -1, Optional ByVal LeftCompanyName As String = "", _
                                 Optional ByVal RightCompanyName As String = "", _
                                 Optional ByVal MessageClassLeft As String = "", Optional ByVal MessageClassRight As String = "", _
                                 Optional ByVal UnReadLeft As Short = 0, Optional ByVal UnReadRight As Short = 0) As Integer

        Dim HasPair1 As Boolean = False
        Dim EntryID1 As String = ""
        Dim Subject1 As String = ""
        Dim CompanyName1 As String = ""
        Dim LastModificationTime1 As Date
        Dim UnRead1 As Short
        Dim HasPair2 As Boolean = False
        Dim EntryID2 As String = ""
        Dim Subject2 As String = ""
        Dim CompanyName2 As String = ""


        Dim LastModificationTime2 As Date
        Dim UnRead2 As Short
        Dim tmpItem As FTItem
        Dim CurrentStep As Integer

        Try
            CurrentStep = 100
            ' Looks up the left entry ID. The outputs are the stored pair ID, subject and company
            ' name, the LastModificationTime1 column and the stored unread value. A stored unread
            ' of -1 is replaced by UnReadRight.
            GetTempDataLeft(LeftEntryID, HasPair1, EntryID2, Subject2, LastModificationTime2, FolderID, CompanyName1, UnRead1, UnReadRight)

#If DEBUG Then
            WriteToLogIfNeed("", LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Left EntryID: " & LeftEntryID, LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Left LastModTime: " & LeftLastModTime, LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Left Subject: " & LeftSubject, LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Hash 1 " & HasPair1, LogEntriesEnum.fDebug)
            WriteToLogIfNeed("", LogEntriesEnum.fDebug)
#End If

            CurrentStep = 120
            ' Looks up the right entry ID in the same way, reading the LastModificationTime2
            ' column. A stored unread of -1 is replaced by UnReadLeft.
            GetTempDataRight(RightEntryID, HasPair2, EntryID1, Subject1, LastModificationTime1, FolderID, CompanyName2, UnRead2, UnReadLeft)

#If DEBUG Then
            WriteToLogIfNeed(vbTab & "Right EntryID: " & RightEntryID, LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Right LastModTime: " & RightLastModTime, LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Right Subject: " & RightSubject, LogEntriesEnum.fDebug)
            WriteToLogIfNeed(vbTab & "Hash 2 " & HasPair2, LogEntriesEnum.fDebug)
            WriteToLogIfNeed("", LogEntriesEnum.fDebug)
#End If
            CurrentStep = 130

            ' Both items are already paired, so only changes since the last recorded state matter.
            If HasPair1 And HasPair2 Then
                If Not SyncDirection = FTSyncDirection.LeftToRight Then
                    ' Sync from Right to Left
                    CurrentStep = 5140

                    ' The right item is queued as changed when it is newer than the stored time,
                    ' or when its unread flag differs from the stored one. Example: stored 09:00
                    ' and item 10:00 is queued; equal times with a different unread flag are also
                    ' queued.
                    If Date.Compare(RightLastModTime, LastModificationTime1) > 0 _
                      Or UnRead1 <> UnReadRight Then

                        CurrentStep = 150
                        tmpItem = New FTItem
                        CurrentStep = 160
                        If Not tmpItem Is Nothing Then
                            CurrentStep = 170
                            With tmpItem
                                .FolderPath = FolderPath
                                .DefaultItemType = DefaultItemType
                                CurrentStep = 180
                                .EntryID = RightEntryID 'Original
                                CurrentStep = 185
                                .PairEntryID = LeftEntryID 'Pair
                                CurrentStep = 190
                                .RightSubject = RightSubject 'Original
                                CurrentStep = 192
                                .RightCompanyName = RightCompanyName
                                CurrentStep = 195
                                .LeftSubject = Subject2 'Pair
                                CurrentStep = 197
                                .LeftCompanyName = CompanyName2
                                CurrentStep = 200
                                .LastModified = RightLastModTime 'Original
                                CurrentStep = 210
                                .FolderID = FolderID
                                CurrentStep = 220
                                .FolderLeftEntryID = FolderLeftEntryID
                                CurrentStep = 230
                                .FolderRightEntryID = FolderRightEntryID
                                CurrentStep = 235
                                .Sensitivity = SensitivityRight
                                CurrentStep = 240
                                .Categories = CategoriesRight
                                CurrentStep = 245
                                .UnRead = UnReadRight
                                CurrentStep = 250
                                .MessageClass = MessageClassRight
                            End With
                        Else
                            Throw New Exception("tmpItem Is Nothing")
                        End If
                        CurrentStep = 365
                        ' AddModifiedRightItem resolves any conflict with a left change already
                        ' queued for the same pair.
                        AddModifiedRightItem(LeftEntryID, RightEntryID, RightLastModTime, tmpItem, Settings, SettingsFormSettings.Default.IfConflict)
                        tmpItem = Nothing
                    End If

                End If

                ' The left side is checked on its own. In a two-way run both sides can produce a
                ' change, and the conflict rule in AddModifiedLeftItem then keeps only one.
                If Not SyncDirection = FTSyncDirection.RightToLeft Then
                    CurrentStep = 260

                    If Date.Compare(LeftLastModTime, LastModificationTime2) > 0 _
                      Or UnRead2 <> UnReadLeft Then

                        CurrentStep = 270
                        tmpItem = New FTItem
                        CurrentStep = 280

                        If Not tmpItem Is Nothing Then
                            CurrentStep = 290
                            With tmpItem
                                .FolderPath = FolderPath
                                .DefaultItemType = DefaultItemType
                                CurrentStep = 300
                                .EntryID = LeftEntryID 'Pair
                                CurrentStep = 305
                                .PairEntryID = RightEntryID 'Original
                                CurrentStep = 310
                                .LeftSubject = LeftSubject 'Original
                                CurrentStep = 312
                                .LeftCompanyName = LeftCompanyName
                                CurrentStep = 315
                                .RightSubject = Subject1 'Pair
                                CurrentStep = 317
                                .RightCompanyName = CompanyName1
                                CurrentStep = 320
                                .LastModified = LeftLastModTime 'Original 
                                CurrentStep = 330
                                .FolderID = FolderID
                                CurrentStep = 340
                                .FolderLeftEntryID = FolderLeftEntryID
                                CurrentStep = 350
                                .FolderRightEntryID = FolderRightEntryID
                                CurrentStep = 355
                                .Sensitivity = SensitivityLeft
                                CurrentStep = 360
                                .Categories = CategoriesLeft
                                CurrentStep = 361
                                .UnRead = UnReadLeft
                                CurrentStep = 363
                                .MessageClass = MessageClassLeft
                            End With
                        Else
                            Throw New Exception("tmpItem Is Nothing")
                        End If

                        CurrentStep = 362

                        AddModifiedLeftItem(LeftEntryID, RightEntryID, LeftLastModTime, tmpItem, Settings, ifconflict)
                        CurrentStep = 380
                        tmpItem = Nothing
                    End If
                End If
                ' Both rows are consumed.
                EqualsItems = 0
                Exit Function
            End If

            ' The right item is known and the left item is new. The left item is queued for
            ' creation in the right folder unless only the left folder may change, and the right
            ' row stays for the next comparison.
            If HasPair2 And Not HasPair1 Then

                If Not SyncDirection = FTSyncDirection.RightToLeft Then
                    CurrentStep = 400
                    tmpItem = New FTItem
                    CurrentStep = 410
                    If Not tmpItem Is Nothing Then
                        CurrentStep = 420
                        With tmpItem
                            .FolderPath = FolderPath
                            .DefaultItemType = DefaultItemType
                            CurrentStep = 430
                            .EntryID = LeftEntryID 'Pair
                            CurrentStep = 440
                            .LeftSubject = LeftSubject 'Original
                            CurrentStep = 442
                            .LeftCompanyName = LeftCompanyName
                            CurrentStep = 450
                            .LastModified = LeftLastModTime 'Original
                            CurrentStep = 460
                            .FolderID = FolderID
                            CurrentStep = 470
                            .FolderLeftEntryID = FolderLeftEntryID
                            CurrentStep = 480
                            .FolderRightEntryID = FolderRightEntryID
                            CurrentStep = 485
                            .MessageClass = MessageClassLeft
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
                    CurrentStep = 490
                    AddNewItem(SensitivityLeft, Settings, tmpItem, NewItemsRightCollection, LeftEntryID, CategoriesLeft, _
                               SyncPrivate, SyncCategories, CategoriesSettings, FilterDateLeft, Status)
                    tmpItem = Nothing
                End If
                CurrentStep = 510
                EqualsItems = FTMergeResult.LeftToRight
                Exit Function
            End If

            ' The left item is known and the right item is new. The right item is queued for
            ' creation in the left folder unless only the right folder may change.
            If HasPair1 And Not HasPair2 Then

                If Not SyncDirection = FTSyncDirection.LeftToRight Then
                    CurrentStep = 530
                    tmpItem = New FTItem
                    CurrentStep = 540

                    If Not tmpItem Is Nothing Then
                        CurrentStep = 550
                        With tmpItem
                            .FolderPath = FolderPath
                            .DefaultItemType = DefaultItemType
                            CurrentStep = 560
                            .EntryID = RightEntryID 'Pair
                            CurrentStep = 570
                            .RightSubject = RightSubject 'Original
                            CurrentStep = 572
                            .RightCompanyName = RightCompanyName
                            CurrentStep = 580
                            .LastModified = RightLastModTime 'Original
                            CurrentStep = 590
                            .FolderID = FolderID
                            CurrentStep = 600
                            .FolderLeftEntryID = FolderLeftEntryID
                            CurrentStep = 610
                            .FolderRightEntryID = FolderRightEntryID
                            CurrentStep = 615
                            .MessageClass = MessageClassRight
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
                    CurrentStep = 620
                    AddNewItem(SensitivityRight, Settings, tmpItem, NewItemsLeftCollection, RightEntryID, CategoriesRight, _
                               SyncPrivate, SyncCategories, CategoriesSettings, FilterDateRight, Status)
                    tmpItem = Nothing
                End If
                CurrentStep = 650
                EqualsItems = FTMergeResult.RightToLeft
                Exit Function
            End If

            ' Neither item is stored. The two rows are treated as the same item and queued to be
            ' linked as a new pair instead of being copied.
            If Not HasPair1 And Not HasPair2 Then
                CurrentStep = 670
                Dim tempPair As New FTIPairItems
                CurrentStep = 680
                If Not tempPair Is Nothing Then
                    CurrentStep = 690
                    With tempPair
                        CurrentStep = 710
                        .LeftEntryID = LeftEntryID
                        CurrentStep = 720
                        .RightEntryID = RightEntryID
                        CurrentStep = 730
                        .LeftLastModified = LeftLastModTime
                        CurrentStep = 740
                        .RightLastModified = RightLastModTime
                        CurrentStep = 750
                        .LeftSubject = LeftSubject
                        CurrentStep = 752
                        .LeftCompanyName = LeftCompanyName
                        CurrentStep = 760
                        .RightSubject = RightSubject
                        CurrentStep = 762
                        .RightCompanyName = RightCompanyName
                        CurrentStep = 770
                        .FolderID = FolderID
                        CurrentStep = 775
                        .PrivateLeft = SensitivityLeft
                        CurrentStep = 777
                        .PrivateRight = SensitivityRight
                        CurrentStep = 779
                        ' SetUnRead chooses which side's unread flag the new pair records.
                        .UnRead = SetUnRead(SyncDirection, UnReadLeft, UnReadRight)
                        CurrentStep = 782
                        .MessageClass = MessageClassLeft
                    End With
                Else
                    Throw New Exception("tempPair Is Nothing")
                End If
                CurrentStep = 780
                AddNewPair(SensitivityLeft, tempPair, Settings, CategoriesLeft, SyncPrivate, SyncCategories, _
                           CategoriesSettings, LeftLastModTime, FilterDateLeft, Status)
                tempPair = Nothing
                CurrentStep = 800
                EqualsItems = 3
                Exit Function
            End If

        Catch ex As Exception

            ' The error is logged, and the function returns its default 0.
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_EqualsItems()")
            End If
        Finally
            tmpItem = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns the chosen Short flag into a Boolean, so 0 is False and 1 is True. RightToLeft and a
    ''' direction of 0 take the left flag, LeftToRight takes the right flag, and any other direction
    ''' returns False.
    ''' </summary>
    Private Function SetUnRead(ByVal SyncDirection As Short, ByVal UnReadLeft As Short, ByVal UnReadRight As Short) As Boolean
        Try
            Select Case SyncDirection
                Case FTSyncDirection.RightToLeft
                    Return UnReadLeft
                Case FTSyncDirection.LeftToRight
                    Return UnReadRight
                Case 0
                    Return UnReadLeft
            End Select

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_SetUnRead()")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Queues tempPair in NewPairsCollection, keyed by its left entry ID, and skips it when either
    ''' entry ID is already a key. Errors from the check or the add are swallowed; only a missing
    ''' collection is logged.
    ''' </summary>
    Private Sub AddNewPair(ByVal Sensitivity As Long, ByRef tempPair As FTIPairItems, ByRef Settings As Object, _
    ByRef Categories() As Object, ByVal SyncPrivate As Boolean, ByVal SyncCategories As Boolean, _
    ByRef CategoriesSettings As Object, ByVal LastModified As Date, ByVal FilterDate As Date, _
    Optional ByVal Status As Long = -1)
        Try
            Dim CurrentStep As Integer
            CurrentStep = 800
            If Not NewPairsCollection Is Nothing Then
                Try
                    ' Checking both IDs keeps a second pair out when either item is already part
                    ' of a queued pair.
                    If Not NewPairsCollection.Contains(tempPair.LeftEntryID) And Not NewPairsCollection.Contains(tempPair.RightEntryID) Then
                        CurrentStep = 810
                        NewPairsCollection.Add(tempPair, tempPair.LeftEntryID)
                    End If

                Catch ex As Exception

                End Try
            Else
                Throw New Exception("NewPairsCollection Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_AddNewPair()")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds tmpItem to the given collection, keyed by EntryID, unless that key is already present.
    ''' The first item queued for an entry ID wins and later ones are dropped. Errors while adding
    ''' are swallowed; a missing collection is logged.
    ''' </summary>
    Private Sub AddNewItem(ByVal Sensitivity As Long, ByRef Settings As Object, _
                           ByRef tmpItem As FTItem, _
                           ByRef Collection As Collection, ByVal EntryID As String, _
                           ByRef Categories() As Object, ByVal SyncPrivate As Boolean, ByVal SyncCategories As Boolean, _
                           ByRef CategoriesSettings As Object, ByVal FilterDate As Date, _
                           Optional ByVal Status As Long = -1)
        Dim CurrentStep As Integer

        Try
            CurrentStep = 510
            If Not Collection Is Nothing Then

                Try
                    If Not Collection.Contains(EntryID) Then
                        CurrentStep = 520
                        Collection.Add(tmpItem, EntryID)
                    End If

                Catch ex As Exception

                End Try
            Else
                Throw New Exception("Collection Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_AddNewItem()")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Queues the right item as modified unless the same pair is already queued on the left. If it
    ''' is, the right item replaces the left entry when its modification time is later and
    ''' IfConflict is 0 (newer wins), or earlier and IfConflict is 1 (older wins); otherwise neither
    ''' collection changes. Example: with the left entry queued at 10:00 and the right item at
    ''' 11:00, IfConflict 0 removes the left entry and queues the right one. Each collection is keyed
    ''' by its own side's entry ID, so the cross-check looks up LeftEntryID in the left collection.
    ''' </summary>
    Private Sub AddModifiedRightItem(ByVal LeftEntryID As String, ByVal RightEntryID As String, ByVal RightLastModTime As Date, _
    ByRef tmpItem As FTItem, ByRef Settings As Object, ByVal IfConflict As Long)
        Dim CurrentStep As Integer
        Try
            CurrentStep = 240
            If Not ModifiedItemsRightCollection Is Nothing Then
                If ModifiedItemsLeftCollection.Contains(LeftEntryID) Then
                    CurrentStep = 245
                    ' Equal times compare as not later. With IfConflict 0 the queued left change
                    ' stays; with any other value the right change replaces it. Example: both at
                    ' 10:00 and IfConflict 1 removes the left entry and queues the right one.
                    If (RightLastModTime > ModifiedItemsLeftCollection(LeftEntryID).LastModified) = (IfConflict = 0) Then
                        CurrentStep = 247
                        Try
                            CurrentStep = 375
                            ModifiedItemsLeftCollection.Remove(LeftEntryID)

                        Catch

                        End Try
                        Try
                            CurrentStep = 360

                            If Not ModifiedItemsRightCollection.Contains(RightEntryID) Then
                                CurrentStep = 370
                                ModifiedItemsRightCollection.Add(tmpItem, RightEntryID)
                            End If

                        Catch

                        End Try
                    End If
                Else
                    Try
                        If Not ModifiedItemsRightCollection.Contains(RightEntryID) Then
                            CurrentStep = 250
                            ModifiedItemsRightCollection.Add(tmpItem, RightEntryID)
                        End If
                    Catch

                    End Try
                End If
            Else
                Throw New Exception("ModifiedItemsRightCollection Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_AddModifiedRight()")
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of AddModifiedRightItem. A left change displaces a queued right change of the same
    ''' pair when it is later and IfConflict is 0, or earlier and IfConflict is 1. Otherwise nothing
    ''' is added.
    ''' </summary>
    Private Sub AddModifiedLeftItem(ByVal LeftEntryID As String, ByVal RightEntryID As String, ByVal LeftLastModTime As Date, ByRef tmpItem As FTItem _
    , ByRef Settings As Object, ByVal IfConflict As Long)
        Dim CurrentStep As Integer

        Try
            CurrentStep = 360
            If Not ModifiedItemsLeftCollection Is Nothing Then
                If ModifiedItemsRightCollection.Contains(RightEntryID) Then
                    ' As in AddModifiedRightItem, equal times count as not later: IfConflict 0
                    ' keeps the queued right change, and any other value replaces it with the left
                    ' one.
                    If (LeftLastModTime > ModifiedItemsRightCollection(RightEntryID).LastModified) = (IfConflict = 0) Then
                        Try
                            CurrentStep = 367
                            ModifiedItemsRightCollection.Remove(RightEntryID)
                        Catch

                        End Try
                        Try
                            CurrentStep = 364

                            If Not ModifiedItemsLeftCollection.Contains(LeftEntryID) Then
                                CurrentStep = 365
                                ModifiedItemsLeftCollection.Add(tmpItem, LeftEntryID)
                            End If

                        Catch

                        End Try
                    End If
                Else
                    Try
                        If Not ModifiedItemsLeftCollection.Contains(LeftEntryID) Then
                            CurrentStep = 377
                            ModifiedItemsLeftCollection.Add(tmpItem, LeftEntryID)
                        End If
                    Catch

                    End Try
                End If
            Else
                Throw New Exception("ModifiedItemsLeftCollection Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_AddModifiedLeft()")
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Handles a right row with no left row of equal key. If the right entry ID has a stored pair,
    ''' the item is queued as modified when it is newer than its stored time or its unread flag
    ''' changed. Otherwise it is queued in NewItemsLeftCollection for creation in the left folder.
    ''' Errors are logged and swallowed, so Sync still advances the right row.
    ''' </summary>
    Private Sub LeftBigger(ByVal FolderPath As String, _
    ByVal DefaultItemType As Integer, _
    ByRef RightEntryID As String, _
                           ByRef RightLastModTime As Date, ByRef RightSubject As String, _
                           ByVal FolderID As Long, ByVal FolderLeftEntryID As String, _
                           ByVal FolderRightEntryID As String, ByVal Sensitivity As Long, ByRef Categories() As Object, _
                           ByRef Settings As Object, ByVal SyncPrivate As Boolean, ByVal SyncCategories As Boolean, _
                           ByRef CategoriesSettings As Object, _
                           ByVal IfConflict As Long, ByVal FilterDate As Date, _
                           Optional ByVal Status As Long = -1, Optional ByVal RightCompanyName As String = "", Optional ByVal MessageClass As String = "", _
                           Optional ByVal UnReadRight As Short = 0)
        Dim HasPair1 As Boolean = False
        Dim EntryID1 As String = ""
        Dim Subject1 As String = ""
        Dim CompanyName1 As String = ""
        Dim LastModificationTime1 As Date
        Dim UnRead1 As Short
        Dim tmpItem As FTItem
        Dim CurrentStep As Integer
        Try
            CurrentStep = 100
            ' Only the right entry ID is known here. EntryID1 comes back as the stored left pair
            ' and serves as the conflict key.
            GetTempDataRight(RightEntryID, HasPair1, EntryID1, Subject1, LastModificationTime1, FolderID, CompanyName1, UnRead1, UnReadRight)

            CurrentStep = 110
            If HasPair1 Then
                CurrentStep = 120
                ' Example: a stored time of 08:00, an item time of 08:00 and an unchanged unread
                ' flag queue nothing.
                If Date.Compare(RightLastModTime, LastModificationTime1) > 0 _
                  Or UnRead1 <> UnReadRight Then

                    CurrentStep = 130
                    tmpItem = New FTItem
                    CurrentStep = 140
                    If Not tmpItem Is Nothing Then
                        CurrentStep = 150
                        With tmpItem
                            .FolderPath = FolderPath
                            .DefaultItemType = DefaultItemType
                            CurrentStep = 160
                            .EntryID = RightEntryID
                            CurrentStep = 165
                            .PairEntryID = EntryID1
                            CurrentStep = 170
                            .RightSubject = RightSubject
                            CurrentStep = 172
                            .RightCompanyName = RightCompanyName
                            CurrentStep = 175
                            .LeftSubject = Subject1
                            CurrentStep = 177
                            .LeftCompanyName = CompanyName1
                            CurrentStep = 180
                            .LastModified = RightLastModTime
                            CurrentStep = 190
                            .FolderID = FolderID
                            CurrentStep = 200
                            .FolderLeftEntryID = FolderLeftEntryID
                            CurrentStep = 210
                            .FolderRightEntryID = FolderRightEntryID
                            CurrentStep = 215
                            .Sensitivity = Sensitivity
                            CurrentStep = 220
                            .Categories = Categories
                            CurrentStep = 230
                            .MessageClass = MessageClass
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
                    CurrentStep = 365
                    ' The stored left pair ID is passed so that conflicts are matched against the
                    ' left queue.
                    AddModifiedRightItem(EntryID1, RightEntryID, RightLastModTime, tmpItem, Settings, IfConflict)
                    CurrentStep = 245
                    tmpItem = Nothing
                End If
            Else
                CurrentStep = 250

                tmpItem = New FTItem

                CurrentStep = 260

                If Not tmpItem Is Nothing Then
                    CurrentStep = 270
                    With tmpItem
                        .FolderPath = FolderPath
                        .DefaultItemType = DefaultItemType
                        CurrentStep = 280
                        .EntryID = RightEntryID
                        CurrentStep = 290
                        .RightSubject = RightSubject
                        CurrentStep = 292
                        .RightCompanyName = RightCompanyName
                        CurrentStep = 300
                        .LastModified = RightLastModTime
                        CurrentStep = 310
                        .FolderID = FolderID
                        CurrentStep = 320
                        .FolderLeftEntryID = FolderLeftEntryID
                        CurrentStep = 330
                        .FolderRightEntryID = FolderRightEntryID
                        CurrentStep = 340
                        .MessageClass = MessageClass
                    End With
                Else
                    Throw New Exception("tmpItem Is Nothing")
                End If

                CurrentStep = 350
                ' A new item carries no pair entry ID, because no pair exists yet.
                AddNewItem(Sensitivity, Settings, tmpItem, NewItemsLeftCollection, RightEntryID, _
                Categories, SyncPrivate, SyncCategories, CategoriesSettings, FilterDate, Status)
            End If

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_LeftBigger()")
            End If
        Finally
            tmpItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the tblItems row whose EntryID2 equals RightEntryID within FolderID. Only the first
    ''' row is used, and HasPair1 stays False when there is none. Errors are logged and rethrown to
    ''' the caller.
    ''' </summary>
    Private Sub GetTempDataRight(ByVal RightEntryID As String, _
                                 ByRef HasPair1 As Boolean, ByRef EntryID1 As String, _
                                 ByRef Subject1 As String, ByRef LastModificationTime1 As Date, _
                                 ByVal FolderID As Long, _
                                 ByRef CompanyName1 As String, ByRef UnRead As Short, _
                                 ByVal UnReadReal As Short)

        Dim tempReader As SQLite.SQLiteDataReader
        Dim tempSQLCommand As New SQLite.SQLiteCommand
        Dim SQLConnection As SQLite.SQLiteConnection
        Dim i As Integer

        Try
            SQLConnection = FTDbProvider.GetSQLConnection()

            If SQLConnection.State <> ConnectionState.Open Then
                SQLConnection.Open()
            End If

            If Not SQLConnection Is Nothing Then
                i = 100
                tempSQLCommand = SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not tempSQLCommand Is Nothing Then
                With tempSQLCommand
                    i = 110
                    ' EntryID2 is bound as a parameter. FolderID is a Long, so only digits and a
                    ' sign are concatenated.
                    .CommandText = "SELECT EntryID1, LastModificationTime2, Subject1, CompanyName1, UnRead, ID FROM tblItems" & _
                                   " WHERE (EntryID2 = @EntryID2) AND FolderID = " & FolderID
                    .Parameters.AddWithValue("@EntryID2", RightEntryID)
                    i = 120
                    tempReader = .ExecuteReader
                    i = 125
                    .Dispose()

                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not tempReader Is Nothing Then
                i = 130
                With tempReader
                    i = 140
                    If .Read() Then
                        i = 150
                        EntryID1 = .GetString(0)
                        i = 160
                        ' Stored as an Int64 FILETIME and decoded as UTC. Example: a stored 0
                        ' decodes to 1 January 1601, earlier than any item time, so that item
                        ' always counts as newer.
                        LastModificationTime1 = Date.FromFileTimeUtc(.GetInt64(1))
                        i = 165
                        Subject1 = .GetString(2)
                        i = 167
                        CompanyName1 = .GetString(3)
                        i = 168
                        ' UpdateUnRead may write the real flag into this row when the stored value
                        ' is -1.
                        UnRead = UpdateUnRead(.GetInt16(4), UnReadReal, .GetInt64(5))
                        i = 170
                        HasPair1 = True
                    End If
                End With
                i = 180
                tempReader.Close()
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_GetTempDataLeft()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_GetTempDataLeft()")
        Finally
            If Not SQLConnection Is Nothing Then
                If Not SQLConnection.State = ConnectionState.Closed Then SQLConnection.Close()
                SQLConnection.Dispose()
            End If
            tempReader = Nothing
            tempSQLCommand = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of LeftBigger for a left row with no right row of equal key. A stored pair is queued
    ''' as a modified left item when it is newer or its unread flag changed; otherwise the item is
    ''' queued in NewItemsRightCollection for creation in the right folder.
    ''' </summary>
    Private Sub RightBigger(ByVal FolderPath As String, ByVal DefaultItemType As Integer, ByRef LeftEntryID As String, _
                            ByRef LeftLastModTime As Date, ByRef LeftSubject As String, _
                            ByVal FolderID As Long, ByVal FolderLeftEntryID As String, _
                            ByVal FolderRightEntryID As String, ByVal Sensitivity As Long, _
                            ByRef Categories() As Object, ByRef Settings As Object, ByVal SyncPrivate As Boolean, _
                            ByVal SyncCategories As Boolean, ByRef CategoriesSettings As Object, _
                            ByVal IfConflict As Long, ByVal FilterDate As Date, _
                            Optional ByVal Status As Long = -1, Optional ByVal LeftCompanyName As String = "", Optional ByVal MessageClass As String = "", _
                            Optional ByVal UnReadLeft As Short = 0)
        Dim HasPair1 As Boolean = False
        Dim EntryID1 As String = ""
        Dim Subject1 As String = ""
        Dim CompanyName1 As String = ""
        Dim LastModificationTime1 As Date
        Dim UnRead1 As Short
        Dim tmpItem As FTItem
        Dim CurrentStep As Integer
        Try
            CurrentStep = 100
            GetTempDataLeft(LeftEntryID, HasPair1, EntryID1, Subject1, LastModificationTime1, FolderID, CompanyName1, UnRead1, UnReadLeft)

            CurrentStep = 110

            If HasPair1 Then
                CurrentStep = 120
                ' = is left-associative, so this reads (UnRead1 = UnReadLeft) = False. It is true
                ' when the stored and current unread flags differ, the same test as <> in
                ' LeftBigger.
                If Date.Compare(LeftLastModTime, LastModificationTime1) > 0 _
                   Or UnRead1 = UnReadLeft = False Then

                    CurrentStep = 130
                    tmpItem = New FTItem
                    CurrentStep = 140
                    If Not tmpItem Is Nothing Then
                        CurrentStep = 150
                        With tmpItem
                            .FolderPath = FolderPath
                            .DefaultItemType = DefaultItemType
                            CurrentStep = 160
                            .EntryID = LeftEntryID
                            CurrentStep = 165
                            .PairEntryID = EntryID1
                            CurrentStep = 170
                            .LeftSubject = LeftSubject 'Original
                            CurrentStep = 172
                            .LeftCompanyName = LeftCompanyName
                            CurrentStep = 175
                            .RightSubject = Subject1
                            CurrentStep = 177
                            .RightCompanyName = CompanyName1
                            CurrentStep = 180
                            .LastModified = LeftLastModTime 'Original 
                            CurrentStep = 190
                            .FolderID = FolderID
                            CurrentStep = 200
                            .FolderLeftEntryID = FolderLeftEntryID
                            CurrentStep = 210
                            .FolderRightEntryID = FolderRightEntryID
                            CurrentStep = 215
                            .Sensitivity = Sensitivity
                            CurrentStep = 220
                            .Categories = Categories
                            CurrentStep = 230
                            .MessageClass = MessageClass
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
                    CurrentStep = 360
                    AddModifiedLeftItem(LeftEntryID, EntryID1, LeftLastModTime, tmpItem, Settings, IfConflict)
                    CurrentStep = 240
                    tmpItem = Nothing
                End If
            Else
                CurrentStep = 250

                tmpItem = New FTItem

                CurrentStep = 260
                If Not tmpItem Is Nothing Then
                    CurrentStep = 270
                    With tmpItem
                        .FolderPath = FolderPath
                        .DefaultItemType = DefaultItemType
                        CurrentStep = 280
                        .EntryID = LeftEntryID
                        CurrentStep = 290
                        .LeftSubject = LeftSubject 'Original
                        CurrentStep = 292
                        .LeftCompanyName = LeftCompanyName
                        CurrentStep = 300
                        .LastModified = LeftLastModTime 'Original
                        CurrentStep = 310
                        .FolderID = FolderID
                        CurrentStep = 320
                        .FolderLeftEntryID = FolderLeftEntryID
                        CurrentStep = 330
                        .FolderRightEntryID = FolderRightEntryID
                        CurrentStep = 340
                        .MessageClass = MessageClass
                    End With
                Else
                    Throw New Exception("tmpItem Is Nothing")
                End If
                CurrentStep = 350
                AddNewItem(Sensitivity, Settings, tmpItem, _
                NewItemsRightCollection, LeftEntryID, Categories, SyncPrivate, SyncCategories, CategoriesSettings, FilterDate, Status)
            End If

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_RightBigger()")
            End If
        Finally
            tmpItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Left counterpart of GetTempDataRight. It finds the row by EntryID1 within FolderID and
    ''' returns the right pair's ID and the LastModificationTime1 column. Errors are logged and
    ''' rethrown.
    ''' </summary>
    Private Sub GetTempDataLeft(ByVal LeftEntryID As String, ByRef HasPair2 As Boolean, ByRef EntryID2 As String, _
                                 ByRef Subject2 As String, ByRef LastModificationTime2 As Date, _
                                 ByVal FolderID As Long, _
                                 ByRef CompanyName2 As String, ByRef UnRead As Short, _
                                 ByVal UnReadReal As Short)

        Dim tempReader As SQLite.SQLiteDataReader
        Dim tempSQLCommand As New SQLite.SQLiteCommand
        Dim SQLConnection As SQLite.SQLiteConnection
        Dim i As Integer

        Try
            SQLConnection = FTDbProvider.GetSQLConnection()

            If SQLConnection.State <> ConnectionState.Open Then
                SQLConnection.Open()
            End If

            If Not SQLConnection Is Nothing Then
                i = 100
                tempSQLCommand = SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If
            If Not tempSQLCommand Is Nothing Then
                With tempSQLCommand
                    i = 220
                    .CommandText = "SELECT EntryID2, LastModificationTime1, Subject2, CompanyName2, UnRead, ID FROM tblItems" & _
                                   " WHERE (EntryID1 = @EntryID1) AND FolderID = " & FolderID
                    .Parameters.AddWithValue("@EntryID1", LeftEntryID)
                    i = 230
                    tempReader = .ExecuteReader
                    i = 235
                    .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If
            If Not tempReader Is Nothing Then
                i = 240
                With tempReader
                    i = 250
                    If .Read() Then
                        i = 260
                        EntryID2 = .GetString(0)
                        i = 270
                        ' Stored as an Int64 FILETIME and read back as UTC.
                        LastModificationTime2 = Date.FromFileTimeUtc(.GetInt64(1))
                        i = 275
                        Subject2 = .GetString(2)
                        i = 277
                        CompanyName2 = .GetString(3)
                        i = 278
                        UnRead = UpdateUnRead(.GetInt16(4), UnReadReal, .GetInt64(5))
                        i = 280
                        HasPair2 = True
                    End If
                End With
                i = 290
                tempReader.Close()
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_GetTempDataRight()")
            End If
            Throw New Exception("Error have been already logged in ClassSync_GetTempDataRight()")
        Finally
            If Not SQLConnection Is Nothing Then
                If Not SQLConnection.State = ConnectionState.Closed Then SQLConnection.Close()
                SQLConnection.Dispose()
            End If
            tempReader = Nothing
            tempSQLCommand = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the stored unread value. A stored -1 marks a row whose flag has not been recorded:
    ''' the real flag is written to the row and returned. Any other stored value is returned as is.
    ''' Example: stored -1 and real 1 writes 1 and returns 1, and later runs get 1 back to compare
    ''' with the item. After an error, the real flag is returned.
    ''' </summary>
    Private Function UpdateUnRead(ByVal UnRead As Short, ByVal UnReadReal As Short, ByVal ID As Long) As Short
        Dim tempSQLCommand As New SQLite.SQLiteCommand
        Dim SQLConnection As SQLite.SQLiteConnection
        Dim i As Integer

        Try
            SQLConnection = FTDbProvider.GetSQLConnection()

            If SQLConnection.State <> ConnectionState.Open Then
                SQLConnection.Open()
            End If
            If UnRead = -1 Then
                If Not SQLConnection Is Nothing Then
                    i = 100
                    tempSQLCommand = SQLConnection.CreateCommand
                Else
                    Throw New Exception("SQLConnection Is Nothing")
                End If
                If Not tempSQLCommand Is Nothing Then
                    With tempSQLCommand
                        i = 220
                        ' UnReadReal is a Short and ID a Long, so only numbers are concatenated
                        ' into the statement.
                        .CommandText = "UPDATE tblItems SET UnRead = " & UnReadReal & " WHERE ID = " & ID
                        i = 230
                        .ExecuteNonQuery()
                        i = 235
                        .Dispose()
                    End With
                Else
                    Throw New Exception("SQLCommand Is Nothing")
                End If
                Return UnReadReal
            End If
            Return UnRead
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "ClassSync_UpdateUnRead()")
            End If
            Return UnReadReal
        Finally
            If Not SQLConnection Is Nothing Then
                If Not SQLConnection.State = ConnectionState.Closed Then SQLConnection.Close()
                SQLConnection.Dispose()
            End If
            tempSQLCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the filter object for the item type from its settings: the private flag is inverted
    ''' into an exclude flag, weeks become days, and ReverseCategories supplies the categories to
    ''' exclude. Example: 4 weeks gives 28 days. Types without a case, and errors, give Nothing.
    ''' </summary>
    Private Function GetFilterSettings(ByVal DefaultItemType As Integer, _
    ByRef Categories As Collection) As Object
        Try
            Select Case DefaultItemType
                Case FTItemType.Calendar
                    With SettingsCalendarFilter.Default
                        Return New FTAppointmentsFilter(Not .SyncPrivate, .SyncInLast, .SyncWeeks * 7,
                                                                  .SyncCatergoriesCheck, _
                                                                  ReverseCategories(Categories, .SyncCetegoriesString, Not .SyncCatergoriesCheck))
                    End With
                Case FTItemType.Contact
                    With SettingsContactFilter.Default
                        Return New FTContactsFilter(Not .SyncPrivate, .SyncCatergoriesCheck, _
                                                             ReverseCategories(Categories, .SyncCetegoriesString, Not .SyncCatergoriesCheck))
                    End With
                Case FTItemType.Task
                    With SettingsTaskFilter.Default
                        Return New FTTasksFilter(Not .SyncPrivate, .SyncDoNotCompleted,
                                                          .SyncCatergoriesCheck, _
                                                         ReverseCategories(Categories, .SyncCetegoriesString, Not .SyncCatergoriesCheck))
                    End With
                Case FTItemType.Journal
                    With SettingsJournalFilter.Default
                        Return New FTJournalFilter(Not .SyncPrivate, .SyncInLast, .SyncWeeks * 7, _
                            .SyncCatergoriesCheck, _
                           ReverseCategories(Categories, .SyncCetegoriesString, Not .SyncCatergoriesCheck))
                    End With
                Case FTItemType.Mail
                    With SettingsEmailFilter.Default
                        Return New FTMailsFilter(Not .SyncPrivate, .SyncInLast, .SyncWeeks * 7, .SyncCatergoriesCheck, _
                                                                          ReverseCategories(Categories, .SyncCetegoriesString, Not .SyncCatergoriesCheck))
                    End With
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FTMainSync_GetFilterSettings()")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the entries of Categories that appear in CategoriesString, the unchecked ones that
    ''' the filter excludes. When ReturnEmpty is True, meaning category filtering is off, the result
    ''' is an empty collection, never Nothing. After an error, whatever was collected so far is
    ''' returned.
    ''' </summary>
    Private Function ReverseCategories(ByRef Categories As Collection, ByRef CategoriesString As Object, ByVal ReturnEmpty As Boolean) As Specialized.StringCollection
        Dim Result As New Specialized.StringCollection()
        Try
            If Not ReturnEmpty Then
                For Each category As String In Categories
                    ' Keeps each category that CategoriesString contains, in the order of the
                    ' Categories collection.
                    If CategoriesString.Contains(category) Then
                        Result.Add(category)
                    End If
                Next
            End If

        Catch ex As Exception
            If Not ErrLog Is Nothing Then
                ErrLog.Log(Err, ex.Message, "FTMainSync.ReverseCategories()")
            End If
        End Try
        Return Result
    End Function
#End Region
End Class
