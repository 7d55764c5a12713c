' Implements a settings dialog with three tabs: a sync schedule, general sync options, and
' per-item-type field checkboxes. Load sets the captions, applies default control values, then
' copies the persisted values from SettingsFormSettings.Default into the controls through
' FillOptions. Change handlers switch which schedule controls are visible and enable ButtonApply,
' which serves as the form's "unsaved changes" flag. Apply and OK call SaveOptions. SaveOptions
' updates the per-user Run registry entry, writes the controls back into the settings, saves them,
' and then calls FormMain.SetTimer. Shown disables Apply again, so the programmatic changes made
' during Load do not count as edits.
Imports JaldaRel.Helpers

Public Class FormSettings
    ''' <summary>
    ''' Set to True by FillOptions so that the CheckBoxStartUp handler skips the one event raised
    ''' when the checkbox is loaded from the registry. That handler's Finally clears the flag
    ''' whenever it runs, so only the first CheckedChanged after the flag is set is swallowed.
    ''' </summary>
    Dim IgnoreCheckEvent As Boolean = False
    ''' <summary>
    ''' Runs in a fixed order: time pickers, captions (FillTexts), default selections, persisted
    ''' values (FillOptions), and finally the separator layout. Any exception is logged and
    ''' swallowed, so the form still opens, but every step after the failing one is skipped.
    ''' </summary>
    Private Sub FormSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' MinDate is lowered to Date.MinValue before Value is assigned, because a Value below
            ' MinDate would be rejected. Each picker then holds a time on that minimal date (8:30,
            ' 13:00 and 17:00). These times remain visible whenever FillOptions does not load
            ' stored daily or weekly times.
            DateTimePickerTime1.MinDate = Date.MinValue
            DateTimePickerTime1.Value = New Date(DateTimePickerTime1.MinDate.Year, DateTimePickerTime1.MinDate.Month, DateTimePickerTime1.MinDate.Day, 8, 30, 0)
            DateTimePickerTime2.MinDate = Date.MinValue
            DateTimePickerTime2.Value = New Date(DateTimePickerTime2.MinDate.Year, DateTimePickerTime2.MinDate.Month, DateTimePickerTime2.MinDate.Day, 13, 0, 0)
            DateTimePickerTime3.MinDate = Date.MinValue
            DateTimePickerTime3.Value = New Date(DateTimePickerTime3.MinDate.Year, DateTimePickerTime3.MinDate.Month, DateTimePickerTime3.MinDate.Day, 17, 0, 0)
            ' Every "s" is stripped from the culture's short time pattern so the pickers show
            ' hours and minutes only. A pattern without seconds, such as "h:mm tt", passes through
            ' unchanged. The three schedule pickers copy the same format so all four time fields
            ' look alike.
            DateTimeAtTimeMonth.CustomFormat = Globalization.DateTimeFormatInfo.CurrentInfo.ShortTimePattern.Replace("s", "")
            DateTimePickerTime1.CustomFormat = DateTimeAtTimeMonth.CustomFormat
            DateTimePickerTime2.CustomFormat = DateTimeAtTimeMonth.CustomFormat
            DateTimePickerTime3.CustomFormat = DateTimeAtTimeMonth.CustomFormat

            ' Captions and combo item texts are filled before the default SelectedIndex values are
            ' set, so the selection lands on items that already carry their localized text.
            FillTexts()
            'default setting:
            ComboBoxTab1Every.SelectedIndex = 3
            ' These defaults hold only when FillOptions does not overwrite them. Index 3 of the
            ' interval list is the 30-minute entry, as SaveOptions maps it. The conflict combo is
            ' overwritten on every successful load.
            ComboBoxTab2ConfictDetected.SelectedIndex = 0

            'Fill Options
            FillOptions()

            'Manage label seperators
            Label4.Width = 493 - LabelTab1General.Width
            ' Each separator label starts 15 pixels after its header label's width and is sized to
            ' fill up to 493 minus that width. For example, a header 120 wide gives Left 135 and
            ' Width 373. The pattern repeats for every tab header below. This layout runs only if
            ' FillOptions did not throw, because that method rethrows and the Catch here skips the
            ' rest of the block.
            Label4.Left = LabelTab1General.Width + 15

            Label6.Width = 493 - LabelTab2SyncFilters.Width
            Label6.Left = LabelTab2SyncFilters.Width + 15

            Label9.Width = 493 - LabelTab2OtherSettings.Width
            Label9.Left = LabelTab2OtherSettings.Width + 15

            Label13.Width = 493 - LabelTab3Mail.Width
            Label13.Left = LabelTab3Mail.Width + 15

            Label15.Width = 493 - LabelTab3Post.Width
            Label15.Left = LabelTab3Post.Width + 15

            Label19.Width = 493 - LabelTab3Contacts.Width
            Label19.Left = LabelTab3Contacts.Width + 15

            Label17.Width = 493 - LabelTab3App.Width
            Label17.Left = LabelTab3App.Width + 15

            Label21.Width = 493 - LabelTab3Tasks.Width
            Label21.Left = LabelTab3Tasks.Width + 15

            Label23.Width = 493 - LabelTab3Journal.Width
            Label23.Left = LabelTab3Journal.Width + 15

        Catch ex As Exception
            ' The error is logged only when the shared logger exists. Otherwise it is silently
            ' dropped.
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_FormSettings_Load()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds or removes this application's entry under the current user's Run key, following
    ''' CheckBoxStartUp. The value name is Application.ProductName. IsAutoRun builds the same name
    ''' and value data, so the two methods must be changed together.
    ''' </summary>
    Private Sub SetAutoRun()
        Try
            Dim rKey As String = Application.ProductName
            Dim sKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
            ' The data is the lower-cased executable path in quotes followed by " /min". For
            ' example, C:\Apps\Tool.exe becomes "c:\apps\tool.exe" /min, quotes included.
            Dim sValue As String = """" & Application.ExecutablePath.ToLower & """" & " /min"

            ' OpenSubKey returns Nothing when the Run key is missing. Each branch below checks for
            ' that, so in that case nothing is written and no error is raised.
            Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Not CheckBoxStartUp.Checked Then
                If Not (objKey Is Nothing) Then
                    ' Passing False means a missing value is ignored rather than raising an
                    ' exception, so unchecking is harmless when no entry exists.
                    objKey.DeleteValue(rKey, False)
                End If
            Else
                If Not (objKey Is Nothing) Then
                    objKey.SetValue(rKey, sValue)
                End If
            End If
            ' Close is reached only when no exception occurred above. Any exception goes to the
            ' logger and is not rethrown, so SaveOptions continues with the other settings.
            If Not (objKey Is Nothing) Then objKey.Close()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_SetAutoRun()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the persisted settings into the controls. Many assignments raise the controls' change
    ''' handlers, which rearrange visibility and set Maximum on the numeric box, so the order of
    ''' assignments matters. Any failure is logged, then rethrown as a new generic Exception whose
    ''' message says it was already logged.
    ''' </summary>
    Private Sub FillOptions()
        Try
            ' Raised before CheckBoxStartUp is set, so the startup handler ignores the change that
            ' comes from reading the registry.
            IgnoreCheckEvent = True
            'start up
            CheckBoxStartUp.Checked = IsAutoRun()


            'Tab 1:
            With SettingsFormSettings.Default
                ' In manual mode none of the schedule values are loaded, so the controls keep the
                ' defaults set in Load.
                If .UpdateManually Then
                    RadioButtonManually.Checked = True
                Else
                    RadioButtonAutomatically.Checked = True
                    ' Each of the four assignments can fire a handler. Setting one option to True
                    ' unchecks the other three and shows its matching controls, and also sets
                    ' NumericUpDown1.Maximum before the Value assignments below.
                    RadioButtonHourly.Checked = .UpdateHourly
                    RadioButtonDaily.Checked = .UpdateDaily
                    RadioButtonWeekly.Checked = .UdateWeekly
                    RadioButtonMonthly.Checked = .UpdateMonthly

                    ' Only the branch for the selected frequency restores its values. Values
                    ' stored for other frequencies stay in the settings but are not shown.
                    If RadioButtonHourly.Checked Then
                        ComboBoxTab1Every.SelectedIndex = .SelectedTimeIndex
                    ElseIf RadioButtonDaily.Checked Then
                        ' This assignment must follow the radio assignment, which has already set
                        ' Maximum (99 for daily). A stored EveryLeft above the current Maximum
                        ' makes NumericUpDown throw, which aborts FillOptions through its Catch.
                        NumericUpDown1.Value = .EveryLeft
                        CheckBoxTime1.Checked = .Time1Bool
                        CheckBoxTime2.Checked = .Time2Bool
                        CheckBoxTime3.Checked = .Time3Bool

                        ' The stored times are written over the Load defaults. The CheckBoxTime
                        ' handlers fired just above keep at least one of the three time checkboxes
                        ' checked.
                        DateTimePickerTime1.Value = .Time1
                        DateTimePickerTime2.Value = .Time2
                        DateTimePickerTime3.Value = .Time3
                    ElseIf RadioButtonWeekly.Checked Then
                        ' The weekly branch is the daily one plus the day checkboxes. Here Maximum
                        ' is 9, set by the weekly handler.
                        NumericUpDown1.Value = .EveryLeft
                        CheckBoxTime1.Checked = .Time1Bool
                        CheckBoxTime2.Checked = .Time2Bool
                        CheckBoxTime3.Checked = .Time3Bool

                        DateTimePickerTime1.Value = .Time1
                        DateTimePickerTime2.Value = .Time2
                        DateTimePickerTime3.Value = .Time3
                        ' Each assignment fires that day's handler, which re-checks the box if it
                        ' would otherwise leave no day checked. The restored pattern can therefore
                        ' differ from the stored one when the stored pattern checks no day.
                        CheckBoxSun.Checked = .Sun
                        CheckBoxMon.Checked = .Mon
                        CheckBoxTue.Checked = .Tue
                        CheckBoxWed.Checked = .Wed
                        CheckBoxThu.Checked = .Thu
                        CheckBoxFri.Checked = .Fri
                        CheckBoxSat.Checked = .Sat
                    ElseIf RadioButtonMonthly.Checked Then
                        NumericUpDown1.Value = .EveryLeft
                        ' In monthly mode Maximum is 31, and only the count and a single time of
                        ' day are restored.
                        DateTimeAtTimeMonth.Value = .TimeMonth
                    End If
                End If

                'Tab 2:
                If .CheckShowChanges Then
                    ' The stored flag is True when "do not show changes" was selected, so a True
                    ' value selects RadioButtonDoNotShowChanges. SaveOptions writes it back the
                    ' same way.
                    RadioButtonDoNotShowChanges.Checked = True
                Else
                    RadioButtonShowChanges.Checked = True
                End If

                ' The stored value is used directly as a list index, so it must lie within the
                ' items of the conflict combo, or the assignment throws.
                ComboBoxTab2ConfictDetected.SelectedIndex = .IfConflict

                'Tab3:
                CheckBoxAppEndDate.Checked = .AppEnd <> 0
                ' Tab 3 flags are stored as numbers. Any nonzero value loads as checked, and
                ' SaveOptions writes back only 1 or 0.
                CheckBoxAppStartDate.Checked = .AppStart <> 0
                CheckBoxContactsCompany.Checked = .ContactCompany <> 0
                CheckBoxContactsEmail.Checked = .ContactEmail <> 0
                CheckBoxJournalEndDate.Checked = .JournalEnd <> 0
                CheckBoxJournalStartDate.Checked = .JournalStart <> 0
                CheckBoxJournalType.Checked = .JournalType <> 0
                CheckBoxMailSenderEmail.Checked = .MailSender <> 0
                CheckBoxMailSentDateTime.Checked = .MailSent <> 0
                CheckBoxPostCreationDate.Checked = .PostCreation <> 0
                CheckBoxPostPoster.Checked = .PostPoster <> 0
                CheckBoxTasksDueDate.Checked = .TaskDue <> 0
                CheckBoxTasksStartDate.Checked = .TaskStart <> 0
                CheckBoxTasksStatus.Checked = .TaskStatus <> 0
            End With
        Catch ex As Exception
            ' The rethrow lets Load's Catch stop the rest of Load. The logger records the original
            ' message, while the new exception carries only a fixed text.
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_FillOptions()", "")
            Throw New Exception("Error have been already logged in FormSettings_FillOptions()")
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the Run key holds an entry for this program whose data matches, ignoring
    ''' case, the exact string that SetAutoRun writes. It returns False when the key is missing, the
    ''' value is absent, the data points elsewhere, or reading fails.
    ''' </summary>
    Private Function IsAutoRun() As Boolean
        Try
            Dim rKey As String = Application.ProductName
            Dim sKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
            Dim sValue As String = """" & Application.ExecutablePath.ToLower & """" & " /min"

            Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)

            If Not (objKey Is Nothing) Then
                ' "?" is the fallback when the value name is absent. It can never equal the quoted
                ' path string, so a missing entry reads as not auto-run.
                Dim Value As String = CStr(objKey.GetValue(rKey, "?"))
                objKey.Close()
                ' Both sides are lower-cased. An entry differing only in letter case still counts
                ' as ours, but one with other arguments or another path does not.
                If Value.ToLower = sValue.ToLower Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_IsAutoRun()", "")
        End Try
        ' Reached when the key cannot be opened or an exception was logged. Both cases are treated
        ' as "not set to run at startup".
        Return False
    End Function

    ''' <summary>
    ''' Writes every control back to SettingsFormSettings.Default, persists the settings, then asks
    ''' FormMain to reset its timer. Failures are logged and rethrown, so the callers can tell a
    ''' failed save from a successful one.
    ''' </summary>
    Private Sub SaveOptions()
        Try
            ' The registry entry is updated first, and separately: SetAutoRun logs its own errors
            ' and does not rethrow, so a registry failure does not block saving the other
            ' settings.
            SetAutoRun()
            With SettingsFormSettings.Default
                .UpdateManually = RadioButtonManually.Checked
                ' In manual mode the four frequency flags and their values keep whatever was
                ' stored before. Only UpdateManually changes.
                If Not .UpdateManually Then
                    .UpdateHourly = RadioButtonHourly.Checked
                    .UpdateDaily = RadioButtonDaily.Checked
                    .UdateWeekly = RadioButtonWeekly.Checked
                    .UpdateMonthly = RadioButtonMonthly.Checked

                    ' The index is stored so FillOptions can reselect the entry, and its interval
                    ' is converted to seconds. The case list must match the 12 items built in
                    ' FillTexts.
                    If RadioButtonHourly.Checked Then
                        .SelectedTimeIndex = ComboBoxTab1Every.SelectedIndex
                        ' Maps the list index to seconds. For example, index 4 gives 1*60*60 =
                        ' 3600 and index 8 gives 6*60*60 = 21600. With no selection (index -1), no
                        ' case matches and EverySeconds keeps its previous value.
                        Select Case ComboBoxTab1Every.SelectedIndex
                            Case 0
                                .EverySeconds = 5 * 60
                            Case 1
                                .EverySeconds = 10 * 60
                            Case 2
                                .EverySeconds = 15 * 60
                            Case 3
                                .EverySeconds = 30 * 60
                            Case 4
                                .EverySeconds = 1 * 60 * 60
                            Case 5
                                .EverySeconds = 2 * 60 * 60
                            Case 6
                                .EverySeconds = 3 * 60 * 60
                            Case 7
                                .EverySeconds = 4 * 60 * 60
                            Case 8
                                .EverySeconds = 6 * 60 * 60
                            Case 9
                                .EverySeconds = 8 * 60 * 60
                            Case 10
                                .EverySeconds = 10 * 60 * 60
                            Case 11
                                .EverySeconds = 12 * 60 * 60
                        End Select
                    ElseIf RadioButtonDaily.Checked Then
                        ' NumericUpDown1.Value is a Decimal and is converted implicitly to the
                        ' setting's type. Its range is limited by the Maximum set in the frequency
                        ' handlers.
                        .EveryLeft = NumericUpDown1.Value
                        .Time1Bool = CheckBoxTime1.Checked
                        .Time2Bool = CheckBoxTime2.Checked
                        .Time3Bool = CheckBoxTime3.Checked

                        ' SpecifyKind marks the picker's value as local time without shifting it,
                        ' so the stored clock time equals what the user sees.
                        .Time1 = DateTime.SpecifyKind(DateTimePickerTime1.Value, DateTimeKind.Local)
                        .Time2 = DateTime.SpecifyKind(DateTimePickerTime2.Value, DateTimeKind.Local)
                        .Time3 = DateTime.SpecifyKind(DateTimePickerTime3.Value, DateTimeKind.Local)
                    ElseIf RadioButtonWeekly.Checked Then
                        ' The weekly branch saves the same count and times as the daily one, plus
                        ' the seven day flags below.
                        .EveryLeft = NumericUpDown1.Value
                        .Time1Bool = CheckBoxTime1.Checked
                        .Time2Bool = CheckBoxTime2.Checked
                        .Time3Bool = CheckBoxTime3.Checked

                        .Time1 = DateTime.SpecifyKind(DateTimePickerTime1.Value, DateTimeKind.Local)
                        .Time2 = DateTime.SpecifyKind(DateTimePickerTime2.Value, DateTimeKind.Local)
                        .Time3 = DateTime.SpecifyKind(DateTimePickerTime3.Value, DateTimeKind.Local)

                        .Sun = CheckBoxSun.Checked
                        .Mon = CheckBoxMon.Checked
                        .Tue = CheckBoxTue.Checked
                        .Wed = CheckBoxWed.Checked
                        .Thu = CheckBoxThu.Checked
                        .Fri = CheckBoxFri.Checked
                        .Sat = CheckBoxSat.Checked
                    ElseIf RadioButtonMonthly.Checked Then
                        .EveryLeft = NumericUpDown1.Value

                        ' Monthly mode stores only the count and one time of day, marked as local
                        ' time like the daily and weekly times.
                        .TimeMonth = DateTime.SpecifyKind(DateTimeAtTimeMonth.Value, DateTimeKind.Local)

                    End If
                End If

                ' True means "do not show changes" is selected, the same meaning that FillOptions
                ' reads back.
                .CheckShowChanges = RadioButtonDoNotShowChanges.Checked
                ' The selected position is stored. An empty selection would store -1, which
                ' FillOptions would then try to select.
                .IfConflict = ComboBoxTab2ConfictDetected.SelectedIndex

                'Tab3:
                If CheckBoxAppEndDate.Checked Then .AppEnd = 1 Else .AppEnd = 0
                ' Each checkbox is stored as 1 or 0. The set saved here matches the 14 boxes that
                ' FillOptions loads and that ButtonSetDefaults checks.
                If CheckBoxAppStartDate.Checked Then .AppStart = 1 Else .AppStart = 0
                If CheckBoxContactsCompany.Checked Then .ContactCompany = 1 Else .ContactCompany = 0
                If CheckBoxContactsEmail.Checked Then .ContactEmail = 1 Else .ContactEmail = 0
                If CheckBoxJournalEndDate.Checked Then .JournalEnd = 1 Else .JournalEnd = 0
                If CheckBoxJournalStartDate.Checked Then .JournalStart = 1 Else .JournalStart = 0
                If CheckBoxJournalType.Checked Then .JournalType = 1 Else .JournalType = 0
                If CheckBoxMailSenderEmail.Checked Then .MailSender = 1 Else .MailSender = 0
                If CheckBoxMailSentDateTime.Checked Then .MailSent = 1 Else .MailSent = 0
                If CheckBoxPostCreationDate.Checked Then .PostCreation = 1 Else .PostCreation = 0
                If CheckBoxPostPoster.Checked Then .PostPoster = 1 Else .PostPoster = 0
                If CheckBoxTasksDueDate.Checked Then .TaskDue = 1 Else .TaskDue = 0
                If CheckBoxTasksStartDate.Checked Then .TaskStart = 1 Else .TaskStart = 0
                If CheckBoxTasksStatus.Checked Then .TaskStatus = 1 Else .TaskStatus = 0

                ' Save runs after every field is assigned, so a failure earlier in the block
                ' leaves nothing persisted from this call.
                .Save()

            End With


            ' Runs only after Save returns. Any exception above skips it, and the Catch reports
            ' that failure.
            FormMain.SetTimer()
        Catch ex As Exception
            ' The rethrow lets ButtonApply_Click keep Apply enabled and ButtonOK_Click keep the
            ' form open when saving fails.
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ApplyOptions()", "")
            Throw New Exception("Error have been already logged in FormSettings_ApplyOptions()")
        End Try
    End Sub

    ''' <summary>
    ''' Shows only the interval combo and its label, and hides the day, week and month controls. The
    ''' other three options are unchecked explicitly, so exactly one frequency stays selected
    ''' however the buttons are grouped.
    ''' </summary>
    Private Sub RadioButtonHourly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonHourly.CheckedChanged
        Try
            ' Each handler acts only on the button becoming checked. The uncheck event of the
            ' button being switched away from does nothing but enable Apply.
            If RadioButtonHourly.Checked Then
                RadioButtonDaily.Checked = False
                RadioButtonMonthly.Checked = False
                RadioButtonWeekly.Checked = False
                LabelTab1Every.Visible = True
                LabelDay.Visible = False
                LabelDay1.Visible = False
                LabelEvery.Visible = False
                LabelMonth.Visible = False
                LabelWeek.Visible = False
                NumericUpDown1.Visible = False
                ComboBoxTab1Every.Visible = True
                LabelAtTime.Visible = False
                DateTimeAtTimeMonth.Visible = False
                VisibleWeeks(False)
                CheckBoxTime1.Visible = False
                CheckBoxTime2.Visible = False
                CheckBoxTime3.Visible = False
                DateTimePickerTime1.Visible = False
                DateTimePickerTime2.Visible = False
                DateTimePickerTime3.Visible = False
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonHourly_CheckedChanged()", "")
        Finally
            ' Apply is enabled whether the button was checked or unchecked, including during
            ' FillOptions. Shown resets it afterwards.
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the "every N days" count and the three optional times, and hides the interval combo
    ''' and the monthly time.
    ''' </summary>
    Private Sub RadioButtonDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDaily.CheckedChanged
        Try
            If RadioButtonDaily.Checked Then
                ' Maximum is set before the other controls change, so the count stays within 0 to
                ' 99 in daily mode. A larger value is clamped or rejected by NumericUpDown itself.
                NumericUpDown1.Maximum = 99
                RadioButtonHourly.Checked = False
                RadioButtonMonthly.Checked = False
                RadioButtonWeekly.Checked = False
                LabelTab1Every.Visible = False
                LabelDay.Visible = True
                LabelDay1.Visible = False
                LabelEvery.Visible = True
                LabelMonth.Visible = False
                LabelWeek.Visible = False
                NumericUpDown1.Visible = True
                ComboBoxTab1Every.Visible = False
                LabelAtTime.Visible = False
                DateTimeAtTimeMonth.Visible = False
                VisibleWeeks(False)
                CheckBoxTime1.Visible = True
                CheckBoxTime2.Visible = True
                CheckBoxTime3.Visible = True
                DateTimePickerTime1.Visible = True
                DateTimePickerTime2.Visible = True
                DateTimePickerTime3.Visible = True
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonDaily_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Like daily, but also shows the seven day checkboxes and labels the count in weeks.
    ''' </summary>
    Private Sub RadioButtonWeekly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonWeekly.CheckedChanged
        Try
            If RadioButtonWeekly.Checked Then
                ' In weekly mode the count is limited to 9.
                NumericUpDown1.Maximum = 9
                RadioButtonDaily.Checked = False
                RadioButtonHourly.Checked = False
                RadioButtonMonthly.Checked = False
                LabelTab1Every.Visible = False
                LabelDay.Visible = False
                LabelDay1.Visible = False
                LabelEvery.Visible = True
                LabelMonth.Visible = False
                LabelWeek.Visible = True
                NumericUpDown1.Visible = True
                ComboBoxTab1Every.Visible = False
                LabelAtTime.Visible = False
                DateTimeAtTimeMonth.Visible = False
                VisibleWeeks(True)
                CheckBoxTime1.Visible = True
                CheckBoxTime2.Visible = True
                CheckBoxTime3.Visible = True
                DateTimePickerTime1.Visible = True
                DateTimePickerTime2.Visible = True
                DateTimePickerTime3.Visible = True
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonWeekly_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the count with month labels and a single time picker. The three daily times and the
    ''' day checkboxes are hidden.
    ''' </summary>
    Private Sub RadioButtonMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonMonthly.CheckedChanged
        Try
            If RadioButtonMonthly.Checked Then
                ' In monthly mode the count is limited to 31.
                NumericUpDown1.Maximum = 31
                RadioButtonDaily.Checked = False
                RadioButtonHourly.Checked = False
                RadioButtonWeekly.Checked = False
                LabelTab1Every.Visible = False
                LabelDay.Visible = False
                LabelDay1.Visible = True
                LabelEvery.Visible = False
                LabelMonth.Visible = True
                LabelWeek.Visible = False
                NumericUpDown1.Visible = True
                ComboBoxTab1Every.Visible = False
                LabelAtTime.Visible = True
                DateTimeAtTimeMonth.Visible = True
                VisibleWeeks(False)
                CheckBoxTime1.Visible = False
                CheckBoxTime2.Visible = False
                CheckBoxTime3.Visible = False
                DateTimePickerTime1.Visible = False
                DateTimePickerTime2.Visible = False
                DateTimePickerTime3.Visible = False
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonMonthly_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides all seven day checkboxes together. Only the weekly handler passes True.
    ''' </summary>
    Private Sub VisibleWeeks(ByVal Value As Boolean)
        Try
            'control visible of week controls
            CheckBoxFri.Visible = Value
            CheckBoxMon.Visible = Value
            CheckBoxSat.Visible = Value
            CheckBoxSun.Visible = Value
            CheckBoxThu.Visible = Value
            CheckBoxTue.Visible = Value
            CheckBoxWed.Visible = Value
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_VisibleWeeks()", "")
            Throw New Exception("Error have been already logged in FormSettings_VisibleWeeks()")
        End Try
    End Sub

    ''' <summary>
    ''' Manual mode hides the whole automatic schedule group, while the frequency controls inside it
    ''' keep their values.
    ''' </summary>
    Private Sub RadioButtonManually_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonManually.CheckedChanged
        Try
            If RadioButtonManually.Checked Then
                RadioButtonAutomatically.Checked = False
                GroupBoxStartAutomatically.Visible = False
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonManually_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the schedule group again. The frequency controls inside it keep the layout set by
    ''' their last checked handler.
    ''' </summary>
    Private Sub RadioButtonAutomatically_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAutomatically.CheckedChanged
        Try
            If RadioButtonAutomatically.Checked Then
                RadioButtonManually.Checked = False
                GroupBoxStartAutomatically.Visible = True
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonAutomatically_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' This pair of handlers keeps exactly one of the two show-changes options checked by clearing
    ''' the other one explicitly.
    ''' </summary>
    Private Sub RadioButtonShowChanges_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonShowChanges.CheckedChanged
        Try
            If RadioButtonShowChanges.Checked Then
                RadioButtonDoNotShowChanges.Checked = False
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_RadioButtonShowChanges_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the handler above for the opposite option.
    ''' </summary>
    Private Sub RadioButtonDoNotShowChanges_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDoNotShowChanges.CheckedChanged
        Try
            If RadioButtonDoNotShowChanges.Checked Then
                RadioButtonShowChanges.Checked = False
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettingsRadioButtonDoNotShowChanges_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sets every caption from LanguageHelper.GetString, using the form name and a key per control.
    ''' Failures are logged and rethrown to Load.
    ''' </summary>
    Private Sub FillTexts()
        Try

            Me.Text = LanguageHelper.GetString(Me.Name, "FormSettings.Text")
            CheckBoxStartUp.Text = LanguageHelper.GetString(Me.Name, "CheckBoxStartUp.Text")
            ButtonHelp.Text = LanguageHelper.GetString(Me.Name, "ButtonHelp.Text")
            ButtonOK.Text = LanguageHelper.GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = LanguageHelper.GetString(Me.Name, "ButtonCancel.Text")
            ButtonApply.Text = LanguageHelper.GetString(Me.Name, "ButtonApply.Text")

            CheckBoxTime1.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTime1.Text")
            CheckBoxTime2.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTime2.Text")
            CheckBoxTime3.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTime3.text ")
            'weekly:
            LabelDay1.Text = LanguageHelper.GetString(Me.Name, "LabelDay1.text")
            LabelWeek.Text = LanguageHelper.GetString(Me.Name, "LabelWeek.text")
            'Daily:
            LabelDay.Text = LanguageHelper.GetString(Me.Name, "LabelDay.text")
            'Monthly:
            LabelMonth.Text = LanguageHelper.GetString(Me.Name, "LabelMonth.text")
            CheckBoxFri.Text = LanguageHelper.GetString(Me.Name, "CheckBoxFri.text")
            CheckBoxMon.Text = LanguageHelper.GetString(Me.Name, "CheckBoxMon.text")
            CheckBoxSat.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSat.text")
            CheckBoxSun.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSun.text")
            CheckBoxThu.Text = LanguageHelper.GetString(Me.Name, "CheckBoxThu.text")
            CheckBoxTue.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTue.text")
            CheckBoxWed.Text = LanguageHelper.GetString(Me.Name, "CheckBoxWed.text")

            'tab 1
            TabPage1.Text = LanguageHelper.GetString(Me.Name, "TabPage1.Text")
            LabelTab1General.Text = LanguageHelper.GetString(Me.Name, "LabelTab1General.Text")
            LabelTab1Top.Text = LanguageHelper.GetString(Me.Name, "LabelTab1Top.Text")
            LabelTab1Every.Text = LanguageHelper.GetString(Me.Name, "LabelTab1Every.Text")
            RadioButtonAutomatically.Text = LanguageHelper.GetString(Me.Name, "RadioButtonAutomatically.Text")
            RadioButtonManually.Text = LanguageHelper.GetString(Me.Name, "RadioButtonManually.Text")
            GroupBoxStartAutomatically.Text = LanguageHelper.GetString(Me.Name, "GroupBoxStartAutomatically.Text")
            RadioButtonHourly.Text = LanguageHelper.GetString(Me.Name, "RadioButtonHourly.Text")
            RadioButtonDaily.Text = LanguageHelper.GetString(Me.Name, "RadioButtonDaily.Text")
            RadioButtonWeekly.Text = LanguageHelper.GetString(Me.Name, "RadioButtonWeekly.Text")
            RadioButtonMonthly.Text = LanguageHelper.GetString(Me.Name, "RadioButtonMonthly.Text")
            ' Items are replaced by position, not added, so the combo must already hold 12
            ' entries. Each text is a number plus a localized unit, for example "30 " plus the
            ' "Min" string. The order must match the seconds mapping in SaveOptions.
            ComboBoxTab1Every.Items(0) = 5 & " " & LanguageHelper.GetString(Me.Name, "Min")
            ComboBoxTab1Every.Items(1) = 10 & " " & LanguageHelper.GetString(Me.Name, "Min")
            ComboBoxTab1Every.Items(2) = 15 & " " & LanguageHelper.GetString(Me.Name, "Min")
            ComboBoxTab1Every.Items(3) = 30 & " " & LanguageHelper.GetString(Me.Name, "Min")
            ComboBoxTab1Every.Items(4) = 1 & " " & LanguageHelper.GetString(Me.Name, "Hour")
            ComboBoxTab1Every.Items(5) = 2 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ComboBoxTab1Every.Items(6) = 3 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ComboBoxTab1Every.Items(7) = 4 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ComboBoxTab1Every.Items(8) = 6 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ComboBoxTab1Every.Items(9) = 8 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ComboBoxTab1Every.Items(10) = 10 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ComboBoxTab1Every.Items(11) = 12 & " " & LanguageHelper.GetString(Me.Name, "Hours")
            ' LabelEvery deliberately reuses the caption key of LabelTab1Every, so both show the
            ' same text.
            LabelEvery.Text = LanguageHelper.GetString(Me.Name, "LabelTab1Every.Text")
            ComboBoxTab1Every.SelectedItem = 3
            LabelAtTime.Text = LanguageHelper.GetString(Me.Name, "LabelAtTime.Text")

            'tab 2
            TabPage2.Text = LanguageHelper.GetString(Me.Name, "TabPage2.Text")
            LabelTab2SyncFilters.Text = LanguageHelper.GetString(Me.Name, "LabelTab2SyncFilters.Text")
            LabelTab2Top.Text = LanguageHelper.GetString(Me.Name, "LabelTab2Top.Text")
            ButtonContactFilters.Text = LanguageHelper.GetString(Me.Name, "ButtonContactFilters.Text")
            ButtonEmailFilters.Text = LanguageHelper.GetString(Me.Name, "ButtonEmailFilters.Text")
            ButtonJournalFilters.Text = LanguageHelper.GetString(Me.Name, "ButtonJournalFilters.Text")
            ButtonTaskFilters.Text = LanguageHelper.GetString(Me.Name, "ButtonTaskFilters.Text")
            ButtonCalendarFilters.Text = LanguageHelper.GetString(Me.Name, "ButtonCalendarFilters.Text")
            LabelTab2OtherSettings.Text = LanguageHelper.GetString(Me.Name, "LabelTab2OtherSettings.Text")
            RadioButtonShowChanges.Text = LanguageHelper.GetString(Me.Name, "RadioButtonShowChanges.Text")
            RadioButtonDoNotShowChanges.Text = LanguageHelper.GetString(Me.Name, "RadioButtonDoNotShowChanges.Text")
            LabelTab2IfConflict.Text = LanguageHelper.GetString(Me.Name, "LabelTab2IfConflict.Text")
            ' Replaces the first two existing conflict options in place. The saved IfConflict
            ' index refers to these positions.
            ComboBoxTab2ConfictDetected.Items(0) = LanguageHelper.GetString(Me.Name, "ComboBoxTab2ConfictDetected.Items(0)")
            ComboBoxTab2ConfictDetected.Items(1) = LanguageHelper.GetString(Me.Name, "ComboBoxTab2ConfictDetected.Items(1)")

            'Tab 3
            TabPage3.Text = LanguageHelper.GetString(Me.Name, "TabPage3.Text")
            LabelTab3Top.Text = LanguageHelper.GetString(Me.Name, "LabelTab3Top.Text")
            LabelTab3Mail.Text = LanguageHelper.GetString(Me.Name, "LabelTab3Mail.Text")
            LabelTab3App.Text = LanguageHelper.GetString(Me.Name, "LabelTab3App.Text")
            LabelTab3Contacts.Text = LanguageHelper.GetString(Me.Name, "LabelTab3Contacts.Text")
            LabelTab3Journal.Text = LanguageHelper.GetString(Me.Name, "LabelTab3Journal.Text")
            LabelTab3Post.Text = LanguageHelper.GetString(Me.Name, "LabelTab3Post.Text")
            LabelTab3Tasks.Text = LanguageHelper.GetString(Me.Name, "LabelTab3Tasks.Text")

            CheckBoxAppEndDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxAppEndDate.Text")
            CheckBoxAppStartDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxAppStartDate.Text")
            CheckBoxAppSubject.Text = LanguageHelper.GetString(Me.Name, "CheckBoxAppSubject.Text")

            CheckBoxContactsCompany.Text = LanguageHelper.GetString(Me.Name, "CheckBoxContactsCompany.Text")
            CheckBoxContactsEmail.Text = LanguageHelper.GetString(Me.Name, "CheckBoxContactsEmail.Text")
            CheckBoxContactsFullName.Text = LanguageHelper.GetString(Me.Name, "CheckBoxContactsFullName.Text")

            CheckBoxJournalEndDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxJournalEndDate.Text")
            CheckBoxJournalStartDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxJournalStartDate.Text")
            CheckBoxJournalSubject.Text = LanguageHelper.GetString(Me.Name, "CheckBoxJournalSubject.Text")
            CheckBoxJournalType.Text = LanguageHelper.GetString(Me.Name, "CheckBoxJournalType.Text")

            CheckBoxMailSenderEmail.Text = LanguageHelper.GetString(Me.Name, "CheckBoxMailSenderEmail.Text")
            CheckBoxMailSentDateTime.Text = LanguageHelper.GetString(Me.Name, "CheckBoxMailSentDateTime.Text")
            CheckBoxMailSubject.Text = LanguageHelper.GetString(Me.Name, "CheckBoxMailSubject.Text")

            CheckBoxPostCreationDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxPostCreationDate.Text")
            CheckBoxPostPoster.Text = LanguageHelper.GetString(Me.Name, "CheckBoxPostPoster.Text")
            CheckBoxPostSubject.Text = LanguageHelper.GetString(Me.Name, "CheckBoxPostSubject.Text")

            CheckBoxTasksDueDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTasksDueDate.Text")
            CheckBoxTasksStartDate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTasksStartDate.Text")
            CheckBoxTasksStatus.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTasksStatus.Text")
            CheckBoxTasksSubject.Text = LanguageHelper.GetString(Me.Name, "CheckBoxTasksSubject.Text")

            ButtonSetDefaults.Text = LanguageHelper.GetString(Me.Name, "ButtonSetDefaults.Text")

        Catch ex As Exception
            ' The rethrow reaches Load's Catch, so a missing string stops Load before the defaults
            ' and FillOptions run.
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_FillTexts()", "")
            Throw New Exception("Error have been already logged in FormSettings_FillTexts()")
        End Try

    End Sub

    ''' <summary>
    ''' Saves and then disables Apply, which marks that nothing is left to apply.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Try
            SaveOptions()
            ' Skipped when SaveOptions throws, so Apply stays enabled and the user can retry.
            ButtonApply.Enabled = False
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonApply_Click()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Saves before closing. The form closes only if SaveOptions finished without throwing.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            SaveOptions()
            Me.Close()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonOK_Click()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Each filter button opens its dialog modally through the form's default instance. Nothing
    ''' from the dialog is read back here.
    ''' </summary>
    Private Sub ButtonEmailFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEmailFilters.Click
        Try
            FormEmailFilters.ShowDialog()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonEmailFilters_Click()", "")
        End Try
    End Sub

    Private Sub ButtonCalendarFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalendarFilters.Click
        Try
            FormCalendarFilters.ShowDialog()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonCalendarFilters_Click()", "")
        End Try
    End Sub

    Private Sub ButtonJournalFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonJournalFilters.Click
        Try
            FormJournalFilters.ShowDialog()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonJournalFilters_Click()", "")
        End Try
    End Sub

    Private Sub ButtonTaskFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTaskFilters.Click
        Try
            FormTaskFilters.ShowDialog()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonTaskFilters_Click()", "")
        End Try
    End Sub

    Private Sub ButtonContactFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonContactFilters.Click
        Try
            FormContactFilters.ShowDialog()
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_ButtonContactFilters_Click()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the defaults button only on the third tab, where the field checkboxes it resets are
    ''' located.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If TabControl1.SelectedIndex = 2 Then
                ButtonSetDefaults.Visible = True
            Else
                ButtonSetDefaults.Visible = False
            End If
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_TabControl1_SelectedIndexChanged()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the same 14 field checkboxes that SaveOptions persists. They are not saved until
    ''' Apply or OK is pressed.
    ''' </summary>
    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            CheckBoxAppEndDate.Checked = True
            CheckBoxAppStartDate.Checked = True
            CheckBoxContactsCompany.Checked = True
            CheckBoxContactsEmail.Checked = True
            CheckBoxJournalEndDate.Checked = True
            CheckBoxJournalStartDate.Checked = True
            CheckBoxJournalType.Checked = True
            CheckBoxMailSenderEmail.Checked = True
            CheckBoxMailSentDateTime.Checked = True
            CheckBoxPostCreationDate.Checked = True
            CheckBoxPostPoster.Checked = True
            CheckBoxTasksDueDate.Checked = True
            CheckBoxTasksStartDate.Checked = True
            CheckBoxTasksStatus.Checked = True
            ' Set explicitly, although each checkbox's own handler already enables Apply when its
            ' state changes.
            ButtonApply.Enabled = True
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_TabControl1_ButtonSetDefaults_Click()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Together with the two handlers below, this keeps at least one of the three daily times
    ''' checked. If this box is unchecked while the other two are off, it is checked again. The
    ''' re-check fires this handler once more, and that second pass makes no further change.
    ''' </summary>
    Private Sub CheckBoxTime1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTime1.CheckedChanged
        Try
            If (Not CheckBoxTime2.Checked) And (Not CheckBoxTime3.Checked) Then CheckBoxTime1.Checked = True
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_CheckBoxTime1_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Same rule, applied to the second time checkbox.
    ''' </summary>
    Private Sub CheckBoxTime2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTime2.CheckedChanged
        Try
            If (Not CheckBoxTime1.Checked) And (Not CheckBoxTime3.Checked) Then CheckBoxTime2.Checked = True
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_CheckBoxTime2_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Same rule, applied to the third time checkbox.
    ''' </summary>
    Private Sub CheckBoxTime3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTime3.CheckedChanged
        Try
            If (Not CheckBoxTime1.Checked) And (Not CheckBoxTime2.Checked) Then CheckBoxTime3.Checked = True
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormSettings_CheckBoxTime3_CheckedChanged()", "")
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' Each day handler keeps at least one weekday checked by re-checking its own box when all six
    ''' other days are off. Unlike most handlers here, these have no Try block.
    ''' </summary>
    Private Sub CheckBoxSun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSun.CheckedChanged
        If Not (CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then CheckBoxSun.Checked = True
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMon.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then CheckBoxMon.Checked = True
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxTue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTue.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then CheckBoxTue.Checked = True
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxWed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWed.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then CheckBoxWed.Checked = True
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxThu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxThu.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then CheckBoxThu.Checked = True
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxFri_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFri.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxSat.Checked) Then CheckBoxFri.Checked = True
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxSat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSat.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked) Then CheckBoxSat.Checked = True
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the help topic for the current tab, choosing it by the selected page's TabIndex. Any
    ''' other value falls back to the overview topic. Nothing happens if the shared help object is
    ''' not set.
    ''' </summary>
    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try
            Select Case TabControl1.SelectedTab.TabIndex
                Case 0
                    If Not FTMainVariables.oLib4Team Is Nothing Then FTMainVariables.oLib4Team.ShowContextHelp("Synchronization_Schedule.htm")
                Case 1
                    If Not FTMainVariables.oLib4Team Is Nothing Then FTMainVariables.oLib4Team.ShowContextHelp("Synchronization_Options.htm")
                Case 2
                    If Not FTMainVariables.oLib4Team Is Nothing Then FTMainVariables.oLib4Team.ShowContextHelp("Advanced_Options.htm")
                Case Else
                    If Not FTMainVariables.oLib4Team Is Nothing Then FTMainVariables.oLib4Team.ShowContextHelp("overview.htm")
            End Select
        Catch ex As Exception
            If Not FTMainVariables.ErrLog Is Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "Form_Changes_ButtonHelp_Click()", "")
        End Try
    End Sub


    ''' <summary>
    ''' This handler and the similar ones below only mark the form as changed by enabling Apply.
    ''' </summary>
    Private Sub CheckBoxAppEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAppEndDate.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs after Load has finished. It cancels the Apply enabling caused by the programmatic
    ''' changes in FillOptions, so Apply starts disabled.
    ''' </summary>
    Private Sub FormSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ButtonApply.Enabled = False
    End Sub

    Private Sub CheckBoxAppStartDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAppStartDate.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' The subject and full-name checkboxes also enable Apply, although SaveOptions does not store
    ''' them.
    ''' </summary>
    Private Sub CheckBoxAppSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAppSubject.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxContactsCompany_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxContactsCompany.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxContactsEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxContactsEmail.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxContactsFullName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxContactsFullName.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxJournalEndDate.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalStartDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxJournalStartDate.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxJournalSubject.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxJournalType.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMailSenderEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMailSenderEmail.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMailSentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMailSentDateTime.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMailSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMailSubject.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxPostCreationDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPostCreationDate.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxPostPoster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPostPoster.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxPostSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPostSubject.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' TextChanged is used for both combos, so any change to the displayed text, including the
    ''' localized item replacement in FillTexts, enables Apply.
    ''' </summary>
    Private Sub ComboBoxTab1Every_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTab1Every.TextChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub ComboBoxTab2ConfictDetected_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTab2ConfictDetected.TextChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Fires when the monthly time picker or any of the three daily time pickers changes. Each one
    ''' only enables Apply.
    ''' </summary>
    Private Sub DateTimeAtTimeMonth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimeAtTimeMonth.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimePickerTime1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime1.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimePickerTime2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime2.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimePickerTime3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime3.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Fires for user edits and for the value loaded by FillOptions, which Shown later resets.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' The only handler that honors IgnoreCheckEvent. The registry itself is written only by
    ''' SaveOptions, through SetAutoRun.
    ''' </summary>
    Private Sub CheckBoxStartUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxStartUp.CheckedChanged
        Try
            ' Exit Sub still runs the Finally below, so the flag is cleared even on the swallowed
            ' event.
            If IgnoreCheckEvent Then Exit Sub
            ButtonApply.Enabled = True
        Catch ex As Exception

        Finally
            ' Clearing the flag here means that every later CheckedChanged enables Apply normally.
            IgnoreCheckEvent = False
        End Try
    End Sub
End Class
