<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTimings
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimings))
		Me.chkOnlyOnSaturday = New System.Windows.Forms.CheckBox()
		Me.optTimeOnlyBetween = New System.Windows.Forms.RadioButton()
		Me.chkEnabled = New System.Windows.Forms.CheckBox()
		Me.chkHighestPriority = New System.Windows.Forms.CheckBox()
		Me.chkOnlyOnSunday = New System.Windows.Forms.CheckBox()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkStartExactly = New System.Windows.Forms.CheckBox()
		Me.chkOnlyOnFriday = New System.Windows.Forms.CheckBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.chkOnlyOnThursday = New System.Windows.Forms.CheckBox()
		Me.chkOnlyOnWednesday = New System.Windows.Forms.CheckBox()
		Me.chkOnlyOnTuesday = New System.Windows.Forms.CheckBox()
		Me.dtDateFrom = New System.Windows.Forms.DateTimePicker()
		Me.frmTimeConstraint = New System.Windows.Forms.GroupBox()
		Me.dtTimeTo = New System.Windows.Forms.MaskedTextBox()
		Me.optTimeAllDay = New System.Windows.Forms.RadioButton()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.dtTimeFrom = New System.Windows.Forms.MaskedTextBox()
		Me.chkOnlyOnMonday = New System.Windows.Forms.CheckBox()
		Me.optDayAllDays = New System.Windows.Forms.RadioButton()
		Me.dtDateTo = New System.Windows.Forms.DateTimePicker()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.optDayOnlyOn = New System.Windows.Forms.RadioButton()
		Me.frmDayConstraint = New System.Windows.Forms.GroupBox()
		Me.frmTimeConstraint.SuspendLayout()
		Me.frmDayConstraint.SuspendLayout()
		Me.SuspendLayout()
		'
		'chkOnlyOnSaturday
		'
		Me.chkOnlyOnSaturday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnSaturday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnSaturday.Enabled = False
		Me.chkOnlyOnSaturday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnSaturday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnSaturday.Location = New System.Drawing.Point(244, 100)
		Me.chkOnlyOnSaturday.Name = "chkOnlyOnSaturday"
		Me.chkOnlyOnSaturday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnSaturday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnSaturday.TabIndex = 21
		Me.chkOnlyOnSaturday.Text = "Saturday"
		Me.chkOnlyOnSaturday.UseVisualStyleBackColor = False
		'
		'optTimeOnlyBetween
		'
		Me.optTimeOnlyBetween.BackColor = System.Drawing.SystemColors.Control
		Me.optTimeOnlyBetween.Cursor = System.Windows.Forms.Cursors.Default
		Me.optTimeOnlyBetween.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optTimeOnlyBetween.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTimeOnlyBetween.Location = New System.Drawing.Point(19, 45)
		Me.optTimeOnlyBetween.Name = "optTimeOnlyBetween"
		Me.optTimeOnlyBetween.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optTimeOnlyBetween.Size = New System.Drawing.Size(127, 20)
		Me.optTimeOnlyBetween.TabIndex = 11
		Me.optTimeOnlyBetween.TabStop = True
		Me.optTimeOnlyBetween.Text = "Only between"
		Me.optTimeOnlyBetween.UseVisualStyleBackColor = False
		'
		'chkEnabled
		'
		Me.chkEnabled.BackColor = System.Drawing.SystemColors.Control
		Me.chkEnabled.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEnabled.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEnabled.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEnabled.Location = New System.Drawing.Point(12, 12)
		Me.chkEnabled.Name = "chkEnabled"
		Me.chkEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEnabled.Size = New System.Drawing.Size(323, 20)
		Me.chkEnabled.TabIndex = 31
		Me.chkEnabled.Text = "PlanPoint enabled"
		Me.chkEnabled.UseVisualStyleBackColor = False
		'
		'chkHighestPriority
		'
		Me.chkHighestPriority.BackColor = System.Drawing.SystemColors.Control
		Me.chkHighestPriority.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkHighestPriority.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkHighestPriority.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkHighestPriority.Location = New System.Drawing.Point(35, 332)
		Me.chkHighestPriority.Name = "chkHighestPriority"
		Me.chkHighestPriority.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkHighestPriority.Size = New System.Drawing.Size(402, 20)
		Me.chkHighestPriority.TabIndex = 36
		Me.chkHighestPriority.Text = "Jump immediately to this slide when it becomes visible"
		Me.ToolTip1.SetToolTip(Me.chkHighestPriority, "Interrupt slide show and go to this slide when the slide becomes active.")
		Me.chkHighestPriority.UseVisualStyleBackColor = False
		'
		'chkOnlyOnSunday
		'
		Me.chkOnlyOnSunday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnSunday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnSunday.Enabled = False
		Me.chkOnlyOnSunday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnSunday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnSunday.Location = New System.Drawing.Point(244, 126)
		Me.chkOnlyOnSunday.Name = "chkOnlyOnSunday"
		Me.chkOnlyOnSunday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnSunday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnSunday.TabIndex = 22
		Me.chkOnlyOnSunday.Text = "Sunday"
		Me.chkOnlyOnSunday.UseVisualStyleBackColor = False
		'
		'chkStartExactly
		'
		Me.chkStartExactly.BackColor = System.Drawing.SystemColors.Control
		Me.chkStartExactly.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkStartExactly.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkStartExactly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkStartExactly.Location = New System.Drawing.Point(35, 358)
		Me.chkStartExactly.Name = "chkStartExactly"
		Me.chkStartExactly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkStartExactly.Size = New System.Drawing.Size(402, 20)
		Me.chkStartExactly.TabIndex = 37
		Me.chkStartExactly.Text = "Start exactly at xxxx otherwise skip slide"
		Me.ToolTip1.SetToolTip(Me.chkStartExactly, "Interrupt slide show and go to this slide when the slide becomes active.")
		Me.chkStartExactly.UseVisualStyleBackColor = False
		'
		'chkOnlyOnFriday
		'
		Me.chkOnlyOnFriday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnFriday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnFriday.Enabled = False
		Me.chkOnlyOnFriday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnFriday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnFriday.Location = New System.Drawing.Point(243, 74)
		Me.chkOnlyOnFriday.Name = "chkOnlyOnFriday"
		Me.chkOnlyOnFriday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnFriday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnFriday.TabIndex = 20
		Me.chkOnlyOnFriday.Text = "Friday"
		Me.chkOnlyOnFriday.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(458, 389)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 23)
		Me.cmdCancel.TabIndex = 39
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(379, 389)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 23)
		Me.cmdOK.TabIndex = 38
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'chkOnlyOnThursday
		'
		Me.chkOnlyOnThursday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnThursday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnThursday.Enabled = False
		Me.chkOnlyOnThursday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnThursday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnThursday.Location = New System.Drawing.Point(47, 152)
		Me.chkOnlyOnThursday.Name = "chkOnlyOnThursday"
		Me.chkOnlyOnThursday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnThursday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnThursday.TabIndex = 19
		Me.chkOnlyOnThursday.Text = "Thursday"
		Me.chkOnlyOnThursday.UseVisualStyleBackColor = False
		'
		'chkOnlyOnWednesday
		'
		Me.chkOnlyOnWednesday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnWednesday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnWednesday.Enabled = False
		Me.chkOnlyOnWednesday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnWednesday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnWednesday.Location = New System.Drawing.Point(47, 126)
		Me.chkOnlyOnWednesday.Name = "chkOnlyOnWednesday"
		Me.chkOnlyOnWednesday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnWednesday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnWednesday.TabIndex = 18
		Me.chkOnlyOnWednesday.Text = "Wednesday"
		Me.chkOnlyOnWednesday.UseVisualStyleBackColor = False
		'
		'chkOnlyOnTuesday
		'
		Me.chkOnlyOnTuesday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnTuesday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnTuesday.Enabled = False
		Me.chkOnlyOnTuesday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnTuesday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnTuesday.Location = New System.Drawing.Point(47, 100)
		Me.chkOnlyOnTuesday.Name = "chkOnlyOnTuesday"
		Me.chkOnlyOnTuesday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnTuesday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnTuesday.TabIndex = 17
		Me.chkOnlyOnTuesday.Text = "Tuesday"
		Me.chkOnlyOnTuesday.UseVisualStyleBackColor = False
		'
		'dtDateFrom
		'
		Me.dtDateFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dtDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.dtDateFrom.Location = New System.Drawing.Point(222, 32)
		Me.dtDateFrom.Name = "dtDateFrom"
		Me.dtDateFrom.Size = New System.Drawing.Size(136, 23)
		Me.dtDateFrom.TabIndex = 32
		'
		'frmTimeConstraint
		'
		Me.frmTimeConstraint.BackColor = System.Drawing.SystemColors.Control
		Me.frmTimeConstraint.Controls.Add(Me.dtTimeTo)
		Me.frmTimeConstraint.Controls.Add(Me.optTimeOnlyBetween)
		Me.frmTimeConstraint.Controls.Add(Me.optTimeAllDay)
		Me.frmTimeConstraint.Controls.Add(Me.Label1)
		Me.frmTimeConstraint.Controls.Add(Me.dtTimeFrom)
		Me.frmTimeConstraint.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmTimeConstraint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmTimeConstraint.Location = New System.Drawing.Point(35, 63)
		Me.frmTimeConstraint.Name = "frmTimeConstraint"
		Me.frmTimeConstraint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmTimeConstraint.Size = New System.Drawing.Size(502, 76)
		Me.frmTimeConstraint.TabIndex = 34
		Me.frmTimeConstraint.TabStop = False
		Me.frmTimeConstraint.Text = "Time constraint"
		'
		'dtTimeTo
		'
		Me.dtTimeTo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dtTimeTo.Location = New System.Drawing.Point(257, 45)
		Me.dtTimeTo.Mask = "00:00"
		Me.dtTimeTo.Name = "dtTimeTo"
		Me.dtTimeTo.Size = New System.Drawing.Size(54, 23)
		Me.dtTimeTo.TabIndex = 17
		Me.dtTimeTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.dtTimeTo.ValidatingType = GetType(Date)
		'
		'optTimeAllDay
		'
		Me.optTimeAllDay.BackColor = System.Drawing.SystemColors.Control
		Me.optTimeAllDay.Cursor = System.Windows.Forms.Cursors.Default
		Me.optTimeAllDay.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optTimeAllDay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTimeAllDay.Location = New System.Drawing.Point(19, 19)
		Me.optTimeAllDay.Name = "optTimeAllDay"
		Me.optTimeAllDay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optTimeAllDay.Size = New System.Drawing.Size(113, 20)
		Me.optTimeAllDay.TabIndex = 10
		Me.optTimeAllDay.TabStop = True
		Me.optTimeAllDay.Text = "All day"
		Me.optTimeAllDay.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(211, 48)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(40, 24)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "and"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'dtTimeFrom
		'
		Me.dtTimeFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dtTimeFrom.Location = New System.Drawing.Point(151, 45)
		Me.dtTimeFrom.Mask = "00:00"
		Me.dtTimeFrom.Name = "dtTimeFrom"
		Me.dtTimeFrom.Size = New System.Drawing.Size(54, 23)
		Me.dtTimeFrom.TabIndex = 16
		Me.dtTimeFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.dtTimeFrom.ValidatingType = GetType(Date)
		'
		'chkOnlyOnMonday
		'
		Me.chkOnlyOnMonday.BackColor = System.Drawing.SystemColors.Control
		Me.chkOnlyOnMonday.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOnlyOnMonday.Enabled = False
		Me.chkOnlyOnMonday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOnlyOnMonday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOnlyOnMonday.Location = New System.Drawing.Point(47, 74)
		Me.chkOnlyOnMonday.Name = "chkOnlyOnMonday"
		Me.chkOnlyOnMonday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOnlyOnMonday.Size = New System.Drawing.Size(146, 20)
		Me.chkOnlyOnMonday.TabIndex = 16
		Me.chkOnlyOnMonday.Text = "Monday"
		Me.chkOnlyOnMonday.UseVisualStyleBackColor = False
		'
		'optDayAllDays
		'
		Me.optDayAllDays.BackColor = System.Drawing.SystemColors.Control
		Me.optDayAllDays.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDayAllDays.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optDayAllDays.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optDayAllDays.Location = New System.Drawing.Point(19, 22)
		Me.optDayAllDays.Name = "optDayAllDays"
		Me.optDayAllDays.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDayAllDays.Size = New System.Drawing.Size(113, 20)
		Me.optDayAllDays.TabIndex = 14
		Me.optDayAllDays.TabStop = True
		Me.optDayAllDays.Text = "All days"
		Me.optDayAllDays.UseVisualStyleBackColor = False
		'
		'dtDateTo
		'
		Me.dtDateTo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dtDateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.dtDateTo.Location = New System.Drawing.Point(400, 32)
		Me.dtDateTo.Name = "dtDateTo"
		Me.dtDateTo.Size = New System.Drawing.Size(136, 23)
		Me.dtDateTo.TabIndex = 33
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(32, 37)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(183, 22)
		Me.Label2.TabIndex = 40
		Me.Label2.Text = "Display this slide between"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(358, 36)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(40, 24)
		Me.Label3.TabIndex = 41
		Me.Label3.Text = "and"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'optDayOnlyOn
		'
		Me.optDayOnlyOn.BackColor = System.Drawing.SystemColors.Control
		Me.optDayOnlyOn.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDayOnlyOn.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optDayOnlyOn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optDayOnlyOn.Location = New System.Drawing.Point(19, 48)
		Me.optDayOnlyOn.Name = "optDayOnlyOn"
		Me.optDayOnlyOn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDayOnlyOn.Size = New System.Drawing.Size(108, 20)
		Me.optDayOnlyOn.TabIndex = 15
		Me.optDayOnlyOn.TabStop = True
		Me.optDayOnlyOn.Text = "Only on"
		Me.optDayOnlyOn.UseVisualStyleBackColor = False
		'
		'frmDayConstraint
		'
		Me.frmDayConstraint.BackColor = System.Drawing.SystemColors.Control
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnSunday)
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnSaturday)
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnFriday)
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnThursday)
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnWednesday)
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnTuesday)
		Me.frmDayConstraint.Controls.Add(Me.chkOnlyOnMonday)
		Me.frmDayConstraint.Controls.Add(Me.optDayOnlyOn)
		Me.frmDayConstraint.Controls.Add(Me.optDayAllDays)
		Me.frmDayConstraint.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmDayConstraint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmDayConstraint.Location = New System.Drawing.Point(35, 145)
		Me.frmDayConstraint.Name = "frmDayConstraint"
		Me.frmDayConstraint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmDayConstraint.Size = New System.Drawing.Size(502, 181)
		Me.frmDayConstraint.TabIndex = 35
		Me.frmDayConstraint.TabStop = False
		Me.frmDayConstraint.Text = "Day constraint"
		'
		'frmTimings
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(543, 425)
		Me.Controls.Add(Me.chkEnabled)
		Me.Controls.Add(Me.chkHighestPriority)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.chkStartExactly)
		Me.Controls.Add(Me.dtDateFrom)
		Me.Controls.Add(Me.frmTimeConstraint)
		Me.Controls.Add(Me.dtDateTo)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.frmDayConstraint)
		Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmTimings"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "PlanPoint"
		Me.frmTimeConstraint.ResumeLayout(False)
		Me.frmTimeConstraint.PerformLayout()
		Me.frmDayConstraint.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents chkOnlyOnSaturday As System.Windows.Forms.CheckBox
	Public WithEvents optTimeOnlyBetween As System.Windows.Forms.RadioButton
	Public WithEvents chkEnabled As System.Windows.Forms.CheckBox
	Public WithEvents chkHighestPriority As System.Windows.Forms.CheckBox
	Public WithEvents chkOnlyOnSunday As System.Windows.Forms.CheckBox
	Public WithEvents chkStartExactly As System.Windows.Forms.CheckBox
	Public WithEvents chkOnlyOnFriday As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents chkOnlyOnThursday As System.Windows.Forms.CheckBox
	Public WithEvents chkOnlyOnWednesday As System.Windows.Forms.CheckBox
	Public WithEvents chkOnlyOnTuesday As System.Windows.Forms.CheckBox
	Friend WithEvents dtDateFrom As System.Windows.Forms.DateTimePicker
	Public WithEvents frmTimeConstraint As System.Windows.Forms.GroupBox
	Friend WithEvents dtTimeTo As System.Windows.Forms.MaskedTextBox
	Public WithEvents optTimeAllDay As System.Windows.Forms.RadioButton
	Public WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents dtTimeFrom As System.Windows.Forms.MaskedTextBox
	Public WithEvents chkOnlyOnMonday As System.Windows.Forms.CheckBox
	Public WithEvents optDayAllDays As System.Windows.Forms.RadioButton
	Friend WithEvents dtDateTo As System.Windows.Forms.DateTimePicker
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents optDayOnlyOn As System.Windows.Forms.RadioButton
	Public WithEvents frmDayConstraint As System.Windows.Forms.GroupBox
#End Region
End Class
