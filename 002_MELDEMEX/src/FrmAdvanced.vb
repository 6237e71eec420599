''' <summary>
''' Dialog for an optional end date and a repeat schedule. Each checkbox enables its controls and
''' switches their background between the window color and the form's color, so inactive pickers
''' blend into the form. Changing the repeat count pushes the until-time forward to at least one
''' interval past m_StartDate. The until-time handlers show the next-day label when that time of day
''' falls before the start's time of day.
''' </summary>
Public Class FrmAdvanced

	''' <summary>
	''' Start of the schedule. While it is Nothing, the repeat count sets no minimum until-time.
	''' </summary>
	Public m_StartDate As Object

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		DTPEndDate.BackColor = Me.BackColor
		DTPUntilTime.BackColor = Me.BackColor
		' Index 0 is read as seconds by NUDEvery_ValueChanged.
		CMBIntervals.SelectedIndex = 0
	End Sub

	Private Sub CBEndDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBEndDate.CheckedChanged
		DTPEndDate.BackColor = IIf(CBEndDate.Checked, System.Drawing.SystemColors.Window, Me.BackColor)
		DTPEndDate.Enabled = CBEndDate.Checked
	End Sub

	Private Sub CBRepeat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBRepeat.CheckedChanged
		GBRepeat.Enabled = CBRepeat.Checked
		DTPUntilTime.BackColor = IIf(CBRepeat.Checked, System.Drawing.SystemColors.Window, Me.BackColor)
		NUDEvery.BackColor = IIf(CBRepeat.Checked, System.Drawing.SystemColors.Window, Me.BackColor)
		CMBIntervals.BackColor = IIf(CBRepeat.Checked, System.Drawing.SystemColors.Window, Me.BackColor)
	End Sub

	Public varcbEnddate As Boolean
	Public varDTPEndDate As Date
	Public varCBRepeat As Boolean
	Public varNUDEvery As String
	Public varCMBIntervals As String
	Public varDTPUntiltime As Date
	Public varlblnextday As String

	Private Sub NUDEvery_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NUDEvery.ValueChanged
		Dim IntervalUnit As DateInterval
		If Not m_StartDate Is Nothing Then
			If CMBIntervals.SelectedIndex = 0 Then
				IntervalUnit = DateInterval.Second
			ElseIf CMBIntervals.SelectedIndex = 1 Then
				IntervalUnit = DateInterval.Minute
			ElseIf CMBIntervals.SelectedIndex = 2 Then
				IntervalUnit = DateInterval.Hour
			End If
			' For example, a start of 10:00:00 with every 30 in minutes gives 10:30:00, and an
			' earlier until-time is raised to that.
			Dim MinUntilTime As Date = DateAdd(IntervalUnit, CType(NUDEvery.Value, Double), m_StartDate)
			If DTPUntilTime.Value < MinUntilTime Then
				DTPUntilTime.Value = MinUntilTime
			End If
		End If
	End Sub

	Private Sub DTPUntilTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPUntilTime.ValueChanged
		' Compares only the time of day as HHmmss integers. For example, a start of 23:00:00 gives
		' 230000 and an until-time of 01:30:00 gives 13000, so the run ends on the next day.
		If CInt(CDate(m_StartDate).ToString("HHmmss")) > CInt(DTPUntilTime.Value.ToString("HHmmss")) Then
			Me.lblNextDay.Visible = True
		Else
			Me.lblNextDay.Visible = False
		End If
	End Sub

	Private Sub FrmAdvanced_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Sets the label's starting state before any change event fires.
		DTPUntilTime_ValueChanged(Nothing, Nothing)
	End Sub

	Private Sub DTPUntilTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPUntilTime.TextChanged
		' Typed edits refresh the label as picker changes do.
		DTPUntilTime_ValueChanged(Nothing, Nothing)
	End Sub

End Class
