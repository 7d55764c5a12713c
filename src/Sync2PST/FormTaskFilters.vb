' Lets the user edit the task sync filters held in SettingsTaskFilter.Default. On load the form
' fills localized captions, copies the stored settings into three check boxes and passes the
' category list box with the settings to ModuleCategories.FillCategories. OK writes the controls
' back, saves and closes, while Set Defaults only resets the check boxes. The helper routines log
' and rethrow, so the calling event handler stops at the first failure and logs it once more; the
' event handlers themselves log and swallow.
Imports JaldaRel.Helpers

Public Class FormTaskFilters

    ''' <summary>
    ''' Order matters: captions, then check boxes, then categories. An exception from FillTexts or
    ''' FillSettings skips the remaining steps and is logged both inside the helper and here.
    ''' </summary>
    Private Sub FormTaskFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim errLocation As Int32
        Try
            errLocation = 100
            FillTexts()

            errLocation = 110
            FillSettings()

            errLocation = 120
            ModuleCategories.FillCategories(ListBoxCategories, SettingsTaskFilter.Default)

        Catch ex As Exception
            If ErrLog IsNot Nothing Then _
                ErrLog.Log(Err, ex.Message, "FormTaskFilters_FormTaskFilters_Load()")
        End Try
    End Sub
    Private Sub FillSettings()
        Dim errLocation As Int32
        Dim sett As SettingsTaskFilter
        Try
            errLocation = 100
            sett = SettingsTaskFilter.Default

            errLocation = 110
            ' The box shows the inverse of the stored flag, so SyncPrivate True appears unchecked.
            ' SaveSettings applies the same inversion, so a load and save round trip keeps the
            ' value.
            CheckBoxExcludePrivate.Checked = Not sett.SyncPrivate

            errLocation = 120
            CheckBoxDoNotSyncCompleted.Checked = sett.SyncDoNotCompleted

            errLocation = 130
            ' Changing Checked here raises CheckBoxWithCategories_CheckedChanged when the value
            ' differs, which sets whether the category list is enabled.
            CheckBoxWithCategories.Checked = sett.SyncCatergoriesCheck

            sett = Nothing
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormTaskFilters_FillSettings()")
            End If
            Throw New Exception("Error have been already logged in FormTaskFilters_FillSettings()")
        End Try
    End Sub
    Private Sub FillTexts()
        Try

            ' Each caption is looked up by the form's Name plus a control key; the exclude-private
            ' box uses the key CheckBoxSyncPrivate.Text.
            Me.Text = LanguageHelper.GetString(Me.Name, "Me.Text")
            LabelTaskFilters.Text = LanguageHelper.GetString(Me.Name, "LabelTaskFilters.Text")

            CheckBoxExcludePrivate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncPrivate.Text")
            CheckBoxDoNotSyncCompleted.Text = LanguageHelper.GetString(Me.Name, "CheckBoxDoNotSyncCompleted.Text")
            CheckBoxWithCategories.Text = LanguageHelper.GetString(Me.Name, "CheckBoxWithCategories.Text")

            ButtonSetDefaults.Text = LanguageHelper.GetString(Me.Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = LanguageHelper.GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = LanguageHelper.GetString(Me.Name, "ButtonCancel.Text")

        Catch ex As Exception
            If ErrLog IsNot Nothing Then _
                    ErrLog.Log(Err, ex.Message, "FormTaskFilters_FillTexts()")
            Throw New Exception("Error have been already logged in FormTaskFilters_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' SaveSettings rethrows after logging, so on failure Close is skipped and the form
            ' stays open with the user's choices.
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then _
                ErrLog.Log(Err, ex.Message, "FormTaskFilters_ButtonOK_Click()")
        End Try
    End Sub
    Private Sub SaveSettings()
        Dim next_cat As String = ""
        Dim errLocation As Int32
        Dim settings As SettingsTaskFilter
        Try
            errLocation = 100
            settings = SettingsTaskFilter.Default

            errLocation = 110
            settings.SyncPrivate = Not CheckBoxExcludePrivate.Checked

            errLocation = 120
            settings.SyncDoNotCompleted = CheckBoxDoNotSyncCompleted.Checked

            errLocation = 130
            settings.SyncCatergoriesCheck = CheckBoxWithCategories.Checked

            errLocation = 140
            ' The stored category list is cleared and rebuilt only when the filter is on; with it
            ' off, the previously stored list is left unchanged.
            If settings.SyncCatergoriesCheck Then
                errLocation = 150
                settings.SyncCetegoriesString.Clear()

                errLocation = 160
                ' Items left unchecked are the ones stored. Example: with items A, B and C and
                ' only B checked, the setting holds A and C.
                For Each next_cat In ListBoxCategories.Items
                    If Not ListBoxCategories.CheckedItems.Contains(next_cat) Then
                        errLocation = 170
                        settings.SyncCetegoriesString.Add(next_cat)
                    End If
                Next
            End If


            errLocation = 180
            ' Nothing is persisted until this call; the assignments above only change the settings
            ' object.
            settings.Save()
            settings = Nothing
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormTaskFilters_SaveSettings()")
            End If
            Throw New Exception("Error have been already logged in FormTaskFilters_SaveSettings()")
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            If CheckBoxWithCategories.Checked = True Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then _
                    ErrLog.Log(Err, ex.Message, "FormTaskFilters_CheckBoxWithCategories_CheckedChanged()")
        End Try
    End Sub

    Private Sub ButtonSetDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            ' Resets only the controls; the settings are written only if the user then presses OK.
            ' Unchecking the categories box also disables the list through the CheckedChanged
            ' handler when the value changes.
            CheckBoxWithCategories.Checked = False
            CheckBoxDoNotSyncCompleted.Checked = False
            CheckBoxExcludePrivate.Checked = False
        Catch ex As Exception
            If ErrLog IsNot Nothing Then _
                    ErrLog.Log(Err, ex.Message, "FormTaskFilters_ButtonSetDefaults_Click()")
        End Try
    End Sub
End Class
