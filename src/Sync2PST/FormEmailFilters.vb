' Edits the email sync filters held in SettingsEmailFilter.Default: whether private items sync, an
' optional limit to the last N weeks, and a category filter. On load it fills localized captions,
' then copies the stored settings into the controls, then fills the category list. The check box
' handlers enable the weeks box and the category list only while their check box is ticked. OK
' writes the controls back and saves. Helper subs log their error and throw a new exception, so
' the calling event handler logs a second entry and stops at that step.
#Region "Imports"

Imports JaldaRel.Helpers

#End Region

Public Class FormEmailFilters

#Region "Form events"

    ' Form_Load
    Private Sub FormEmailFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If any helper fails, loading ends at that step, and the helper's rethrown fixed message
        ' is logged here as a second entry.
        Try
100:        FillTexts()
110:        FillSettings()
120:        FillCategories(ListBoxCategories, SettingsEmailFilter.Default)

        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_FormEmailFilters_Load()", "")
            End If
        End Try

    End Sub

#End Region

#Region "Supporting Subs and Functions"

    ''' <summary>
    ''' The stored SyncPrivate is shown inverted, so SyncPrivate True leaves the exclude box
    ''' unticked. Assigning Checked raises the CheckedChanged handlers below when the value changes,
    ''' which sets the enabled state of the dependent controls.
    ''' </summary>
    Private Sub FillSettings()
        Try
100:        With SettingsEmailFilter.Default
110:            CheckBoxExcludePrivate.Checked = Not .SyncPrivate
120:            CheckBoxSyncOnlyWeeks.Checked = .SyncInLast
130:            TextBoxLastWeeks.Text = .SyncWeeks.ToString
140:            CheckBoxWithCategories.Checked = .SyncCatergoriesCheck
            End With
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_FillSettings()", "")
            End If
            ' The new exception carries only this fixed text, and the original message survives
            ' only in the log.
            Throw New Exception("Error have been already logged in FormEmailFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()

        Try

            Me.Text = LanguageHelper.GetString(Me.Name, "Me.Text")
            LabelEmailFilters.Text = LanguageHelper.GetString(Me.Name, "LabelEmailFilters.Text")
            ' The exclude-private check box takes its caption from the CheckBoxSyncPrivate key.
            CheckBoxExcludePrivate.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncPrivate.Text")
            CheckBoxSyncOnlyWeeks.Text = LanguageHelper.GetString(Me.Name, "CheckBoxSyncOnlyWeeks.Text")
            LabelWeeks.Text = LanguageHelper.GetString(Me.Name, "LabelWeeks.Text")
            CheckBoxWithCategories.Text = LanguageHelper.GetString(Me.Name, "CheckBoxWithCategories.Text")
            ButtonSetDefaults.Text = LanguageHelper.GetString(Me.Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = LanguageHelper.GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = LanguageHelper.GetString(Me.Name, "ButtonCancel.Text")

        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_FillTexts()", "")
            End If
            Throw New Exception("Error have been already logged in FormEmailFilters_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' Close runs only if saving succeeded, so on any error the form stays open with the
            ' user's edits intact.
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_ButtonOK_Click()", "")
            End If
        End Try
    End Sub

    Private Sub SaveSettings()
        Dim item As String = ""
        Try
100:        With SettingsEmailFilter.Default
110:            .SyncPrivate = Not CheckBoxExcludePrivate.Checked
120:            .SyncInLast = CheckBoxSyncOnlyWeeks.Checked
                Try
                    ' CLng rounds fractional text and throws on text it cannot convert. For
                    ' example, "2.6" saves 3, while "" or "abc" falls back to 2 weeks.
                    .SyncWeeks = CLng(TextBoxLastWeeks.Text)
                Catch
                    .SyncWeeks = 2
                End Try
130:            .SyncCatergoriesCheck = CheckBoxWithCategories.Checked
140:            If .SyncCatergoriesCheck Then
150:                .SyncCetegoriesString.Clear()
160:                For Each item In ListBoxCategories.Items
                        ' Only categories left unchecked are stored; for example, items A, B and C
                        ' with B checked store A and C. The list is rebuilt only while the
                        ' category filter is on, otherwise the previously stored list is kept
                        ' unchanged.
                        If Not ListBoxCategories.CheckedItems.Contains(item) Then
170:                        .SyncCetegoriesString.Add(item)
                        End If
                    Next
                End If
180:            .Save()
            End With
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_SaveSettings()", "")
            End If
            Throw New Exception("Error have been already logged in FormEmailFilters_SaveSettings()")
        End Try
    End Sub

    Private Sub CheckBoxSyncOnlyWeeks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSyncOnlyWeeks.CheckedChanged
        Try
            If CheckBoxSyncOnlyWeeks.Checked Then
                TextBoxLastWeeks.Enabled = True
                LabelWeeks.Enabled = True
            Else
                TextBoxLastWeeks.Enabled = False
                LabelWeeks.Enabled = False
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_CheckBoxSyncOnlyWeeks_CheckedChanged()", "")
            End If
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            If CheckBoxWithCategories.Checked Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_CheckBoxWithCategories_CheckedChanged()", "")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only resets the controls, and nothing is stored until OK calls SaveSettings. Unticking the
    ''' two check boxes also disables the weeks box and the category list through their handlers.
    ''' </summary>
    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            CheckBoxWithCategories.Checked = False
            CheckBoxSyncOnlyWeeks.Checked = False
            TextBoxLastWeeks.Text = "2"
            CheckBoxExcludePrivate.Checked = False
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FormEmailFilters_ButtonSetDefaults_Click()", "")
            End If
        End Try
    End Sub

    Private Sub TextBoxLastWeeks_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLastWeeks.TextChanged
        Try
            ' Non-numeric text loses its final character. Assigning Text raises this handler
            ' again, so trimming repeats until the text is numeric. An empty box is not numeric,
            ' so Substring gets length -1 and throws, and the empty catch leaves the box empty.
            ' Text such as "1.5" passes here and is rounded by CLng on save.
            If Not IsNumeric(TextBoxLastWeeks.Text) Then
                TextBoxLastWeeks.Text = TextBoxLastWeeks.Text.Substring(0, TextBoxLastWeeks.Text.Length - 1)
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
