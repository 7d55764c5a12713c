' Lets the user edit the contact sync filters kept in SettingsContactFilter.Default: whether
' private contacts are synced and whether categories restrict the sync. On load the form sets its
' localized captions, copies the stored settings onto the controls and fills the category list. OK
' writes the controls back and saves them. Helper methods log a failure and then rethrow, so the
' calling event handler logs a second entry. The numbered labels let the logged Err object record
' how far a step got.
Imports JaldaRel.Helpers.LanguageHelper
Imports JaldaRel.OutlookFilters
Imports JaldaRel.Outlook
Imports JaldaRel.UI
Imports JaldaRel.UI.ModuleCategories

Public Class FormContactFilters
    ''' <summary>
    ''' A failure in any step skips the later ones, but the form still opens with whatever was
    ''' already filled.
    ''' </summary>
    Private Sub FormContactFilters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
100:        FillTexts()

110:        FillSettings()

120:        ModuleCategories.FillCategories(ListBoxCategories, SettingsContactFilter.Default)

        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFilters_FormContactFilters_Load()")
        End Try
    End Sub
    Private Sub FillSettings()
        ' The checkbox shows the inverse of SyncPrivate, so SyncPrivate True leaves Exclude
        ' private unchecked.
        Try
100:        With SettingsContactFilter.Default

110:            CheckBoxExcludePrivate.Checked = Not (.SyncPrivate)

120:            CheckBoxWithCategories.Checked = .SyncCatergoriesCheck
            End With

        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFilters_FillSettings()")
            ' The rethrown exception carries only this fixed text, and the caller logs it again
            ' under its own name.
            Throw New Exception("Error have been already logged in FormContactFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()
        Try
            Me.Text = GetString(Me.Name, "Me.Text")
            LabelContactFilters.Text = GetString(Me.Name, "LabelContactFilters.Text")
            ' The resource key uses the name CheckBoxSyncPrivate rather than this control's name.
            CheckBoxExcludePrivate.Text = GetString(Me.Name, "CheckBoxSyncPrivate.Text")

            CheckBoxWithCategories.Text = GetString(Me.Name, "CheckBoxWithCategories.Text")

            ButtonSetDefaults.Text = GetString(Me.Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = GetString(Me.Name, "ButtonCancel.Text")

        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFiltersFillTexts()")
            Throw New Exception("Error have been already logged in FormContactFiltersFillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' If saving throws, Close is skipped and the form stays open with the user's choices.
            SaveSettings()

            Me.Close()
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFilters_ButtonOK_Click()")
        End Try
    End Sub
    Private Sub SaveSettings()
        Dim key As String = ""
        ' SyncPrivate is stored inverted from the checkbox. The category list is rebuilt only
        ' while category filtering is on; otherwise the earlier stored list is kept unchanged.
        Try
100:        With SettingsContactFilter.Default
110:            .SyncPrivate = (Not CheckBoxExcludePrivate.Checked)

120:            .SyncCatergoriesCheck = CheckBoxWithCategories.Checked

130:            If .SyncCatergoriesCheck = True Then
140:                .SyncCetegoriesString.Clear()

150:                For Each key In ListBoxCategories.Items
                        ' Only unchecked items are stored. With items A, B and C and only B
                        ' checked, the saved list becomes A and C.
                        If ListBoxCategories.CheckedItems.Contains(key) = False Then
170:                        .SyncCetegoriesString.Add(key)
                        End If
                    Next
                End If

180:            .Save()
            End With
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFilters_SaveSettings()")
            Throw New Exception("Error have been already logged in FormContactFilters_SaveSettings()")
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            ' The category list can be edited only while category filtering is on. This also runs
            ' when FillSettings or Set defaults change the checkbox.
            If CheckBoxWithCategories.Checked Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFilters_CheckBoxWithCategories_CheckedChanged()")
        End Try
    End Sub
    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try

            ' Unchecking fires CheckedChanged, which disables the list, and nothing is saved until
            ' OK. The defaults are no category filter and private contacts synced.
            CheckBoxWithCategories.Checked = False
            CheckBoxExcludePrivate.Checked = False
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormContactFilters_ButtonSetDefaults_Click()")
        End Try
    End Sub
End Class
