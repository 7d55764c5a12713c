''' <summary>
''' Password prompt for a store: the caller sets FileName before showing it, Load fills the
''' localised texts from the section named after the form, and OK or Enter copies the typed password
''' and the save choice into Password and SavePassword for the caller to read afterwards. Enter and
''' Escape from the form, the password box or the check box all go through one key handler that sets
''' DialogResult, which closes the form when it is shown as a dialog.
''' </summary>
Public Class FormLogon


#Region " Properties "

    Private fileNameValue As String

    Public Property FileName() As String
        Get
            Return fileNameValue
        End Get
        Set(ByVal value As String)
            fileNameValue = value
        End Set
    End Property

    Private pstNameValue As String
    Public Property PSTName() As String
        Get
            Return pstNameValue
        End Get
        Set(ByVal value As String)
            pstNameValue = value
        End Set
    End Property

    Private passwordValue As String
    Public Property Password() As String
        Get
            Return passwordValue
        End Get
        Set(ByVal value As String)
            passwordValue = value
        End Set
    End Property

    Private savePasswordValue As Boolean
    Public Property SavePassword() As Boolean
        Get
            Return savePasswordValue
        End Get
        Set(ByVal value As Boolean)
            savePasswordValue = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Enter copies the inputs through ButtonOK_Click before setting OK, so Password and
    ''' SavePassword are filled whichever way the dialog is accepted; Escape sets Cancel, and other
    ''' keys do nothing.
    ''' </summary>
    Private Sub FormLogon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ButtonOK_Click(sender, e)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                If e.KeyCode = Keys.Escape Then Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormLogon.TextBoxPass_KeyDown()")
        End Try
    End Sub

    Private Sub FormLogon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxPass.Text = ""

        Try
            DialogResult = Windows.Forms.DialogResult.None
            ' The empty Catch ignores positioning failures so that LoadTexts still runs.
            If Not Parent Is Nothing Then
                If Parent.Visible Then
                    StartPosition = FormStartPosition.CenterParent
                Else
                    StartPosition = FormStartPosition.CenterScreen
                End If
            End If
        Catch
        End Try

        'show the localised texts
        LoadTexts()
    End Sub

    Private Sub LoadTexts()
        Try
            ' GetString rethrows after logging, so a failing key stops the remaining assignments
            ' and leaves those controls with their earlier texts.
            Text = FTGetStrings.GetString(Me.Name, "Me.Text")
            ButtonOK.Text = FTGetStrings.GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = FTGetStrings.GetString(Me.Name, "ButtonCancel.Text")
            ' The label text is a format string whose {0} receives FileName, so FileName must be
            ' set before the form loads.
            LabelDescription.Text = String.Format(FTGetStrings.GetString(Me.Name, "labelDescription.Text"), FileName)
            LabelPassword.Text = FTGetStrings.GetString(Me.Name, "LabelPassword.Text")
            CheckBoxSave.Text = FTGetStrings.GetString(Me.Name, "CheckBoxSave.Text")
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FormLogon.LoadTexts()")
        End Try
    End Sub

    Private Sub FormLogon_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Focus is set in Shown rather than Load because a control can take focus only once the
        ' form is visible.
        TextBoxPass.Focus()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Password = TextBoxPass.Text
        SavePassword = CheckBoxSave.Checked
    End Sub

    Private Sub TextBoxPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxPass.KeyDown
        FormLogon_KeyDown(sender, e)
    End Sub

    Private Sub CheckBoxSave_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckBoxSave.KeyDown
        FormLogon_KeyDown(sender, e)
    End Sub

End Class
