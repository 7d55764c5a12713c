<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSettings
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
        Me.ButtonHelp = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonApply = New System.Windows.Forms.Button
        Me.ButtonSetDefaults = New System.Windows.Forms.Button
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.LabelTab3Top = New System.Windows.Forms.Label
        Me.LabelTab3Mail = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.CheckBoxMailSubject = New System.Windows.Forms.CheckBox
        Me.CheckBoxMailSenderEmail = New System.Windows.Forms.CheckBox
        Me.CheckBoxMailSentDateTime = New System.Windows.Forms.CheckBox
        Me.LabelTab3Post = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.CheckBoxPostSubject = New System.Windows.Forms.CheckBox
        Me.CheckBoxPostPoster = New System.Windows.Forms.CheckBox
        Me.CheckBoxPostCreationDate = New System.Windows.Forms.CheckBox
        Me.LabelTab3Contacts = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.CheckBoxContactsFullName = New System.Windows.Forms.CheckBox
        Me.CheckBoxContactsCompany = New System.Windows.Forms.CheckBox
        Me.CheckBoxContactsEmail = New System.Windows.Forms.CheckBox
        Me.LabelTab3App = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.CheckBoxAppSubject = New System.Windows.Forms.CheckBox
        Me.CheckBoxAppStartDate = New System.Windows.Forms.CheckBox
        Me.CheckBoxAppEndDate = New System.Windows.Forms.CheckBox
        Me.LabelTab3Tasks = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.CheckBoxTasksSubject = New System.Windows.Forms.CheckBox
        Me.CheckBoxTasksDueDate = New System.Windows.Forms.CheckBox
        Me.CheckBoxTasksStartDate = New System.Windows.Forms.CheckBox
        Me.LabelTab3Journal = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.CheckBoxJournalSubject = New System.Windows.Forms.CheckBox
        Me.CheckBoxJournalStartDate = New System.Windows.Forms.CheckBox
        Me.CheckBoxJournalEndDate = New System.Windows.Forms.CheckBox
        Me.CheckBoxTasksStatus = New System.Windows.Forms.CheckBox
        Me.CheckBoxJournalType = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.LabelTab2SyncFilters = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.LabelTab2Top = New System.Windows.Forms.Label
        Me.ButtonCalendarFilters = New System.Windows.Forms.Button
        Me.ButtonContactFilters = New System.Windows.Forms.Button
        Me.ButtonJournalFilters = New System.Windows.Forms.Button
        Me.ButtonTaskFilters = New System.Windows.Forms.Button
        Me.ButtonEmailFilters = New System.Windows.Forms.Button
        Me.LabelTab2OtherSettings = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.RadioButtonShowChanges = New System.Windows.Forms.RadioButton
        Me.RadioButtonDoNotShowChanges = New System.Windows.Forms.RadioButton
        Me.LabelTab2IfConflict = New System.Windows.Forms.Label
        Me.ComboBoxTab2ConfictDetected = New System.Windows.Forms.ComboBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.CheckBoxStartUp = New System.Windows.Forms.CheckBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.LabelTab1General = New System.Windows.Forms.Label
        Me.GroupBoxStartAutomatically = New System.Windows.Forms.GroupBox
        Me.RadioButtonHourly = New System.Windows.Forms.RadioButton
        Me.RadioButtonDaily = New System.Windows.Forms.RadioButton
        Me.RadioButtonWeekly = New System.Windows.Forms.RadioButton
        Me.RadioButtonMonthly = New System.Windows.Forms.RadioButton
        Me.LabelTab1Every = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBoxTab1Every = New System.Windows.Forms.ComboBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.DateTimePickerTime1 = New System.Windows.Forms.DateTimePicker
        Me.DateTimePickerTime2 = New System.Windows.Forms.DateTimePicker
        Me.DateTimePickerTime3 = New System.Windows.Forms.DateTimePicker
        Me.CheckBoxTime1 = New System.Windows.Forms.CheckBox
        Me.CheckBoxTime2 = New System.Windows.Forms.CheckBox
        Me.CheckBoxTime3 = New System.Windows.Forms.CheckBox
        Me.LabelEvery = New System.Windows.Forms.Label
        Me.LabelDay = New System.Windows.Forms.Label
        Me.LabelWeek = New System.Windows.Forms.Label
        Me.LabelMonth = New System.Windows.Forms.Label
        Me.LabelDay1 = New System.Windows.Forms.Label
        Me.CheckBoxSun = New System.Windows.Forms.CheckBox
        Me.CheckBoxThu = New System.Windows.Forms.CheckBox
        Me.CheckBoxMon = New System.Windows.Forms.CheckBox
        Me.CheckBoxFri = New System.Windows.Forms.CheckBox
        Me.CheckBoxTue = New System.Windows.Forms.CheckBox
        Me.CheckBoxSat = New System.Windows.Forms.CheckBox
        Me.CheckBoxWed = New System.Windows.Forms.CheckBox
        Me.DateTimeAtTimeMonth = New System.Windows.Forms.DateTimePicker
        Me.LabelAtTime = New System.Windows.Forms.Label
        Me.RadioButtonManually = New System.Windows.Forms.RadioButton
        Me.RadioButtonAutomatically = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.LabelTab1Top = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.GroupBoxStartAutomatically.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Location = New System.Drawing.Point(12, 335)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(75, 25)
        Me.ButtonHelp.TabIndex = 1
        Me.ButtonHelp.Text = "Help"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(294, 335)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 25)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(375, 335)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonApply
        '
        Me.ButtonApply.Enabled = False
        Me.ButtonApply.Location = New System.Drawing.Point(456, 335)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(75, 25)
        Me.ButtonApply.TabIndex = 4
        Me.ButtonApply.Text = "Button1"
        Me.ButtonApply.UseVisualStyleBackColor = True
        '
        'ButtonSetDefaults
        '
        Me.ButtonSetDefaults.Location = New System.Drawing.Point(94, 335)
        Me.ButtonSetDefaults.Name = "ButtonSetDefaults"
        Me.ButtonSetDefaults.Size = New System.Drawing.Size(164, 25)
        Me.ButtonSetDefaults.TabIndex = 17
        Me.ButtonSetDefaults.Text = "Set to Default"
        Me.ButtonSetDefaults.UseVisualStyleBackColor = True
        Me.ButtonSetDefaults.Visible = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.CheckBoxJournalType)
        Me.TabPage3.Controls.Add(Me.CheckBoxTasksStatus)
        Me.TabPage3.Controls.Add(Me.CheckBoxJournalEndDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxJournalStartDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxJournalSubject)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Controls.Add(Me.LabelTab3Journal)
        Me.TabPage3.Controls.Add(Me.CheckBoxTasksStartDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxTasksDueDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxTasksSubject)
        Me.TabPage3.Controls.Add(Me.Label21)
        Me.TabPage3.Controls.Add(Me.LabelTab3Tasks)
        Me.TabPage3.Controls.Add(Me.CheckBoxAppEndDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxAppStartDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxAppSubject)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.LabelTab3App)
        Me.TabPage3.Controls.Add(Me.CheckBoxContactsEmail)
        Me.TabPage3.Controls.Add(Me.CheckBoxContactsCompany)
        Me.TabPage3.Controls.Add(Me.CheckBoxContactsFullName)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.LabelTab3Contacts)
        Me.TabPage3.Controls.Add(Me.CheckBoxPostCreationDate)
        Me.TabPage3.Controls.Add(Me.CheckBoxPostPoster)
        Me.TabPage3.Controls.Add(Me.CheckBoxPostSubject)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.LabelTab3Post)
        Me.TabPage3.Controls.Add(Me.CheckBoxMailSentDateTime)
        Me.TabPage3.Controls.Add(Me.CheckBoxMailSenderEmail)
        Me.TabPage3.Controls.Add(Me.CheckBoxMailSubject)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.LabelTab3Mail)
        Me.TabPage3.Controls.Add(Me.LabelTab3Top)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(511, 291)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Advanced Options"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'LabelTab3Top
        '
        Me.LabelTab3Top.Location = New System.Drawing.Point(15, 12)
        Me.LabelTab3Top.Name = "LabelTab3Top"
        Me.LabelTab3Top.Size = New System.Drawing.Size(490, 27)
        Me.LabelTab3Top.TabIndex = 0
        Me.LabelTab3Top.Text = "Select the criteria fields that will be used to identify the same items during fir" & _
            "st synchronization"
        '
        'LabelTab3Mail
        '
        Me.LabelTab3Mail.AutoSize = True
        Me.LabelTab3Mail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Mail.Location = New System.Drawing.Point(6, 39)
        Me.LabelTab3Mail.Name = "LabelTab3Mail"
        Me.LabelTab3Mail.Size = New System.Drawing.Size(26, 13)
        Me.LabelTab3Mail.TabIndex = 7
        Me.LabelTab3Mail.Text = "Mail"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label13.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label13.Location = New System.Drawing.Point(38, 45)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(467, 1)
        Me.Label13.TabIndex = 8
        '
        'CheckBoxMailSubject
        '
        Me.CheckBoxMailSubject.AutoSize = True
        Me.CheckBoxMailSubject.Checked = True
        Me.CheckBoxMailSubject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMailSubject.Enabled = False
        Me.CheckBoxMailSubject.Location = New System.Drawing.Point(23, 57)
        Me.CheckBoxMailSubject.Name = "CheckBoxMailSubject"
        Me.CheckBoxMailSubject.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxMailSubject.TabIndex = 17
        Me.CheckBoxMailSubject.Text = "Subject"
        Me.CheckBoxMailSubject.UseVisualStyleBackColor = True
        '
        'CheckBoxMailSenderEmail
        '
        Me.CheckBoxMailSenderEmail.AutoSize = True
        Me.CheckBoxMailSenderEmail.Checked = True
        Me.CheckBoxMailSenderEmail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMailSenderEmail.Location = New System.Drawing.Point(140, 57)
        Me.CheckBoxMailSenderEmail.Name = "CheckBoxMailSenderEmail"
        Me.CheckBoxMailSenderEmail.Size = New System.Drawing.Size(88, 17)
        Me.CheckBoxMailSenderEmail.TabIndex = 18
        Me.CheckBoxMailSenderEmail.Text = "Sender Email"
        Me.CheckBoxMailSenderEmail.UseVisualStyleBackColor = True
        '
        'CheckBoxMailSentDateTime
        '
        Me.CheckBoxMailSentDateTime.AutoSize = True
        Me.CheckBoxMailSentDateTime.Checked = True
        Me.CheckBoxMailSentDateTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMailSentDateTime.Location = New System.Drawing.Point(290, 57)
        Me.CheckBoxMailSentDateTime.Name = "CheckBoxMailSentDateTime"
        Me.CheckBoxMailSentDateTime.Size = New System.Drawing.Size(121, 17)
        Me.CheckBoxMailSentDateTime.TabIndex = 19
        Me.CheckBoxMailSentDateTime.Text = "Sent Date and Time"
        Me.CheckBoxMailSentDateTime.UseVisualStyleBackColor = True
        '
        'LabelTab3Post
        '
        Me.LabelTab3Post.AutoSize = True
        Me.LabelTab3Post.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Post.Location = New System.Drawing.Point(6, 79)
        Me.LabelTab3Post.Name = "LabelTab3Post"
        Me.LabelTab3Post.Size = New System.Drawing.Size(28, 13)
        Me.LabelTab3Post.TabIndex = 20
        Me.LabelTab3Post.Text = "Post"
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label15.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label15.Location = New System.Drawing.Point(40, 85)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(465, 1)
        Me.Label15.TabIndex = 21
        '
        'CheckBoxPostSubject
        '
        Me.CheckBoxPostSubject.AutoSize = True
        Me.CheckBoxPostSubject.Checked = True
        Me.CheckBoxPostSubject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxPostSubject.Enabled = False
        Me.CheckBoxPostSubject.Location = New System.Drawing.Point(23, 97)
        Me.CheckBoxPostSubject.Name = "CheckBoxPostSubject"
        Me.CheckBoxPostSubject.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxPostSubject.TabIndex = 22
        Me.CheckBoxPostSubject.Text = "Subject"
        Me.CheckBoxPostSubject.UseVisualStyleBackColor = True
        '
        'CheckBoxPostPoster
        '
        Me.CheckBoxPostPoster.AutoSize = True
        Me.CheckBoxPostPoster.Checked = True
        Me.CheckBoxPostPoster.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxPostPoster.Location = New System.Drawing.Point(140, 97)
        Me.CheckBoxPostPoster.Name = "CheckBoxPostPoster"
        Me.CheckBoxPostPoster.Size = New System.Drawing.Size(56, 17)
        Me.CheckBoxPostPoster.TabIndex = 23
        Me.CheckBoxPostPoster.Text = "Poster"
        Me.CheckBoxPostPoster.UseVisualStyleBackColor = True
        '
        'CheckBoxPostCreationDate
        '
        Me.CheckBoxPostCreationDate.AutoSize = True
        Me.CheckBoxPostCreationDate.Checked = True
        Me.CheckBoxPostCreationDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxPostCreationDate.Location = New System.Drawing.Point(290, 97)
        Me.CheckBoxPostCreationDate.Name = "CheckBoxPostCreationDate"
        Me.CheckBoxPostCreationDate.Size = New System.Drawing.Size(138, 17)
        Me.CheckBoxPostCreationDate.TabIndex = 24
        Me.CheckBoxPostCreationDate.Text = "Creation Date and Time"
        Me.CheckBoxPostCreationDate.UseVisualStyleBackColor = True
        '
        'LabelTab3Contacts
        '
        Me.LabelTab3Contacts.AutoSize = True
        Me.LabelTab3Contacts.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Contacts.Location = New System.Drawing.Point(6, 119)
        Me.LabelTab3Contacts.Name = "LabelTab3Contacts"
        Me.LabelTab3Contacts.Size = New System.Drawing.Size(49, 13)
        Me.LabelTab3Contacts.TabIndex = 25
        Me.LabelTab3Contacts.Text = "Contacts"
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label19.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label19.Location = New System.Drawing.Point(61, 125)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(444, 1)
        Me.Label19.TabIndex = 26
        '
        'CheckBoxContactsFullName
        '
        Me.CheckBoxContactsFullName.AutoSize = True
        Me.CheckBoxContactsFullName.Checked = True
        Me.CheckBoxContactsFullName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxContactsFullName.Enabled = False
        Me.CheckBoxContactsFullName.Location = New System.Drawing.Point(23, 137)
        Me.CheckBoxContactsFullName.Name = "CheckBoxContactsFullName"
        Me.CheckBoxContactsFullName.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxContactsFullName.TabIndex = 27
        Me.CheckBoxContactsFullName.Text = "Full Name"
        Me.CheckBoxContactsFullName.UseVisualStyleBackColor = True
        '
        'CheckBoxContactsCompany
        '
        Me.CheckBoxContactsCompany.AutoSize = True
        Me.CheckBoxContactsCompany.Checked = True
        Me.CheckBoxContactsCompany.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxContactsCompany.Location = New System.Drawing.Point(140, 137)
        Me.CheckBoxContactsCompany.Name = "CheckBoxContactsCompany"
        Me.CheckBoxContactsCompany.Size = New System.Drawing.Size(70, 17)
        Me.CheckBoxContactsCompany.TabIndex = 28
        Me.CheckBoxContactsCompany.Text = "Company"
        Me.CheckBoxContactsCompany.UseVisualStyleBackColor = True
        '
        'CheckBoxContactsEmail
        '
        Me.CheckBoxContactsEmail.AutoSize = True
        Me.CheckBoxContactsEmail.Checked = True
        Me.CheckBoxContactsEmail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxContactsEmail.Location = New System.Drawing.Point(290, 137)
        Me.CheckBoxContactsEmail.Name = "CheckBoxContactsEmail"
        Me.CheckBoxContactsEmail.Size = New System.Drawing.Size(51, 17)
        Me.CheckBoxContactsEmail.TabIndex = 29
        Me.CheckBoxContactsEmail.Text = "Email"
        Me.CheckBoxContactsEmail.UseVisualStyleBackColor = True
        '
        'LabelTab3App
        '
        Me.LabelTab3App.AutoSize = True
        Me.LabelTab3App.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3App.Location = New System.Drawing.Point(6, 159)
        Me.LabelTab3App.Name = "LabelTab3App"
        Me.LabelTab3App.Size = New System.Drawing.Size(138, 13)
        Me.LabelTab3App.TabIndex = 30
        Me.LabelTab3App.Text = "Appointments and Meetings"
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label17.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label17.Location = New System.Drawing.Point(150, 165)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(355, 1)
        Me.Label17.TabIndex = 31
        '
        'CheckBoxAppSubject
        '
        Me.CheckBoxAppSubject.AutoSize = True
        Me.CheckBoxAppSubject.Checked = True
        Me.CheckBoxAppSubject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAppSubject.Enabled = False
        Me.CheckBoxAppSubject.Location = New System.Drawing.Point(23, 177)
        Me.CheckBoxAppSubject.Name = "CheckBoxAppSubject"
        Me.CheckBoxAppSubject.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxAppSubject.TabIndex = 32
        Me.CheckBoxAppSubject.Text = "Subject"
        Me.CheckBoxAppSubject.UseVisualStyleBackColor = True
        '
        'CheckBoxAppStartDate
        '
        Me.CheckBoxAppStartDate.AutoSize = True
        Me.CheckBoxAppStartDate.Checked = True
        Me.CheckBoxAppStartDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAppStartDate.Location = New System.Drawing.Point(140, 177)
        Me.CheckBoxAppStartDate.Name = "CheckBoxAppStartDate"
        Me.CheckBoxAppStartDate.Size = New System.Drawing.Size(121, 17)
        Me.CheckBoxAppStartDate.TabIndex = 33
        Me.CheckBoxAppStartDate.Text = "Start Date and Time"
        Me.CheckBoxAppStartDate.UseVisualStyleBackColor = True
        '
        'CheckBoxAppEndDate
        '
        Me.CheckBoxAppEndDate.AutoSize = True
        Me.CheckBoxAppEndDate.Checked = True
        Me.CheckBoxAppEndDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAppEndDate.Location = New System.Drawing.Point(290, 177)
        Me.CheckBoxAppEndDate.Name = "CheckBoxAppEndDate"
        Me.CheckBoxAppEndDate.Size = New System.Drawing.Size(118, 17)
        Me.CheckBoxAppEndDate.TabIndex = 34
        Me.CheckBoxAppEndDate.Text = "End Date and Time"
        Me.CheckBoxAppEndDate.UseVisualStyleBackColor = True
        '
        'LabelTab3Tasks
        '
        Me.LabelTab3Tasks.AutoSize = True
        Me.LabelTab3Tasks.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Tasks.Location = New System.Drawing.Point(6, 199)
        Me.LabelTab3Tasks.Name = "LabelTab3Tasks"
        Me.LabelTab3Tasks.Size = New System.Drawing.Size(36, 13)
        Me.LabelTab3Tasks.TabIndex = 35
        Me.LabelTab3Tasks.Text = "Tasks"
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label21.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label21.Location = New System.Drawing.Point(48, 205)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(457, 1)
        Me.Label21.TabIndex = 36
        '
        'CheckBoxTasksSubject
        '
        Me.CheckBoxTasksSubject.AutoSize = True
        Me.CheckBoxTasksSubject.Checked = True
        Me.CheckBoxTasksSubject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTasksSubject.Enabled = False
        Me.CheckBoxTasksSubject.Location = New System.Drawing.Point(23, 217)
        Me.CheckBoxTasksSubject.Name = "CheckBoxTasksSubject"
        Me.CheckBoxTasksSubject.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxTasksSubject.TabIndex = 37
        Me.CheckBoxTasksSubject.Text = "Subject"
        Me.CheckBoxTasksSubject.UseVisualStyleBackColor = True
        '
        'CheckBoxTasksDueDate
        '
        Me.CheckBoxTasksDueDate.AutoSize = True
        Me.CheckBoxTasksDueDate.Checked = True
        Me.CheckBoxTasksDueDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTasksDueDate.Location = New System.Drawing.Point(140, 217)
        Me.CheckBoxTasksDueDate.Name = "CheckBoxTasksDueDate"
        Me.CheckBoxTasksDueDate.Size = New System.Drawing.Size(72, 17)
        Me.CheckBoxTasksDueDate.TabIndex = 38
        Me.CheckBoxTasksDueDate.Text = "Due Date"
        Me.CheckBoxTasksDueDate.UseVisualStyleBackColor = True
        '
        'CheckBoxTasksStartDate
        '
        Me.CheckBoxTasksStartDate.AutoSize = True
        Me.CheckBoxTasksStartDate.Checked = True
        Me.CheckBoxTasksStartDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTasksStartDate.Location = New System.Drawing.Point(290, 217)
        Me.CheckBoxTasksStartDate.Name = "CheckBoxTasksStartDate"
        Me.CheckBoxTasksStartDate.Size = New System.Drawing.Size(74, 17)
        Me.CheckBoxTasksStartDate.TabIndex = 39
        Me.CheckBoxTasksStartDate.Text = "Start Date"
        Me.CheckBoxTasksStartDate.UseVisualStyleBackColor = True
        '
        'LabelTab3Journal
        '
        Me.LabelTab3Journal.AutoSize = True
        Me.LabelTab3Journal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Journal.Location = New System.Drawing.Point(6, 239)
        Me.LabelTab3Journal.Name = "LabelTab3Journal"
        Me.LabelTab3Journal.Size = New System.Drawing.Size(76, 13)
        Me.LabelTab3Journal.TabIndex = 40
        Me.LabelTab3Journal.Text = "Journal Entries"
        '
        'Label23
        '
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label23.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label23.Location = New System.Drawing.Point(88, 245)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(417, 1)
        Me.Label23.TabIndex = 41
        '
        'CheckBoxJournalSubject
        '
        Me.CheckBoxJournalSubject.AutoSize = True
        Me.CheckBoxJournalSubject.Checked = True
        Me.CheckBoxJournalSubject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxJournalSubject.Enabled = False
        Me.CheckBoxJournalSubject.Location = New System.Drawing.Point(23, 257)
        Me.CheckBoxJournalSubject.Name = "CheckBoxJournalSubject"
        Me.CheckBoxJournalSubject.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxJournalSubject.TabIndex = 42
        Me.CheckBoxJournalSubject.Text = "Subject"
        Me.CheckBoxJournalSubject.UseVisualStyleBackColor = True
        '
        'CheckBoxJournalStartDate
        '
        Me.CheckBoxJournalStartDate.AutoSize = True
        Me.CheckBoxJournalStartDate.Checked = True
        Me.CheckBoxJournalStartDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxJournalStartDate.Location = New System.Drawing.Point(140, 257)
        Me.CheckBoxJournalStartDate.Name = "CheckBoxJournalStartDate"
        Me.CheckBoxJournalStartDate.Size = New System.Drawing.Size(121, 17)
        Me.CheckBoxJournalStartDate.TabIndex = 43
        Me.CheckBoxJournalStartDate.Text = "Start Date and Time"
        Me.CheckBoxJournalStartDate.UseVisualStyleBackColor = True
        '
        'CheckBoxJournalEndDate
        '
        Me.CheckBoxJournalEndDate.AutoSize = True
        Me.CheckBoxJournalEndDate.Checked = True
        Me.CheckBoxJournalEndDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxJournalEndDate.Location = New System.Drawing.Point(290, 257)
        Me.CheckBoxJournalEndDate.Name = "CheckBoxJournalEndDate"
        Me.CheckBoxJournalEndDate.Size = New System.Drawing.Size(114, 17)
        Me.CheckBoxJournalEndDate.TabIndex = 44
        Me.CheckBoxJournalEndDate.Text = "End Date and time"
        Me.CheckBoxJournalEndDate.UseVisualStyleBackColor = True
        '
        'CheckBoxTasksStatus
        '
        Me.CheckBoxTasksStatus.AutoSize = True
        Me.CheckBoxTasksStatus.Checked = True
        Me.CheckBoxTasksStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTasksStatus.Location = New System.Drawing.Point(432, 217)
        Me.CheckBoxTasksStatus.Name = "CheckBoxTasksStatus"
        Me.CheckBoxTasksStatus.Size = New System.Drawing.Size(56, 17)
        Me.CheckBoxTasksStatus.TabIndex = 45
        Me.CheckBoxTasksStatus.Text = "Status"
        Me.CheckBoxTasksStatus.UseVisualStyleBackColor = True
        '
        'CheckBoxJournalType
        '
        Me.CheckBoxJournalType.AutoSize = True
        Me.CheckBoxJournalType.Checked = True
        Me.CheckBoxJournalType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxJournalType.Location = New System.Drawing.Point(432, 257)
        Me.CheckBoxJournalType.Name = "CheckBoxJournalType"
        Me.CheckBoxJournalType.Size = New System.Drawing.Size(50, 17)
        Me.CheckBoxJournalType.TabIndex = 46
        Me.CheckBoxJournalType.Text = "Type"
        Me.CheckBoxJournalType.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CheckBoxStartUp)
        Me.TabPage2.Controls.Add(Me.PictureBox2)
        Me.TabPage2.Controls.Add(Me.ComboBoxTab2ConfictDetected)
        Me.TabPage2.Controls.Add(Me.LabelTab2IfConflict)
        Me.TabPage2.Controls.Add(Me.RadioButtonDoNotShowChanges)
        Me.TabPage2.Controls.Add(Me.RadioButtonShowChanges)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.LabelTab2OtherSettings)
        Me.TabPage2.Controls.Add(Me.ButtonEmailFilters)
        Me.TabPage2.Controls.Add(Me.ButtonTaskFilters)
        Me.TabPage2.Controls.Add(Me.ButtonJournalFilters)
        Me.TabPage2.Controls.Add(Me.ButtonContactFilters)
        Me.TabPage2.Controls.Add(Me.ButtonCalendarFilters)
        Me.TabPage2.Controls.Add(Me.LabelTab2Top)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.LabelTab2SyncFilters)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(511, 291)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Synchronization Options"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'LabelTab2SyncFilters
        '
        Me.LabelTab2SyncFilters.AutoSize = True
        Me.LabelTab2SyncFilters.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab2SyncFilters.Location = New System.Drawing.Point(6, 13)
        Me.LabelTab2SyncFilters.Name = "LabelTab2SyncFilters"
        Me.LabelTab2SyncFilters.Size = New System.Drawing.Size(112, 13)
        Me.LabelTab2SyncFilters.TabIndex = 7
        Me.LabelTab2SyncFilters.Text = "Synchronization Filters"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label6.Location = New System.Drawing.Point(124, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(381, 1)
        Me.Label6.TabIndex = 8
        '
        'LabelTab2Top
        '
        Me.LabelTab2Top.Location = New System.Drawing.Point(75, 33)
        Me.LabelTab2Top.Name = "LabelTab2Top"
        Me.LabelTab2Top.Size = New System.Drawing.Size(430, 28)
        Me.LabelTab2Top.TabIndex = 9
        Me.LabelTab2Top.Text = "Configure filters that should be applied during synchronization for each type of " & _
            "folder"
        '
        'ButtonCalendarFilters
        '
        Me.ButtonCalendarFilters.Location = New System.Drawing.Point(78, 62)
        Me.ButtonCalendarFilters.Name = "ButtonCalendarFilters"
        Me.ButtonCalendarFilters.Size = New System.Drawing.Size(199, 25)
        Me.ButtonCalendarFilters.TabIndex = 10
        Me.ButtonCalendarFilters.Text = "Calendar Filters..."
        Me.ButtonCalendarFilters.UseVisualStyleBackColor = True
        '
        'ButtonContactFilters
        '
        Me.ButtonContactFilters.Location = New System.Drawing.Point(289, 62)
        Me.ButtonContactFilters.Name = "ButtonContactFilters"
        Me.ButtonContactFilters.Size = New System.Drawing.Size(199, 25)
        Me.ButtonContactFilters.TabIndex = 11
        Me.ButtonContactFilters.Text = "Contact Filters..."
        Me.ButtonContactFilters.UseVisualStyleBackColor = True
        '
        'ButtonJournalFilters
        '
        Me.ButtonJournalFilters.Location = New System.Drawing.Point(289, 124)
        Me.ButtonJournalFilters.Name = "ButtonJournalFilters"
        Me.ButtonJournalFilters.Size = New System.Drawing.Size(199, 25)
        Me.ButtonJournalFilters.TabIndex = 12
        Me.ButtonJournalFilters.Text = "Journal Filters..."
        Me.ButtonJournalFilters.UseVisualStyleBackColor = True
        '
        'ButtonTaskFilters
        '
        Me.ButtonTaskFilters.Location = New System.Drawing.Point(289, 93)
        Me.ButtonTaskFilters.Name = "ButtonTaskFilters"
        Me.ButtonTaskFilters.Size = New System.Drawing.Size(199, 25)
        Me.ButtonTaskFilters.TabIndex = 13
        Me.ButtonTaskFilters.Text = "Task Filters..."
        Me.ButtonTaskFilters.UseVisualStyleBackColor = True
        '
        'ButtonEmailFilters
        '
        Me.ButtonEmailFilters.Location = New System.Drawing.Point(78, 93)
        Me.ButtonEmailFilters.Name = "ButtonEmailFilters"
        Me.ButtonEmailFilters.Size = New System.Drawing.Size(199, 25)
        Me.ButtonEmailFilters.TabIndex = 14
        Me.ButtonEmailFilters.Text = "Email Filters..."
        Me.ButtonEmailFilters.UseVisualStyleBackColor = True
        '
        'LabelTab2OtherSettings
        '
        Me.LabelTab2OtherSettings.AutoSize = True
        Me.LabelTab2OtherSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab2OtherSettings.Location = New System.Drawing.Point(6, 153)
        Me.LabelTab2OtherSettings.Name = "LabelTab2OtherSettings"
        Me.LabelTab2OtherSettings.Size = New System.Drawing.Size(74, 13)
        Me.LabelTab2OtherSettings.TabIndex = 15
        Me.LabelTab2OtherSettings.Text = "Other Settings"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label9.Location = New System.Drawing.Point(86, 160)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(419, 1)
        Me.Label9.TabIndex = 16
        '
        'RadioButtonShowChanges
        '
        Me.RadioButtonShowChanges.AutoSize = True
        Me.RadioButtonShowChanges.Location = New System.Drawing.Point(37, 201)
        Me.RadioButtonShowChanges.Name = "RadioButtonShowChanges"
        Me.RadioButtonShowChanges.Size = New System.Drawing.Size(228, 17)
        Me.RadioButtonShowChanges.TabIndex = 17
        Me.RadioButtonShowChanges.Text = "Show all changes to resolve them manually"
        Me.RadioButtonShowChanges.UseVisualStyleBackColor = True
        '
        'RadioButtonDoNotShowChanges
        '
        Me.RadioButtonDoNotShowChanges.AutoSize = True
        Me.RadioButtonDoNotShowChanges.Checked = True
        Me.RadioButtonDoNotShowChanges.Location = New System.Drawing.Point(37, 224)
        Me.RadioButtonDoNotShowChanges.Name = "RadioButtonDoNotShowChanges"
        Me.RadioButtonDoNotShowChanges.Size = New System.Drawing.Size(250, 17)
        Me.RadioButtonDoNotShowChanges.TabIndex = 18
        Me.RadioButtonDoNotShowChanges.TabStop = True
        Me.RadioButtonDoNotShowChanges.Text = "Do not show changes, apply them automatically"
        Me.RadioButtonDoNotShowChanges.UseVisualStyleBackColor = True
        '
        'LabelTab2IfConflict
        '
        Me.LabelTab2IfConflict.Location = New System.Drawing.Point(17, 252)
        Me.LabelTab2IfConflict.Name = "LabelTab2IfConflict"
        Me.LabelTab2IfConflict.Size = New System.Drawing.Size(378, 26)
        Me.LabelTab2IfConflict.TabIndex = 19
        Me.LabelTab2IfConflict.Text = "When conflict is detected, apply the item which Modification Time is:"
        '
        'ComboBoxTab2ConfictDetected
        '
        Me.ComboBoxTab2ConfictDetected.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTab2ConfictDetected.FormattingEnabled = True
        Me.ComboBoxTab2ConfictDetected.Items.AddRange(New Object() {"Newer", "Older"})
        Me.ComboBoxTab2ConfictDetected.Location = New System.Drawing.Point(401, 249)
        Me.ComboBoxTab2ConfictDetected.Name = "ComboBoxTab2ConfictDetected"
        Me.ComboBoxTab2ConfictDetected.Size = New System.Drawing.Size(97, 21)
        Me.ComboBoxTab2ConfictDetected.TabIndex = 20
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.sync2pst_settings_syncfilters
        Me.PictureBox2.Location = New System.Drawing.Point(25, 32)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 21
        Me.PictureBox2.TabStop = False
        '
        'CheckBoxStartUp
        '
        Me.CheckBoxStartUp.AutoSize = True
        Me.CheckBoxStartUp.Location = New System.Drawing.Point(37, 174)
        Me.CheckBoxStartUp.Name = "CheckBoxStartUp"
        Me.CheckBoxStartUp.Size = New System.Drawing.Size(286, 17)
        Me.CheckBoxStartUp.TabIndex = 22
        Me.CheckBoxStartUp.Text = "Automatically run Sync2PST when I log on to Windows"
        Me.CheckBoxStartUp.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.LabelTab1Top)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.RadioButtonAutomatically)
        Me.TabPage1.Controls.Add(Me.RadioButtonManually)
        Me.TabPage1.Controls.Add(Me.GroupBoxStartAutomatically)
        Me.TabPage1.Controls.Add(Me.LabelTab1General)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(511, 291)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Synchronization Schedule"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'LabelTab1General
        '
        Me.LabelTab1General.AutoSize = True
        Me.LabelTab1General.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab1General.Location = New System.Drawing.Point(6, 13)
        Me.LabelTab1General.Name = "LabelTab1General"
        Me.LabelTab1General.Size = New System.Drawing.Size(44, 13)
        Me.LabelTab1General.TabIndex = 0
        Me.LabelTab1General.Text = "General"
        '
        'GroupBoxStartAutomatically
        '
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelAtTime)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimeAtTimeMonth)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxWed)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxSat)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTue)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxFri)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxMon)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxThu)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxSun)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelDay1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelMonth)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelWeek)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelDay)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelEvery)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTime3)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTime2)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTime1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimePickerTime3)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimePickerTime2)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimePickerTime1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.NumericUpDown1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.ComboBoxTab1Every)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.Label3)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelTab1Every)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonMonthly)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonWeekly)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonDaily)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonHourly)
        Me.GroupBoxStartAutomatically.Location = New System.Drawing.Point(6, 104)
        Me.GroupBoxStartAutomatically.Name = "GroupBoxStartAutomatically"
        Me.GroupBoxStartAutomatically.Size = New System.Drawing.Size(499, 176)
        Me.GroupBoxStartAutomatically.TabIndex = 1
        Me.GroupBoxStartAutomatically.TabStop = False
        Me.GroupBoxStartAutomatically.Text = "Start Synchronization Automatically"
        '
        'RadioButtonHourly
        '
        Me.RadioButtonHourly.AutoSize = True
        Me.RadioButtonHourly.Checked = True
        Me.RadioButtonHourly.Location = New System.Drawing.Point(15, 30)
        Me.RadioButtonHourly.Name = "RadioButtonHourly"
        Me.RadioButtonHourly.Size = New System.Drawing.Size(55, 17)
        Me.RadioButtonHourly.TabIndex = 0
        Me.RadioButtonHourly.TabStop = True
        Me.RadioButtonHourly.Text = "Hourly"
        Me.RadioButtonHourly.UseVisualStyleBackColor = True
        '
        'RadioButtonDaily
        '
        Me.RadioButtonDaily.AutoSize = True
        Me.RadioButtonDaily.Location = New System.Drawing.Point(15, 53)
        Me.RadioButtonDaily.Name = "RadioButtonDaily"
        Me.RadioButtonDaily.Size = New System.Drawing.Size(48, 17)
        Me.RadioButtonDaily.TabIndex = 1
        Me.RadioButtonDaily.Text = "Daily"
        Me.RadioButtonDaily.UseVisualStyleBackColor = True
        '
        'RadioButtonWeekly
        '
        Me.RadioButtonWeekly.AutoSize = True
        Me.RadioButtonWeekly.Location = New System.Drawing.Point(15, 76)
        Me.RadioButtonWeekly.Name = "RadioButtonWeekly"
        Me.RadioButtonWeekly.Size = New System.Drawing.Size(61, 17)
        Me.RadioButtonWeekly.TabIndex = 2
        Me.RadioButtonWeekly.Text = "Weekly"
        Me.RadioButtonWeekly.UseVisualStyleBackColor = True
        '
        'RadioButtonMonthly
        '
        Me.RadioButtonMonthly.AutoSize = True
        Me.RadioButtonMonthly.Location = New System.Drawing.Point(15, 99)
        Me.RadioButtonMonthly.Name = "RadioButtonMonthly"
        Me.RadioButtonMonthly.Size = New System.Drawing.Size(62, 17)
        Me.RadioButtonMonthly.TabIndex = 3
        Me.RadioButtonMonthly.Text = "Monthly"
        Me.RadioButtonMonthly.UseVisualStyleBackColor = True
        '
        'LabelTab1Every
        '
        Me.LabelTab1Every.AutoSize = True
        Me.LabelTab1Every.Location = New System.Drawing.Point(145, 29)
        Me.LabelTab1Every.Name = "LabelTab1Every"
        Me.LabelTab1Every.Size = New System.Drawing.Size(34, 13)
        Me.LabelTab1Every.TabIndex = 2
        Me.LabelTab1Every.Text = "Every"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label3.Location = New System.Drawing.Point(130, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1, 87)
        Me.Label3.TabIndex = 4
        '
        'ComboBoxTab1Every
        '
        Me.ComboBoxTab1Every.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTab1Every.FormattingEnabled = True
        Me.ComboBoxTab1Every.Items.AddRange(New Object() {"5", "10", "15", "30", "1", "2", "3", "4", "6", "8", "10", "12"})
        Me.ComboBoxTab1Every.Location = New System.Drawing.Point(200, 26)
        Me.ComboBoxTab1Every.Name = "ComboBoxTab1Every"
        Me.ComboBoxTab1Every.Size = New System.Drawing.Size(172, 21)
        Me.ComboBoxTab1Every.TabIndex = 5
        Me.ComboBoxTab1Every.Tag = ""
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(188, 50)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(38, 20)
        Me.NumericUpDown1.TabIndex = 7
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'DateTimePickerTime1
        '
        Me.DateTimePickerTime1.CustomFormat = "hh:mm tt"
        Me.DateTimePickerTime1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime1.Location = New System.Drawing.Point(402, 23)
        Me.DateTimePickerTime1.Name = "DateTimePickerTime1"
        Me.DateTimePickerTime1.ShowUpDown = True
        Me.DateTimePickerTime1.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePickerTime1.TabIndex = 8
        Me.DateTimePickerTime1.TabStop = False
        Me.DateTimePickerTime1.Value = New Date(2009, 1, 12, 8, 30, 0, 0)
        Me.DateTimePickerTime1.Visible = False
        '
        'DateTimePickerTime2
        '
        Me.DateTimePickerTime2.CustomFormat = "hh:mm tt"
        Me.DateTimePickerTime2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime2.Location = New System.Drawing.Point(402, 49)
        Me.DateTimePickerTime2.Name = "DateTimePickerTime2"
        Me.DateTimePickerTime2.ShowUpDown = True
        Me.DateTimePickerTime2.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePickerTime2.TabIndex = 9
        Me.DateTimePickerTime2.Value = New Date(2008, 5, 30, 13, 0, 0, 0)
        Me.DateTimePickerTime2.Visible = False
        '
        'DateTimePickerTime3
        '
        Me.DateTimePickerTime3.CustomFormat = "hh:mm tt"
        Me.DateTimePickerTime3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime3.Location = New System.Drawing.Point(402, 76)
        Me.DateTimePickerTime3.Name = "DateTimePickerTime3"
        Me.DateTimePickerTime3.ShowUpDown = True
        Me.DateTimePickerTime3.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePickerTime3.TabIndex = 10
        Me.DateTimePickerTime3.Value = New Date(2008, 5, 30, 17, 0, 0, 0)
        Me.DateTimePickerTime3.Visible = False
        '
        'CheckBoxTime1
        '
        Me.CheckBoxTime1.AutoSize = True
        Me.CheckBoxTime1.Checked = True
        Me.CheckBoxTime1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTime1.Location = New System.Drawing.Point(297, 26)
        Me.CheckBoxTime1.Name = "CheckBoxTime1"
        Me.CheckBoxTime1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTime1.TabIndex = 11
        Me.CheckBoxTime1.Text = "CheckBox1"
        Me.CheckBoxTime1.UseVisualStyleBackColor = True
        Me.CheckBoxTime1.Visible = False
        '
        'CheckBoxTime2
        '
        Me.CheckBoxTime2.AutoSize = True
        Me.CheckBoxTime2.Checked = True
        Me.CheckBoxTime2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTime2.Location = New System.Drawing.Point(297, 52)
        Me.CheckBoxTime2.Name = "CheckBoxTime2"
        Me.CheckBoxTime2.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTime2.TabIndex = 12
        Me.CheckBoxTime2.Text = "CheckBox2"
        Me.CheckBoxTime2.UseVisualStyleBackColor = True
        Me.CheckBoxTime2.Visible = False
        '
        'CheckBoxTime3
        '
        Me.CheckBoxTime3.AutoSize = True
        Me.CheckBoxTime3.Checked = True
        Me.CheckBoxTime3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTime3.Location = New System.Drawing.Point(297, 79)
        Me.CheckBoxTime3.Name = "CheckBoxTime3"
        Me.CheckBoxTime3.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTime3.TabIndex = 13
        Me.CheckBoxTime3.Text = "CheckBox3"
        Me.CheckBoxTime3.UseVisualStyleBackColor = True
        Me.CheckBoxTime3.Visible = False
        '
        'LabelEvery
        '
        Me.LabelEvery.AutoSize = True
        Me.LabelEvery.Location = New System.Drawing.Point(133, 53)
        Me.LabelEvery.Name = "LabelEvery"
        Me.LabelEvery.Size = New System.Drawing.Size(34, 13)
        Me.LabelEvery.TabIndex = 14
        Me.LabelEvery.Text = "Every"
        '
        'LabelDay
        '
        Me.LabelDay.AutoSize = True
        Me.LabelDay.Location = New System.Drawing.Point(232, 55)
        Me.LabelDay.Name = "LabelDay"
        Me.LabelDay.Size = New System.Drawing.Size(39, 13)
        Me.LabelDay.TabIndex = 15
        Me.LabelDay.Text = "Label2"
        '
        'LabelWeek
        '
        Me.LabelWeek.AutoSize = True
        Me.LabelWeek.Location = New System.Drawing.Point(232, 52)
        Me.LabelWeek.Name = "LabelWeek"
        Me.LabelWeek.Size = New System.Drawing.Size(39, 13)
        Me.LabelWeek.TabIndex = 16
        Me.LabelWeek.Text = "Label2"
        '
        'LabelMonth
        '
        Me.LabelMonth.AutoSize = True
        Me.LabelMonth.Location = New System.Drawing.Point(231, 53)
        Me.LabelMonth.Name = "LabelMonth"
        Me.LabelMonth.Size = New System.Drawing.Size(39, 13)
        Me.LabelMonth.TabIndex = 17
        Me.LabelMonth.Text = "Label2"
        '
        'LabelDay1
        '
        Me.LabelDay1.AutoSize = True
        Me.LabelDay1.Location = New System.Drawing.Point(133, 52)
        Me.LabelDay1.Name = "LabelDay1"
        Me.LabelDay1.Size = New System.Drawing.Size(34, 13)
        Me.LabelDay1.TabIndex = 18
        Me.LabelDay1.Text = "Every"
        '
        'CheckBoxSun
        '
        Me.CheckBoxSun.AutoSize = True
        Me.CheckBoxSun.Checked = True
        Me.CheckBoxSun.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSun.Location = New System.Drawing.Point(147, 102)
        Me.CheckBoxSun.Name = "CheckBoxSun"
        Me.CheckBoxSun.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxSun.TabIndex = 19
        Me.CheckBoxSun.Text = "CheckBox1"
        Me.CheckBoxSun.UseVisualStyleBackColor = True
        '
        'CheckBoxThu
        '
        Me.CheckBoxThu.AutoSize = True
        Me.CheckBoxThu.Checked = True
        Me.CheckBoxThu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxThu.Location = New System.Drawing.Point(147, 134)
        Me.CheckBoxThu.Name = "CheckBoxThu"
        Me.CheckBoxThu.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxThu.TabIndex = 20
        Me.CheckBoxThu.Text = "CheckBox2"
        Me.CheckBoxThu.UseVisualStyleBackColor = True
        '
        'CheckBoxMon
        '
        Me.CheckBoxMon.AutoSize = True
        Me.CheckBoxMon.Checked = True
        Me.CheckBoxMon.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMon.Location = New System.Drawing.Point(234, 102)
        Me.CheckBoxMon.Name = "CheckBoxMon"
        Me.CheckBoxMon.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxMon.TabIndex = 21
        Me.CheckBoxMon.Text = "CheckBox3"
        Me.CheckBoxMon.UseVisualStyleBackColor = True
        '
        'CheckBoxFri
        '
        Me.CheckBoxFri.AutoSize = True
        Me.CheckBoxFri.Checked = True
        Me.CheckBoxFri.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFri.Location = New System.Drawing.Point(234, 134)
        Me.CheckBoxFri.Name = "CheckBoxFri"
        Me.CheckBoxFri.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxFri.TabIndex = 22
        Me.CheckBoxFri.Text = "CheckBox4"
        Me.CheckBoxFri.UseVisualStyleBackColor = True
        '
        'CheckBoxTue
        '
        Me.CheckBoxTue.AutoSize = True
        Me.CheckBoxTue.Checked = True
        Me.CheckBoxTue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTue.Location = New System.Drawing.Point(321, 102)
        Me.CheckBoxTue.Name = "CheckBoxTue"
        Me.CheckBoxTue.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTue.TabIndex = 23
        Me.CheckBoxTue.Text = "CheckBox5"
        Me.CheckBoxTue.UseVisualStyleBackColor = True
        '
        'CheckBoxSat
        '
        Me.CheckBoxSat.AutoSize = True
        Me.CheckBoxSat.Checked = True
        Me.CheckBoxSat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSat.Location = New System.Drawing.Point(321, 134)
        Me.CheckBoxSat.Name = "CheckBoxSat"
        Me.CheckBoxSat.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxSat.TabIndex = 24
        Me.CheckBoxSat.Text = "CheckBox6"
        Me.CheckBoxSat.UseVisualStyleBackColor = True
        '
        'CheckBoxWed
        '
        Me.CheckBoxWed.AutoSize = True
        Me.CheckBoxWed.Checked = True
        Me.CheckBoxWed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxWed.Location = New System.Drawing.Point(408, 102)
        Me.CheckBoxWed.Name = "CheckBoxWed"
        Me.CheckBoxWed.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxWed.TabIndex = 25
        Me.CheckBoxWed.Text = "CheckBox7"
        Me.CheckBoxWed.UseVisualStyleBackColor = True
        '
        'DateTimeAtTimeMonth
        '
        Me.DateTimeAtTimeMonth.CustomFormat = "hh:mm tt"
        Me.DateTimeAtTimeMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimeAtTimeMonth.Location = New System.Drawing.Point(402, 49)
        Me.DateTimeAtTimeMonth.Name = "DateTimeAtTimeMonth"
        Me.DateTimeAtTimeMonth.ShowUpDown = True
        Me.DateTimeAtTimeMonth.Size = New System.Drawing.Size(87, 20)
        Me.DateTimeAtTimeMonth.TabIndex = 26
        Me.DateTimeAtTimeMonth.Value = New Date(2008, 5, 30, 16, 0, 0, 0)
        Me.DateTimeAtTimeMonth.Visible = False
        '
        'LabelAtTime
        '
        Me.LabelAtTime.AutoSize = True
        Me.LabelAtTime.Location = New System.Drawing.Point(322, 53)
        Me.LabelAtTime.Name = "LabelAtTime"
        Me.LabelAtTime.Size = New System.Drawing.Size(39, 13)
        Me.LabelAtTime.TabIndex = 27
        Me.LabelAtTime.Text = "Label1"
        '
        'RadioButtonManually
        '
        Me.RadioButtonManually.AutoSize = True
        Me.RadioButtonManually.Location = New System.Drawing.Point(90, 62)
        Me.RadioButtonManually.Name = "RadioButtonManually"
        Me.RadioButtonManually.Size = New System.Drawing.Size(67, 17)
        Me.RadioButtonManually.TabIndex = 4
        Me.RadioButtonManually.Text = "Manually"
        Me.RadioButtonManually.UseVisualStyleBackColor = True
        '
        'RadioButtonAutomatically
        '
        Me.RadioButtonAutomatically.AutoSize = True
        Me.RadioButtonAutomatically.Checked = True
        Me.RadioButtonAutomatically.Location = New System.Drawing.Point(247, 62)
        Me.RadioButtonAutomatically.Name = "RadioButtonAutomatically"
        Me.RadioButtonAutomatically.Size = New System.Drawing.Size(87, 17)
        Me.RadioButtonAutomatically.TabIndex = 5
        Me.RadioButtonAutomatically.TabStop = True
        Me.RadioButtonAutomatically.Text = "Automatically"
        Me.RadioButtonAutomatically.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label4.Location = New System.Drawing.Point(56, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(449, 1)
        Me.Label4.TabIndex = 6
        '
        'LabelTab1Top
        '
        Me.LabelTab1Top.AutoSize = True
        Me.LabelTab1Top.Location = New System.Drawing.Point(75, 33)
        Me.LabelTab1Top.Name = "LabelTab1Top"
        Me.LabelTab1Top.Size = New System.Drawing.Size(283, 13)
        Me.LabelTab1Top.TabIndex = 7
        Me.LabelTab1Top.Text = "Choose how the selected storage files will be synchronized"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.sync2pst_settings_syncschedule
        Me.PictureBox1.Location = New System.Drawing.Point(25, 32)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(519, 317)
        Me.TabControl1.TabIndex = 0
        '
        'FormSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(543, 372)
        Me.Controls.Add(Me.ButtonSetDefaults)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sync2PST - Settings"
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBoxStartAutomatically.ResumeLayout(False)
        Me.GroupBoxStartAutomatically.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonSetDefaults As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxJournalType As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTasksStatus As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxJournalEndDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxJournalStartDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxJournalSubject As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Journal As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTasksStartDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTasksDueDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTasksSubject As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Tasks As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAppEndDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAppStartDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAppSubject As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3App As System.Windows.Forms.Label
    Friend WithEvents CheckBoxContactsEmail As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxContactsCompany As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxContactsFullName As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Contacts As System.Windows.Forms.Label
    Friend WithEvents CheckBoxPostCreationDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPostPoster As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPostSubject As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Post As System.Windows.Forms.Label
    Friend WithEvents CheckBoxMailSentDateTime As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMailSenderEmail As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMailSubject As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Mail As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Top As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxStartUp As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxTab2ConfictDetected As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTab2IfConflict As System.Windows.Forms.Label
    Friend WithEvents RadioButtonDoNotShowChanges As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonShowChanges As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LabelTab2OtherSettings As System.Windows.Forms.Label
    Friend WithEvents ButtonEmailFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonTaskFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonJournalFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonContactFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonCalendarFilters As System.Windows.Forms.Button
    Friend WithEvents LabelTab2Top As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelTab2SyncFilters As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelTab1Top As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonAutomatically As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonManually As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxStartAutomatically As System.Windows.Forms.GroupBox
    Friend WithEvents LabelAtTime As System.Windows.Forms.Label
    Friend WithEvents DateTimeAtTimeMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBoxWed As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSat As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTue As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFri As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMon As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxThu As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSun As System.Windows.Forms.CheckBox
    Friend WithEvents LabelDay1 As System.Windows.Forms.Label
    Friend WithEvents LabelMonth As System.Windows.Forms.Label
    Friend WithEvents LabelWeek As System.Windows.Forms.Label
    Friend WithEvents LabelDay As System.Windows.Forms.Label
    Friend WithEvents LabelEvery As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTime3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTime2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTime1 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePickerTime3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerTime2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerTime1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxTab1Every As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelTab1Every As System.Windows.Forms.Label
    Friend WithEvents RadioButtonMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDaily As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonHourly As System.Windows.Forms.RadioButton
    Friend WithEvents LabelTab1General As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
End Class
