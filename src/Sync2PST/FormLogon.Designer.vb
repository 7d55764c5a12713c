<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLogon
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxPass = New System.Windows.Forms.TextBox
        Me.CheckBoxSave = New System.Windows.Forms.CheckBox
        Me.LabelPassword = New System.Windows.Forms.Label
        Me.LabelDescription = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(268, 41)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(58, 23)
        Me.ButtonCancel.TabIndex = 12
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(268, 9)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(58, 23)
        Me.ButtonOK.TabIndex = 11
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'TextBoxPass
        '
        Me.TextBoxPass.Location = New System.Drawing.Point(98, 43)
        Me.TextBoxPass.Name = "TextBoxPass"
        Me.TextBoxPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.TextBoxPass.Size = New System.Drawing.Size(153, 20)
        Me.TextBoxPass.TabIndex = 9
        '
        'CheckBoxSave
        '
        Me.CheckBoxSave.AutoSize = True
        Me.CheckBoxSave.Location = New System.Drawing.Point(11, 90)
        Me.CheckBoxSave.Name = "CheckBoxSave"
        Me.CheckBoxSave.Size = New System.Drawing.Size(218, 17)
        Me.CheckBoxSave.TabIndex = 10
        Me.CheckBoxSave.Text = "Save this password in your password list."
        Me.CheckBoxSave.UseVisualStyleBackColor = True
        '
        'LabelPassword
        '
        Me.LabelPassword.Location = New System.Drawing.Point(12, 43)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.Size = New System.Drawing.Size(80, 20)
        Me.LabelPassword.TabIndex = 7
        Me.LabelPassword.Text = "Password:"
        Me.LabelPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDescription
        '
        Me.LabelDescription.AutoSize = True
        Me.LabelDescription.Location = New System.Drawing.Point(12, 9)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(153, 13)
        Me.LabelDescription.TabIndex = 6
        Me.LabelDescription.Text = "Type the password for the .pst."
        '
        'FormLogon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 125)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxPass)
        Me.Controls.Add(Me.CheckBoxSave)
        Me.Controls.Add(Me.LabelPassword)
        Me.Controls.Add(Me.LabelDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLogon"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents TextBoxPass As System.Windows.Forms.TextBox
    Private WithEvents CheckBoxSave As System.Windows.Forms.CheckBox
    Private WithEvents LabelPassword As System.Windows.Forms.Label
    Private WithEvents LabelDescription As System.Windows.Forms.Label
End Class
