' Dialog for editing the stored calendar sync filter. On load it sets localized captions, copies
' the SettingsCalendarFilter.Default values into the controls, and has ModuleCategories fill the
' category list. OK writes the controls back and saves them. The helper methods log their own
' failures to ErrLog and then throw a new exception, so the event handler that called them logs a
' second time and skips its remaining steps.
Imports JaldaRel.Helpers
Imports JaldaRel.StoreAccess

Public Class FormCalendarFilters

    Private Sub FormCalendarFilters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StepNo As Integer
        Try
            StepNo = 100
            FillTexts()
            StepNo = 110
            FillSettings()
            StepNo = 120
            ' This runs after FillSettings. Setting the checkboxes there may already have fired
            ' the CheckedChanged handlers that enable or disable the category list and the weeks
            ' box.
            ModuleCategories.FillCategories(ListBoxCategories, SettingsCalendarFilter.Default)
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_FormCalendarFilters_Load()", "")
        End Try
    End Sub

    Private Sub FillSettings()
        Dim StepNo As Integer
        Try
            StepNo = 100
            Dim SetCalFlt As SettingsCalendarFilter = SettingsCalendarFilter.Default
            StepNo = 110
            ' The checkbox is the inverse of SyncPrivate, so checked means private items are not
            ' synced.
            CheckBoxExcludePrivate.Checked = Not SetCalFlt.SyncPrivate
            StepNo = 120
            CheckBoxExcludeWeeks.Checked = SetCalFlt.SyncInLast
            StepNo = 130
            TextBoxLastWeeks.Text = SetCalFlt.SyncWeeks.ToString()
            StepNo = 140
            CheckBoxWithCategories.Checked = SetCalFlt.SyncCatergoriesCheck
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_FillSettings()", "")
            ' This rethrow lets the Load handler stop before filling the categories.
            Throw New Exception("Error have been already logged in FormCalendarFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()
        Try
            Me.Text = LanguageHelper.GetString(Me.Name, "Me.Text")
            LabelCalendarFilters.Text = LanguageHelper.GetString(Me.Name, "LabelCalendarFilters.Text")
            CheckBoxExcludePrivate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncPrivate.Text")
            CheckBoxExcludeWeeks.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncOnlyWeeks.Text")
            LabelWeeks.Text = LanguageHelper.GetString(Me.Name, "LabelWeeks.Text")
            CheckBoxWithCategories.Text = LanguageHelper.GetString(Me.Name, "CheckBoxWithCategories.Text")

            ButtonSetDefaults.Text = LanguageHelper.GetString(Me.Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = LanguageHelper.GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = LanguageHelper.GetString(Me.Name, "ButtonCancel.Text")
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_FillTexts()", "")
            Throw New Exception("Error have been already logged in FormCalendarFilters_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            SaveSettings()
            ' The form closes only if SaveSettings did not throw. Otherwise it stays open with the
            ' user's edits.
            Me.Close()
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_ButtonOK_Click()", "")
        End Try
    End Sub

    Private Sub SaveSettings()
        Dim Category As String = ""
        Dim StepNo As Integer
        Dim SetCalFlt As SettingsCalendarFilter
        Try
            StepNo = 100
            SetCalFlt = SettingsCalendarFilter.Default

            StepNo = 110
            ' This inversion must mirror the one in FillSettings, or the box will flip meaning on
            ' every save.
            SetCalFlt.SyncPrivate = Not CheckBoxExcludePrivate.Checked
            StepNo = 120
            SetCalFlt.SyncInLast = CheckBoxExcludeWeeks.Checked
            Try
                ' CType throws for empty or non-numeric text, and the inner Catch then stores 2.
                ' For example, "5" gives 5 and "" gives 2. The value 2 matches what
                ' ButtonSetDefaults puts in the box.
                SetCalFlt.SyncWeeks = CType(TextBoxLastWeeks.Text, Int64)
            Catch
                SetCalFlt.SyncWeeks = 2
            End Try
            StepNo = 130
            SetCalFlt.SyncCatergoriesCheck = CheckBoxWithCategories.Checked

            StepNo = 140
            ' The stored category list is rewritten only while the filter is enabled. When it is
            ' off, the previously saved list is kept untouched.
            If SetCalFlt.SyncCatergoriesCheck Then
                StepNo = 150
                SetCalFlt.SyncCetegoriesString.Clear()
                StepNo = 160
                'Dodawanie tych kategorii, ktore nie sa zaznaczone
                For Each Category In ListBoxCategories.Items
                    ' Only unchecked items are stored. With items A, B and C where only B is
                    ' checked, the list becomes A and C.
                    If Not ListBoxCategories.CheckedItems.Contains(Category) Then
                        StepNo = 170
                        SetCalFlt.SyncCetegoriesString.Add(Category)
                    End If
                Next
            End If
            StepNo = 180
            ' Nothing is persisted until this call, so a failure in any earlier step leaves the
            ' saved settings unchanged.
            SetCalFlt.Save()
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_SaveSettings()", "")
            Throw New Exception("Error have been already logged in FormCalendarFilters_SaveSettings()")
        End Try
    End Sub

    Private Sub CheckBoxExcludeWeeks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxExcludeWeeks.CheckedChanged
        Try
            ' The weeks box and its label are usable only while the week limit is on.
            If CheckBoxExcludeWeeks.Checked Then
                TextBoxLastWeeks.Enabled = True
                LabelWeeks.Enabled = True
            Else
                TextBoxLastWeeks.Enabled = False
                LabelWeeks.Enabled = False
            End If
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_CheckBoxSyncOnlyMails_CheckedChanged()", "")
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            If CheckBoxWithCategories.Checked Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_CheckBoxWithCategories_CheckedChanged()", "")
        End Try
    End Sub


    Private Sub ButtonSetDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            ' Only the controls are reset, and nothing is saved until OK. Setting the checkboxes
            ' fires their CheckedChanged handlers, which disable the category list and the weeks
            ' box.
            CheckBoxWithCategories.Checked = False
            CheckBoxExcludeWeeks.Checked = False
            TextBoxLastWeeks.Text = "2"
            CheckBoxExcludePrivate.Checked = False
        Catch ex As Exception
            If Not (ErrLog Is Nothing) Then ErrLog.Log(Err, ex.Message, "FormCalendarFilters_ButtonSetDefaults_Click()", "")
        End Try
    End Sub

    Private Sub TextBoxLastWeeks_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLastWeeks.TextChanged
        Try
            ' Assigning Text raises TextChanged again, so characters are dropped from the end
            ' until the text is numeric. For example, "a12" becomes "a1", then "a", then "". An
            ' empty string makes Substring throw, and the empty Catch swallows it, so the box can
            ' be left empty.
            If Not IsNumeric(TextBoxLastWeeks.Text) Then TextBoxLastWeeks.Text = TextBoxLastWeeks.Text.Substring(0, TextBoxLastWeeks.Text.Length - 1)
        Catch
        End Try
    End Sub
End Class
