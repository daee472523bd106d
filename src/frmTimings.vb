' Edits a scheduling window (a date range, an optional time-of-day span, an optional set of
' weekdays and two extra flags) and converts it to and from one delimited string. The
' TimingProperties getter packs the control states into seventeen fields, and its setter splits
' such a string, loads each control and calls SetControls so that enabling matches the chosen
' options. The option and checkbox handlers keep SetControls and the "Start exactly" label in step
' as the user edits. The OK handler validates before hiding the form, and IsCancelled and
' DialogResult record how the dialog ended.
Imports System.Globalization
Imports System.Threading

Public Class frmTimings

	''' <summary>
	''' Only an OK that passes validation sets this False; Cancel and closing the form set it True.
	''' </summary>
	Public IsCancelled As Boolean


	Private strTimingProperties As String
	''' <summary>
	''' Field delimiter shared by the getter and setter of TimingProperties; the Load handler
	''' assigns it again, and every branch there gives the same line feed.
	''' </summary>
	Private separator As String = vbLf

	''' <summary>
	''' Slides a window the length of Chars one character at a time, so overlapping matches count:
	''' "aaa" searched for "aa" gives 2. An empty OrigString skips the loop and returns the default
	''' 0.
	''' </summary>
	Function CharCount(ByVal OrigString As String, ByVal Chars As String, Optional ByVal CaseSensitive As Boolean = False) As Long
		Dim lngCount As Long
		Dim lngCtr As Long
		Dim intLenSource As Long
		Dim intLenChars As Long
		Dim intLoopTo As Long
		Dim bytMode As Byte

		Select Case OrigString
			Case ""
				'do nothing
			Case Else
				'Set initial count value to 0.
				lngCount = 0

				'Get length of OrignString
				intLenSource = Len(OrigString)

				'Get length of Chars
				intLenChars = Len(Chars)

				' This is the last start position where a full window still fits, so a 5-character
				' source and a 1-character Chars check positions 1 to 5. If Chars is longer than
				' OrigString this is zero or less, the loop never runs and the result is 0.
				intLoopTo = intLenSource - intLenChars + 1

				' Binary matches exact character codes, while Text, the default here, ignores
				' case.
				bytMode = IIf(CaseSensitive = True, CompareMethod.Binary, CompareMethod.Text)

				For lngCtr = 1 To intLoopTo
					If StrComp(Mid(OrigString, lngCtr, intLenChars), Chars, bytMode) = 0 Then
						lngCount = lngCount + 1
					End If
				Next lngCtr
				CharCount = lngCount
		End Select
	End Function

	''' <summary>
	''' An empty string means scheduling is disabled in both directions, so the getter's output can
	''' be fed straight back to the setter.
	''' </summary>
	Public Property TimingProperties() As String
		Get
			On Error Resume Next
			'Returns a a string representing current property set of this addin.

			If chkEnabled.CheckState = CheckState.Unchecked Then
				TimingProperties = ""
			Else
				Dim DateBegin, DateEnd As Date
				Dim tmpStringStart, tmpStringEnd As String

				DateBegin = dtDateFrom.Value
				DateEnd = dtDateTo.Value
				' Each date is written as eight digits, month then day then year, with no
				' separators, because the setter slices these fields by position.
				tmpStringStart = DateBegin.ToString("MMddyyyy")
				tmpStringEnd = DateEnd.ToString("MMddyyyy")

				' The field order, indexes 0 to 16, must match the setter exactly. Booleans become
				' "True" or "False", CheckState values become their numeric text ("0" unchecked,
				' "1" checked), and the two times are copied as the pickers' display text.
				TimingProperties = tmpStringStart & Separator & tmpStringEnd & Separator & CStr(optTimeAllDay.Checked) & Separator & CStr(optTimeOnlyBetween.Checked) & Separator & dtTimeFrom.Text & Separator & dtTimeTo.Text & Separator & CStr(optDayAllDays.Checked) & Separator & CStr(optDayOnlyOn.Checked) & Separator & CStr(chkOnlyOnMonday.CheckState) & Separator & CStr(chkOnlyOnTuesday.CheckState) & Separator & CStr(chkOnlyOnWednesday.CheckState) & Separator & CStr(chkOnlyOnThursday.CheckState) & Separator & CStr(chkOnlyOnFriday.CheckState) & Separator & CStr(chkOnlyOnSaturday.CheckState) & Separator & CStr(chkOnlyOnSunday.CheckState) & Separator & CStr(chkHighestPriority.CheckState) & Separator & CStr(chkStartExactly.CheckState)
			End If
		End Get
		Set(ByVal value As String)

			' With Resume Next, a missing or malformed field skips only its own statement. A
			' string with fewer than 17 fields therefore leaves the later controls unchanged, yet
			' still turns scheduling on.
			On Error Resume Next
			'Receives a string with a property set and configures the dialog.

			Dim aryTimingProperties() As String
			Dim tmpDay, tmpMonth, tmpYear As Int32
			Dim tmpTimeStart As Date

			If Len(value) = 0 Then
				chkEnabled.CheckState = CheckState.Unchecked
			Else
				Dim tmpCharCount As Long
				' Tab-delimited input is rewritten with line feeds first, so strings using either
				' delimiter split the same way.
				tmpCharCount = CharCount(value, vbTab, False)
				If tmpCharCount > 0 Then
					value = value.Replace(vbTab, vbLf)
				End If

				aryTimingProperties = Split(value, Separator, -1)
				' Positions 0-1 hold the month, 2-3 the day and 4-7 the year, and each substring
				' converts implicitly to Int32.
				tmpMonth = (aryTimingProperties(0).Substring(0, 2))
				tmpDay = (aryTimingProperties(0).Substring(2, 2))
				tmpYear = (aryTimingProperties(0).Substring(4, 4))
				dtDateFrom.Value = New Date(tmpYear, tmpMonth, tmpDay)
				tmpMonth = (aryTimingProperties(1).Substring(0, 2))
				tmpDay = (aryTimingProperties(1).Substring(2, 2))
				tmpYear = (aryTimingProperties(1).Substring(4, 4))
				dtDateTo.Value = New Date(tmpYear, tmpMonth, tmpDay)
				optTimeAllDay.Checked = CBool(aryTimingProperties(2))
				optTimeOnlyBetween.Checked = CBool(aryTimingProperties(3))
				dtTimeFrom.Text = aryTimingProperties(4)
				dtTimeTo.Text = aryTimingProperties(5)
				optDayAllDays.Checked = CBool(aryTimingProperties(6))
				optDayOnlyOn.Checked = CBool(aryTimingProperties(7))
				' CShort turns the numeric text back into the CheckState value that the getter
				' wrote.
				chkOnlyOnMonday.CheckState = CShort(aryTimingProperties(8))
				chkOnlyOnTuesday.CheckState = CShort(aryTimingProperties(9))
				chkOnlyOnWednesday.CheckState = CShort(aryTimingProperties(10))
				chkOnlyOnThursday.CheckState = CShort(aryTimingProperties(11))
				chkOnlyOnFriday.CheckState = CShort(aryTimingProperties(12))
				chkOnlyOnSaturday.CheckState = CShort(aryTimingProperties(13))
				chkOnlyOnSunday.CheckState = CShort(aryTimingProperties(14))
				chkHighestPriority.CheckState = CShort(aryTimingProperties(15))
				chkStartExactly.CheckState = CShort(aryTimingProperties(16))
				' This runs after all the fields are loaded, so any non-empty string leaves
				' scheduling enabled.
				chkEnabled.CheckState = CheckState.Checked
				If optTimeOnlyBetween.Checked Then tmpTimeStart = dtTimeFrom.Text
				' The label shows the start time, midnight with "All day", in the current culture's
				' short time pattern.
				chkStartExactly.Text = Replace("Start exactly at xxxx otherwise skip slide", "xxxx", tmpTimeStart.ToString("t"))
			End If
			' SetControls runs for both empty and non-empty input, so enabling always reflects the
			' state just loaded.
			SetControls()

		End Set
	End Property

	Private Sub chkEnabled_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEnabled.CheckStateChanged
		On Error Resume Next
		SetControls()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		IsCancelled = True
		Me.Hide()
	End Sub

	''' <summary>
	''' Validation applies only while scheduling is enabled. A failed check shows a message and
	''' returns with the dialog still open and IsCancelled unchanged.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		If chkEnabled.CheckState = CheckState.Checked Then
			If dtDateFrom.Value > dtDateTo.Value Then
				MsgBox("Start date must be less then the stop date.", MsgBoxStyle.Exclamation, "PlanPoint")
				Exit Sub
			End If
			' The picker texts are compared as strings, so this relies on both using the same
			' fixed-width form, where "08:00" sorts before "17:00".
			If dtTimeFrom.Text > dtTimeTo.Text Then
				MsgBox("Start time must be less then the stop time.", MsgBoxStyle.Exclamation, "PlanPoint")
				Exit Sub
			End If
			If optDayOnlyOn.Checked = True Then
				' When "only on" days is chosen, at least one weekday box must be checked.
				If chkOnlyOnMonday.CheckState = CheckState.Unchecked And chkOnlyOnTuesday.CheckState = CheckState.Unchecked And chkOnlyOnWednesday.CheckState = CheckState.Unchecked And chkOnlyOnThursday.CheckState = CheckState.Unchecked And chkOnlyOnFriday.CheckState = CheckState.Unchecked And chkOnlyOnSaturday.CheckState = CheckState.Unchecked And chkOnlyOnSunday.CheckState = CheckState.Unchecked Then
					MsgBox("No day selected. Please select at least one day.", MsgBoxStyle.Exclamation, "PlanPoint")
					Exit Sub
				End If
			End If
		End If
		IsCancelled = False
		Me.Hide()
		Me.DialogResult = DialogResult.OK
	End Sub

	Private Sub dtTimeFrom_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dtTimeFrom.TextChanged
		On Error Resume Next
		Dim tmpTimeStart As Date = dtTimeFrom.Text
		chkStartExactly.Text = Replace("Start exactly at xxxx otherwise skip slide", "xxxx", tmpTimeStart.ToString("t"))
	End Sub

	''' <summary>
	''' Any close of the form marks the dialog as cancelled.
	''' </summary>
	Private Sub FrmTimings_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
		IsCancelled = True
	End Sub

	Private Sub Image1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		On Error Resume Next
		GoToURL("http://www.vendor.example/")
	End Sub

	''' <summary>
	''' CheckedChanged also fires for the radio button losing its check. Acting only when Checked is
	''' True runs SetControls once per switch; eventSender is late-bound here.
	''' </summary>
	Private Sub optDayAllDays_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDayAllDays.CheckedChanged
		If eventSender.Checked Then
			On Error Resume Next
			SetControls()
		End If
	End Sub

	Private Sub optDayOnlyOn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDayOnlyOn.CheckedChanged
		If eventSender.Checked Then
			On Error Resume Next
			SetControls()
		End If
	End Sub

	''' <summary>
	''' Works in two passes. The first enables or disables every scheduling control from chkEnabled.
	''' The second, run only when scheduling is enabled, narrows the time pickers to "only between"
	''' and the weekday boxes to "only on". The order matters, because swapping the passes would let
	''' the master state override the narrower rules.
	''' </summary>
	Private Sub SetControls()
		On Error Resume Next
		Dim blnEnabled As Boolean

		blnEnabled = (chkEnabled.CheckState <> CheckState.Unchecked)

		dtDateFrom.Enabled = blnEnabled
		dtDateTo.Enabled = blnEnabled
		optDayAllDays.Enabled = blnEnabled
		optDayOnlyOn.Enabled = blnEnabled
		dtTimeFrom.Enabled = blnEnabled
		dtTimeTo.Enabled = blnEnabled
		optTimeAllDay.Enabled = blnEnabled
		optTimeOnlyBetween.Enabled = blnEnabled
		chkOnlyOnMonday.Enabled = blnEnabled
		chkOnlyOnTuesday.Enabled = blnEnabled
		chkOnlyOnWednesday.Enabled = blnEnabled
		chkOnlyOnThursday.Enabled = blnEnabled
		chkOnlyOnFriday.Enabled = blnEnabled
		chkOnlyOnSaturday.Enabled = blnEnabled
		chkOnlyOnSunday.Enabled = blnEnabled
		chkHighestPriority.Enabled = blnEnabled
		chkStartExactly.Enabled = blnEnabled

		If chkEnabled.CheckState <> CheckState.Unchecked Then
			blnEnabled = optTimeOnlyBetween.Checked
			dtTimeFrom.Enabled = blnEnabled
			dtTimeTo.Enabled = blnEnabled
			blnEnabled = optDayOnlyOn.Checked
			chkOnlyOnMonday.Enabled = blnEnabled
			chkOnlyOnTuesday.Enabled = blnEnabled
			chkOnlyOnWednesday.Enabled = blnEnabled
			chkOnlyOnThursday.Enabled = blnEnabled
			chkOnlyOnFriday.Enabled = blnEnabled
			chkOnlyOnSaturday.Enabled = blnEnabled
			chkOnlyOnSunday.Enabled = blnEnabled
		End If
	End Sub

	Private Sub optTimeAllDay_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optTimeAllDay.CheckedChanged
		If eventSender.Checked Then
			On Error Resume Next
			' Midnight stands in the label for the start of an all-day window.
			Dim tmpTimeStart As Date = #12:00:00 AM#
			chkStartExactly.Text = Replace("Start exactly at xxxx otherwise skip slide", "xxxx", tmpTimeStart.ToString("t"))
			SetControls()
		End If
	End Sub

	Private Sub optTimeOnlyBetween_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optTimeOnlyBetween.CheckedChanged
		If eventSender.Checked Then
			On Error Resume Next
			' The label follows the start time text chosen in the From picker.
			Dim tmpTimeStart As Date = dtTimeFrom.Text
			chkStartExactly.Text = Replace("Start exactly at xxxx otherwise skip slide", "xxxx", tmpTimeStart.ToString("t"))
			SetControls()
		End If
	End Sub

	''' <summary>
	''' The defaults are a date range from today through one month later minus a day, so a range
	''' starting on the 10th ends on the 9th of the next month. They also set an 08:00 to 17:00
	''' span, select all days and all day, and pre-check every weekday.
	''' </summary>
	Public Sub New()

		Dim tmpDateFormat As DateTimeFormatInfo
		InitializeComponent()
		On Error Resume Next
		tmpDateFormat = Thread.CurrentThread.CurrentCulture.DateTimeFormat
		' Both date pickers use the current culture's short date pattern.
		dtDateFrom.CustomFormat = tmpDateFormat.ShortDatePattern
		dtDateTo.CustomFormat = tmpDateFormat.ShortDatePattern
		dtDateFrom.Value = Today
		' The end date is moved forward one month, then back one day.
		dtDateTo.Value = DateAdd(DateInterval.Month, 1, Today)
		dtDateTo.Value = DateAdd(DateInterval.Day, -1, (dtDateTo.Value))
		dtTimeFrom.Text = "08:00"
		dtTimeTo.Text = "17:00"
		optDayAllDays.Checked = True
		optTimeAllDay.Checked = True
		chkOnlyOnMonday.CheckState = CheckState.Checked
		chkOnlyOnTuesday.CheckState = CheckState.Checked
		chkOnlyOnWednesday.CheckState = CheckState.Checked
		chkOnlyOnThursday.CheckState = CheckState.Checked
		chkOnlyOnFriday.CheckState = CheckState.Checked
		chkOnlyOnSaturday.CheckState = CheckState.Checked
		chkOnlyOnSunday.CheckState = CheckState.Checked
		Dim tmpTimeStart As Date = #12:00:00 AM#
		chkStartExactly.Text = Replace("Start exactly at xxxx otherwise skip slide", "xxxx", tmpTimeStart.ToString("t"))
		Me.Text = "Settings"
		' Places the form's top-left corner at the centre of the host application's window,
		' computed from its Left, Top, Width and Height.
		Me.Left = (Globals.ThisAddIn.Application.Left + (Globals.ThisAddIn.Application.Width / 2))
		Me.Top = (Globals.ThisAddIn.Application.Top + (Globals.ThisAddIn.Application.Height / 2))
		FuncUsed = True

	End Sub

	''' <summary>
	''' The version string selects a branch, but every branch, Else included, assigns a line feed,
	''' so the separator never varies with the version.
	''' </summary>
	Private Sub frmTimings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		Dim vers As String
		vers = Globals.ThisAddIn.Application.Version
		Select Case vers
			Case "9.0"
				'Use current delimeter
				separator = vbLf
			Case "10.0"
				'Use current delimeter
				separator = vbLf
			Case "11.0"
				'Use current delimeter
				separator = vbLf
			Case "12.0"
				'Use current delimeter
				separator = vbLf
			Case Else
				'Use current delimeter
				separator = vbLf
		End Select

	End Sub
End Class
