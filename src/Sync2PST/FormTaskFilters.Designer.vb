<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTaskFilters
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
        Me.Label4 = New System.Windows.Forms.Label
        Me.LabelTaskFilters = New System.Windows.Forms.Label
        Me.CheckBoxExcludePrivate = New System.Windows.Forms.CheckBox
        Me.CheckBoxDoNotSyncCompleted = New System.Windows.Forms.CheckBox
        Me.CheckBoxWithCategories = New System.Windows.Forms.CheckBox
        Me.ButtonSetDefaults = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ListBoxCategories = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label4.Location = New System.Drawing.Point(74, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(232, 1)
        Me.Label4.TabIndex = 8
        '
        'LabelTaskFilters
        '
        Me.LabelTaskFilters.AutoSize = True
        Me.LabelTaskFilters.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTaskFilters.Location = New System.Drawing.Point(7, 12)
        Me.LabelTaskFilters.Name = "LabelTaskFilters"
        Me.LabelTaskFilters.Size = New System.Drawing.Size(61, 13)
        Me.LabelTaskFilters.TabIndex = 7
        Me.LabelTaskFilters.Text = "Task Filters"
        '
        'CheckBoxExcludePrivate
        '
        Me.CheckBoxExcludePrivate.Checked = True
        Me.CheckBoxExcludePrivate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxExcludePrivate.Location = New System.Drawing.Point(23, 28)
        Me.CheckBoxExcludePrivate.Name = "CheckBoxExcludePrivate"
        Me.CheckBoxExcludePrivate.Size = New System.Drawing.Size(283, 31)
        Me.CheckBoxExcludePrivate.TabIndex = 9
        Me.CheckBoxExcludePrivate.Text = "CheckBox1"
        Me.CheckBoxExcludePrivate.UseVisualStyleBackColor = True
        '
        'CheckBoxDoNotSyncCompleted
        '
        Me.CheckBoxDoNotSyncCompleted.Location = New System.Drawing.Point(23, 65)
        Me.CheckBoxDoNotSyncCompleted.Name = "CheckBoxDoNotSyncCompleted"
        Me.CheckBoxDoNotSyncCompleted.Size = New System.Drawing.Size(283, 31)
        Me.CheckBoxDoNotSyncCompleted.TabIndex = 10
        Me.CheckBoxDoNotSyncCompleted.Text = "CheckBox1"
        Me.CheckBoxDoNotSyncCompleted.UseVisualStyleBackColor = True
        '
        'CheckBoxWithCategories
        '
        Me.CheckBoxWithCategories.Location = New System.Drawing.Point(23, 102)
        Me.CheckBoxWithCategories.Name = "CheckBoxWithCategories"
        Me.CheckBoxWithCategories.Size = New System.Drawing.Size(283, 31)
        Me.CheckBoxWithCategories.TabIndex = 13
        Me.CheckBoxWithCategories.Text = "CheckBox1"
        Me.CheckBoxWithCategories.UseVisualStyleBackColor = True
        '
        'ButtonSetDefaults
        '
        Me.ButtonSetDefaults.Location = New System.Drawing.Point(12, 295)
        Me.ButtonSetDefaults.Name = "ButtonSetDefaults"
        Me.ButtonSetDefaults.Size = New System.Drawing.Size(108, 34)
        Me.ButtonSetDefaults.TabIndex = 16
        Me.ButtonSetDefaults.Text = "Set to Default"
        Me.ButtonSetDefaults.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(150, 295)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 34)
        Me.ButtonOK.TabIndex = 17
        Me.ButtonOK.Text = "Button1"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(231, 295)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 34)
        Me.ButtonCancel.TabIndex = 18
        Me.ButtonCancel.Text = "Button1"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ListBoxCategories
        '
        Me.ListBoxCategories.CheckOnClick = True
        Me.ListBoxCategories.Enabled = False
        Me.ListBoxCategories.FormattingEnabled = True
        Me.ListBoxCategories.Location = New System.Drawing.Point(47, 139)
        Me.ListBoxCategories.Name = "ListBoxCategories"
        Me.ListBoxCategories.Size = New System.Drawing.Size(232, 124)
        Me.ListBoxCategories.TabIndex = 21
        '
        'FormTaskFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(318, 341)
        Me.Controls.Add(Me.ListBoxCategories)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonSetDefaults)
        Me.Controls.Add(Me.CheckBoxWithCategories)
        Me.Controls.Add(Me.CheckBoxDoNotSyncCompleted)
        Me.Controls.Add(Me.CheckBoxExcludePrivate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelTaskFilters)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTaskFilters"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormEmailFilters"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelTaskFilters As System.Windows.Forms.Label
    Friend WithEvents CheckBoxExcludePrivate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDoNotSyncCompleted As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxWithCategories As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSetDefaults As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ListBoxCategories As System.Windows.Forms.CheckedListBox
End Class
