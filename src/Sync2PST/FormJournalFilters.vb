' A Windows Forms dialog that edits the stored journal sync filter settings in
' SettingsJournalFilter.Default. On load it sets localized captions, copies the stored values into
' the controls, then fills the category list through ModuleCategories.FillCategories. On OK it
' writes the controls back and saves. FillTexts, FillSettings and SaveSettings log through
' FTMainVariables.ErrLog and rethrow, while the event handlers log and swallow, so one failed step
' skips the later steps of the same handler.
Imports JaldaRel.Helpers

Public Class FormJournalFilters

  Private Sub FormJournalFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Dim lWhere As Int32

    Try
      lWhere = 100
      FillTexts()
      lWhere = 110
      FillSettings()
      lWhere = 120
      ' This runs last, so a failure in FillTexts or FillSettings leaves the category list
      ' unfilled.
      ModuleCategories.FillCategories(ListBoxCategories, SettingsJournalFilter.Default)
    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_FormJournalFilters_Load()")
    End Try

  End Sub

  Private Sub FillSettings()

    Dim lWhere As Int32

    Try
      lWhere = 100
      'Get the settings:
      With SettingsJournalFilter.Default
        lWhere = 110
        ' The checkbox shows the inverse of SyncPrivate: SyncPrivate False appears as checked.
        ' SaveSettings inverts it back.
        CheckBoxExcludePrivate.Checked = Not .SyncPrivate
        lWhere = 120
        CheckBoxSyncOnlyWeeks.Checked = .SyncInLast
        lWhere = 130
        ' The week count is shown as text, and SaveSettings parses it back.
        TextBoxLastWeeks.Text = .SyncWeeks.ToString
        lWhere = 140
        CheckBoxWithCategories.Checked = .SyncCatergoriesCheck
      End With
    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_FillSettings()")
      Throw New Exception("Error have been already logged in FormJournalFilters_FillSettings()")
    End Try

  End Sub

  Private Sub FillTexts()

    Try
      Me.Text = LanguageHelper.GetString(Me.Name, "Me.Text")
      LabelJournalFilters.Text = LanguageHelper.GetString(Me.Name, "LabelJournalFilters.Text")
      CheckBoxExcludePrivate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncPrivate.Text")
      CheckBoxSyncOnlyWeeks.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncOnlyWeeks.Text")
      LabelWeeks.Text = LanguageHelper.GetString(Me.Name, "LabelWeeks.Text")
      CheckBoxWithCategories.Text = LanguageHelper.GetString(Me.Name, "CheckBoxWithCategories.Text")
      ButtonSetDefaults.Text = LanguageHelper.GetString(Me.Name, "ButtonSetDefaults.Text")
      ButtonOK.Text = LanguageHelper.GetString(Me.Name, "ButtonOK.Text")
      ButtonCancel.Text = LanguageHelper.GetString(Me.Name, "ButtonCancel.Text")
    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_FillTexts()")
      Throw New Exception("Error have been already logged in FormJournalFilters_FillTexts()")
    End Try

  End Sub

  Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

    Try
      ' Close is reached only if SaveSettings did not throw, so a failed save keeps the dialog
      ' open.
      SaveSettings()
      Me.Close()
    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_ButtonOK_Click()")
    End Try

  End Sub

  Private Sub SaveSettings()

    Dim lWhere As Int32
    Dim lSettings As SettingsJournalFilter
    Dim Category As String = ""

    Try
      lWhere = 100
      lSettings = SettingsJournalFilter.Default
      lWhere = 110
      lSettings.SyncPrivate = Not CheckBoxExcludePrivate.Checked
      lWhere = 120
      lSettings.SyncInLast = CheckBoxSyncOnlyWeeks.Checked
      ' Text that CLng cannot convert, such as an empty box, falls back to 2 weeks, the same value
      ' ButtonSetDefaults puts in the box. CLng rounds fractions, so "2.6" is stored as 3.
      Try
        lSettings.SyncWeeks = CLng(TextBoxLastWeeks.Text)
      Catch exWeeks As Exception
        lSettings.SyncWeeks = 2
      End Try
      lWhere = 130
      lSettings.SyncCatergoriesCheck = CheckBoxWithCategories.Checked
      lWhere = 140
      ' The stored list is rebuilt from the unticked items. For example, with items A, B and C and
      ' only B ticked, A and C are saved. When the option is off, the previously stored list is
      ' left unchanged.
      If lSettings.SyncCatergoriesCheck = True Then
        lWhere = 150
        lSettings.SyncCetegoriesString.Clear()
        lWhere = 160
        For Each Category In ListBoxCategories.Items
          If ListBoxCategories.CheckedItems.Contains(Category) = False Then
            lWhere = 170
            lSettings.SyncCetegoriesString.Add(Category)
          End If
        Next
      End If

      lSettings.Save()
      lSettings = Nothing

    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_SaveSettings()")
      Throw New Exception("Error have been already logged in FormJournalFilters_SaveSettings()")
    End Try

  End Sub

  Private Sub CheckBoxSyncOnlyWeeks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSyncOnlyWeeks.CheckedChanged

    Try
      ' The week box and its label can be edited only while the week limit is on.
      If CheckBoxSyncOnlyWeeks.Checked = True Then
        TextBoxLastWeeks.Enabled = True
        LabelWeeks.Enabled = True
      Else
        TextBoxLastWeeks.Enabled = False
        LabelWeeks.Enabled = False
      End If

    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_CheckBoxSyncOnlyWeeks_CheckedChanged()")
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
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_CheckBoxWithCategories_CheckedChanged()")
    End Try

  End Sub

  Private Sub ButtonSetDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click

    Try
      ' Each of these assignments fires the matching CheckedChanged handler when the value
      ' changes, which disables the dependent controls. Nothing is stored until OK is clicked.
      CheckBoxWithCategories.Checked = False
      CheckBoxSyncOnlyWeeks.Checked = False
      TextBoxLastWeeks.Text = "2"
      CheckBoxExcludePrivate.Checked = False

    Catch ex As Exception
      If (FTMainVariables.ErrLog IsNot Nothing) Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormJournalFilters_ButtonSetDefaults_Click()")
    End Try

  End Sub

  Private Sub TextBoxLastWeeks_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLastWeeks.TextChanged
    Try
      ' Each non-numeric edit drops only the last character. Setting Text fires this handler
      ' again, so "3a4" becomes "3a" and then "3". Once the box is empty, Substring gets a length
      ' of -1 and throws, and the empty Catch leaves the box blank.
      If Not IsNumeric(TextBoxLastWeeks.Text) Then
        TextBoxLastWeeks.Text = TextBoxLastWeeks.Text.Substring(0, TextBoxLastWeeks.Text.Length - 1)
      End If
    Catch
    End Try

  End Sub

End Class
