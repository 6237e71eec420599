' Fills the task dialog from a stored task, saves all tasks to a data file, works out when each
' task runs next, and drives the schedule. StartSchedule loops on a background thread and handles
' one list view row at a time on the form's thread. When a row is due it calls ProcessItem, which
' turns the task's remote paths, or the lines of a transfer log, into queue entries through
' AddListItem and then wakes the queue thread. It then stamps the run, asks CalculateNextRuntime
' for the next one and saves the file. m_TaskCollection (1-based) and the LVScheduler rows
' (0-based) are kept in the same order, so row r is task r + 1. Column 6 holds the last run and
' column 7 the next run, with "-" meaning none. Handlers that change tasks save and call
' WakeUpSchedule so the loop's sleep ends early.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Collections
Imports System.Data
Imports System.Threading
Imports CFtpLibrary2
Imports CFtpLibrary2.Common
Imports System.Windows.Forms

Partial Public Class FrmScheduler
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Copies a task into the dialog, page by page. The frequency, weekday and month controls are set
  ''' only for the schedule type the task uses, and the others keep the dialog's defaults.
  ''' </summary>
  Private Sub GetValueToDialog(ByRef Obj As CTasksettings, ByRef Dlg As FrmTaskSettings)
    Dim IOpt As Integer
    Dim TimeUnitText As String
    With Obj
      Dlg.TxtSite.Text = .TaskSettings.Site
      Dlg.CBEnable.Checked = .TaskSettings.Enabled
      Dlg.CBDelete.Checked = .TaskSettings.Delete
    End With

    'Scheduler Page
    With Obj
      ' The schedule type is used directly as the combo index: 0 one time, 1 daily, 2 weekly, 3
      ' monthly, the same codes that CalculateNextRuntime switches on.
      Dlg.CMBSchedule.SelectedIndex = .ScheduleSettings.ScheduleType
    End With

    'Advanced Settings Page
    With Obj
      Dlg.AdvancedSettings.DTPEndDate.Value = .AdvancedProperties.EndDate
      Dlg.AdvancedSettings.CBEndDate.Checked = .AdvancedProperties.IsEndDateSpecified
      Dlg.AdvancedSettings.CBRepeat.Checked = .AdvancedProperties.IsRepeatEnabled
      Dlg.AdvancedSettings.NUDEvery.Value = .AdvancedProperties.RepeatFrequency
      Dlg.AdvancedSettings.CMBIntervals.SelectedIndex = .AdvancedProperties.RepeatType
      Dlg.AdvancedSettings.DTPUntilTime.Value = .AdvancedProperties.UntilTime
    End With

    'Scheduler Settings
    'Common Properties
    Dlg.DTPStartDate.Value = Obj.ScheduleSettings.StartDate
    ' Both pickers get the full StartDate; CalculateNextRuntime later takes its time of day as the
    ' run time for daily, weekly and monthly schedules.
    Dlg.DTPStartAt.Value = Obj.ScheduleSettings.StartDate

    'Schedule Properties
    With Obj.ScheduleSettings
      Select Case .ScheduleType
        Case 0 'One Time
          'Set controls in Frequency tab.
        Case 1 'Daily
          'Set controls in Frequency tab.
          Dlg.nudDaily.Value = .Frequency
        Case 2 'Weekly
          'Set controls in Frequency tab.
          Dlg.NUDWeekly.Value = .Frequency
          With Obj.WeeklyProperties
            Dlg.CBMonday.Checked = .Monday
            Dlg.CBTuesday.Checked = .TuesDay
            Dlg.CBWednesday.Checked = .Wednesday
            Dlg.CBThursday.Checked = .Thursday
            Dlg.CBFriday.Checked = .Friday
            Dlg.CBSaturday.Checked = .Saturday
            Dlg.CBSunday.Checked = .Sunday
          End With
        Case 3 'Monthly
          'Set controls in Frequency tab.
          Dlg.NUDMonthly.Value = .Frequency
          With Obj.MonthlyProperties
            ' Type 0 selects the day-of-month option and any other value selects the weekday
            ' option through the next lines; the day number and the week combos are loaded in both
            ' cases.
            Dlg.RBDayOfMonth.Checked = IIf(.Type = 0, True, False)
            Dlg.NUDDayOfMonth.Value = .DayOfMonth
            Dlg.RDWeekDay.Checked = Not (Dlg.RBDayOfMonth.Checked)
            Dlg.CMBWeek.SelectedIndex = .WeekDay
            Dlg.CMBWeekNumber.SelectedIndex = .WeekNumber
            'Set controls in Months tab.
            Dlg.MonthsSettings.CBJanuary.Checked = .January
            Dlg.MonthsSettings.CBFebruary.Checked = .February
            Dlg.MonthsSettings.CBMarch.Checked = .March
            Dlg.MonthsSettings.CBApril.Checked = .April
            Dlg.MonthsSettings.CBMay.Checked = .May
            Dlg.MonthsSettings.CBJune.Checked = .June
            Dlg.MonthsSettings.CBJuly.Checked = .July
            Dlg.MonthsSettings.CBAugust.Checked = .August
            Dlg.MonthsSettings.CBSeptember.Checked = .September
            Dlg.MonthsSettings.CBOctober.Checked = .October
            Dlg.MonthsSettings.CBNovember.Checked = .November
            Dlg.MonthsSettings.CBDecember.Checked = .december
          End With
      End Select
    End With

    With Obj
      'Action Properties
      Dlg.CMBAction.SelectedIndex = .ActionSettings.ActionType

      ' Each remote path becomes one row: path, file-age filter, folder choice, LocalTime,
      ' ServerTime and Interval. While any path exists the action combo is locked; with none,
      ' Delete is disabled.
      If .ActionSettings.RemotePathProperties IsNot Nothing AndAlso .ActionSettings.RemotePathProperties.Length > 0 Then
        Dim LvitemRemotes As ListViewItem
        Dlg.CMBAction.Enabled = False
        For IOpt = 0 To .ActionSettings.RemotePathProperties.Length - 1
          LvitemRemotes = New ListViewItem(.ActionSettings.RemotePathProperties(IOpt).RemoteProperties.Remotepath)

          ' The age filter reads as Time plus its unit, for example Time 30 with Timeunit 1 shows
          ' "30 Hours"; with the filter off the column is left blank.
          If .ActionSettings.RemotePathProperties(IOpt).RemoteProperties.Filecreatedtime = True Then
            If .ActionSettings.RemotePathProperties(IOpt).RemoteProperties.Timeunit = 0 Then
              TimeUnitText = " Minutes"
            ElseIf .ActionSettings.RemotePathProperties(IOpt).RemoteProperties.Timeunit = 1 Then
              TimeUnitText = " Hours"
            End If
            LvitemRemotes.SubItems.Add(.ActionSettings.RemotePathProperties(IOpt).RemoteProperties.Time.ToString & TimeUnitText)
          Else
            LvitemRemotes.SubItems.Add("")
          End If

          ' choose 1 shows the level of the root folder, 2 shows the folder name and 0 shows
          ' nothing; ProcessItem reads the same codes to pick FTPCurDir.
          If .ActionSettings.RemotePathProperties(IOpt).RemoteProperties.choose = 1 Then
            LvitemRemotes.SubItems.Add(.ActionSettings.RemotePathProperties(IOpt). _
            RemoteProperties.levelofrootfolder.ToString)
          ElseIf .ActionSettings.RemotePathProperties(IOpt).RemoteProperties.choose = 2 Then
            LvitemRemotes.SubItems.Add(.ActionSettings.RemotePathProperties(IOpt). _
            RemoteProperties.foldername)
          ElseIf .ActionSettings.RemotePathProperties(IOpt).RemoteProperties.choose = 0 Then
            LvitemRemotes.SubItems.Add("")
          End If

          LvitemRemotes.SubItems.Add(CStr(.ActionSettings.RemotePathProperties(IOpt). _
          RemoteProperties.LocalTime))
          LvitemRemotes.SubItems.Add(CStr(.ActionSettings.RemotePathProperties(IOpt). _
          RemoteProperties.ServerTime))
          LvitemRemotes.SubItems.Add(CStr(.ActionSettings.RemotePathProperties(IOpt). _
          RemoteProperties.Interval))
          Dlg.Lstremotes.Items.Add(LvitemRemotes)
        Next
      Else
        ' With no remote paths there is nothing in the list for Delete to act on.
        Dlg.BtnDelete.Enabled = False
      End If

      Dlg.CBIsLocalFolder.Checked = .ActionSettings.IsLocalFolder
      Dlg.TxtLocal.Text = .ActionSettings.LocalName

      ' A log-driven task overrides the combo set from ActionType just above, so it always shows
      ' as entry 3, whatever ActionType is stored.
      If .ActionSettings.UseTMLog = True Then
        Dlg.CMBAction.SelectedIndex = 3
      End If
      Dlg.TxtTMLogPath.Text = .ActionSettings.TMLogPath

    End With
  End Sub

  ''' <summary>
  ''' Writes every task as consecutive BinaryFormatter objects into one file, which is created or
  ''' truncated each time. The file is the application data file unless a path is passed. If the
  ''' file cannot be opened, the user is told and End stops the whole application. A serialization
  ''' error is shown, and the tasks already written stay in the closed file.
  ''' </summary>
  Private Sub SaveToFile(Optional ByVal args As Object = Nothing)
    Dim L_oFS As FileStream
    Try
      If args = Nothing Then
        L_oFS = New FileStream(m_AppPath + m_FileName, FileMode.Create)
      Else
        L_oFS = New FileStream(CStr(args), FileMode.Create)
      End If
    Catch ex As Exception
      MsgBox("Could not create data file", MsgBoxStyle.Critical)
      End
    End Try
    Dim BinForm As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
    Try
      ' Tasks are written from index 1 upward, the same order as the list rows, so the file keeps
      ' the collection order.
      For i As Integer = 1 To m_TaskCollection.Count
        BinForm.Serialize(L_oFS, m_TaskCollection(i))
      Next
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical)
    Finally
      'Close file.
      If Not (L_oFS Is Nothing) Then
        L_oFS.Close()
      End If
      BinForm = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Returns the next run as "MMM-dd-yyyy hh:mm:ss tt", or "-" when there is none. It picks a base
  ''' time (DoTime) and first tries a repeat within the same day. Otherwise it advances by the
  ''' schedule type and then applies the end date.
  ''' </summary>
  Private Function CalculateNextRuntime(ByRef Obj As CTasksettings) As String
    'Main function for calculating next runtime.
    'This function handles all calculations for the schedule.
    Dim DoTime As Date
    Dim LastRunTime As Date
    Dim ReturnString As String = "-"

    ' Once a one-time task has run, it never gets another run time.
    If Obj.LastRunTime <> "" Then
      If Obj.ScheduleSettings.ScheduleType = 0 Then
        'If one time schedule don't calculate next run time.
        Return ReturnString
      End If
      DoTime = CDate(Obj.LastRunTime)
      LastRunTime = DoTime
    Else
      ' Before the first run, a start that is already past is replaced by now; a start three days
      ' ago gives DoTime = now, and a future start is used as it is.
      If Date.Parse(Obj.ScheduleSettings.StartDate) <= Date.Now Then
        DoTime = Date.Now
      Else
        DoTime = Date.Parse(Obj.ScheduleSettings.StartDate)
      End If
      LastRunTime = DoTime
    End If
    Dim Frequency As Integer
    Dim DayCount As Integer

    ' The in-day repeat applies only when the base day is today, repeat is enabled and the task
    ' has already run.
    If (DoTime.Date = Today And Obj.AdvancedProperties.IsRepeatEnabled = True) Then
      If Obj.LastRunTime <> "" Then
        'The task has run today and is a repeat task.
        'Check if its time for repeat.
        Frequency = Obj.AdvancedProperties.RepeatFrequency

        ' Adds Frequency units to the last run: 10:00:00 with Frequency 15 and RepeatType 1 gives
        ' 10:15:00. Any other RepeatType leaves LastRunTime at DoTime.
        Select Case Obj.AdvancedProperties.RepeatType
          Case 0 'seconds
            LastRunTime = DateAdd(DateInterval.Second, Frequency, DoTime)
          Case 1 'minutes
            LastRunTime = DateAdd(DateInterval.Minute, Frequency, DoTime)
          Case 2 'hours
            LastRunTime = DateAdd(DateInterval.Hour, Frequency, DoTime)
        End Select

        ' The HHmmss strings are zero-padded 24-hour times, so comparing them as text orders them
        ' like times. A start not later than UntilTime means the repeat window lies inside one
        ' day.
        If Obj.ScheduleSettings.StartDate.ToString("HHmmss") <= Obj.AdvancedProperties.UntilTime.ToString("HHmmss") Then
          If LastRunTime.Date = Today Then
            'Need to run the repeat task today. Check if Now is before Until Time.
            If LastRunTime.TimeOfDay < Obj.AdvancedProperties.UntilTime.TimeOfDay Then
              ' The repeat result is returned at once, so the schedule-type step and the end-date
              ' check below do not apply to it.
              Return LastRunTime.ToString("MMM-dd-yyyy hh:mm:ss tt")
            End If
          End If
        Else
          'Need to check startat time and until time for start date that spans to next day.

          Dim LastRunTimeStr As Integer = CInt(LastRunTime.ToString("HHmmss"))
          ' The window wraps past midnight. With start 22:00:00 and until 02:00:00, a repeat at
          ' 23:30:00 (233000 > 220000) or at 01:00:00 (010000 < 020000) falls inside it and is
          ' returned.
          Dim ScheduleStartDateStr As Integer = CInt(Obj.ScheduleSettings.StartDate.ToString("HHmmss"))

          Dim UntilTimeStr As Integer = CInt(Obj.AdvancedProperties.UntilTime.ToString("HHmmss"))
          Dim DoTimeStr As Integer = CInt(DoTime.ToString("HHmmss"))

          ' Or rather than And, because a wrapped window is the union of the late-evening and
          ' early-morning parts.
          If LastRunTimeStr < UntilTimeStr Or LastRunTimeStr > ScheduleStartDateStr Then
            Return LastRunTime.ToString("MMM-dd-yyyy hh:mm:ss tt")
          End If

          ' The daily step below is then counted from the previous day. With Frequency 1, start
          ' 22:00 and a last run at 01:50 today after the window closed, the next run becomes
          ' today at 22:00 instead of tomorrow.
          If Obj.ScheduleSettings.ScheduleType = 1 Then
            'Remove a day for daily schedule to avoid daily schedule
            'calculation to add a day to startdate.
            DoTime = DateAdd(DateInterval.Day, -1, DoTime)
          End If
        End If
      End If
    End If

    'The intervals calculated below are one advance.
    Frequency = Obj.ScheduleSettings.Frequency
    ' Each case below turns the base time into the next candidate; the weekly and monthly cases
    ' may instead return "-" directly.
    Select Case Obj.ScheduleSettings.ScheduleType
      Case 0 'one time schedule.
        ' A one-time task whose base time is already past has no next run; a future start is kept
        ' as the result.
        If LastRunTime < Now() Then Return ReturnString
      Case 1 'Daily
        ' Before the first run, a future start is itself the first run. Otherwise the date moves
        ' Frequency days from DoTime: with Frequency 2 and a run on day D, the next run is day D +
        ' 2 at the start's time.
        If Not (Obj.LastRunTime = "" And LastRunTime >= Now()) Then
          LastRunTime = DateAdd(DateInterval.Day, Frequency, DoTime)
          ' The date and the start's time of day are joined as text in the current culture's short
          ' date and long time patterns, then converted back to Date. This drops the seconds by
          ' which the actual run was late.
          LastRunTime = Format(LastRunTime, "d") & " " & Format(Date.Parse(Obj.ScheduleSettings.StartDate), "T")
        End If

      Case 2 'Weekly
        ' After a run, the search starts from the run day at the start time; before the first run
        ' it starts one day before the base, so the base day is tested first.
        If Obj.LastRunTime <> "" Then
          LastRunTime = Format(LastRunTime, "d") & " " & Format(Date.Parse(Obj.ScheduleSettings.StartDate), "T")
          ' A run on a Sunday ends its week: the weeks between are skipped, as from an unselected Sunday below.
          If LastRunTime.DayOfWeek = DayOfWeek.Sunday Then LastRunTime = DateAdd(DateInterval.Day, (Frequency - 1) * 7, LastRunTime)
        Else
          LastRunTime = DateAdd(DateInterval.Day, -1, LastRunTime)
        End If

        ' Steps one day at a time and stops on the first selected weekday. An unselected Sunday
        ' closes the week: (Frequency - 1) weeks are skipped and the search goes on from the next
        ' Monday. With Frequency 2 that Monday is eight days later. Exit Select inside the Do loop
        ' ends the whole Select, leaving the found day for the end-date check.
        While True
          LastRunTime = DateAdd(DateInterval.Day, 1, LastRunTime)
          If IsWeekdaySelected(LastRunTime.DayOfWeek, Obj) = False Then
            If LastRunTime.DayOfWeek = DayOfWeek.Sunday Then
              LastRunTime = DateAdd(DateInterval.Day, (Frequency - 1) * 7 + 1, LastRunTime)
              Do
                If IsWeekdaySelected(LastRunTime.DayOfWeek, Obj) Then Exit Select
                LastRunTime = DateAdd(DateInterval.Day, 1, LastRunTime)
              Loop While LastRunTime.DayOfWeek <> DayOfWeek.Sunday
              ' This is reached only when no weekday at all is selected, so the task has no next
              ' run.
              Return ReturnString
            Else : Continue While
            End If
          Else : Exit While
          End If
        End While

      Case 3 'Monthly
        ' After a run, the search starts from the run date at the start time; before the first run
        ' it starts one month before the base, so the first step tests the base month.
        If Obj.LastRunTime <> "" Then
          LastRunTime = Format(LastRunTime, "d") & " " & Format(Date.Parse(Obj.ScheduleSettings.StartDate), "T")
        Else
          LastRunTime = DateAdd(DateInterval.Month, -1, DoTime)
        End If

        While True
          ' Moves one month at a time. Subtracting the day number and adding one moves to the 1st:
          ' the 17th minus 17 days is the last day of the month before, plus one day is the 1st.
          LastRunTime = DateAdd(DateInterval.Month, 1, LastRunTime)
          If IsMonthSelected(LastRunTime.Month, Obj) = True Then
            'Trying to fix the problem that first time run is on that day -1.
            'It should remove the the day not the day calculations.
            LastRunTime = DateAdd(DateInterval.Day, -LastRunTime.Day, LastRunTime)
            LastRunTime = DateAdd(DateInterval.Day, 1, LastRunTime)

            ' Type 1 finds the first date whose DayOfWeek (Sunday = 0) equals WeekDay, then adds
            ' one week per WeekNumber while the date stays in the month. WeekNumber 0 is the first
            ' occurrence, and a large WeekNumber gives the last one: a first Monday on the 3rd
            ' with WeekNumber 4 gives the 31st in a 31-day month and the 24th in a 30-day month.
            If Obj.MonthlyProperties.Type = 1 Then
              ' Find the current day of week spelcified by MonthlyProperties.Weekday
              '      Then find.Weeknumber x Weekday
              While LastRunTime.DayOfWeek <> Obj.MonthlyProperties.WeekDay
                LastRunTime = DateAdd(DateInterval.Day, 1, LastRunTime)
              End While

              For DayCount = 1 To Obj.MonthlyProperties.WeekNumber
                'Check if addition of a week takes LastRunTime to next month.
                Dim WeekLater As Date = DateAdd(DateInterval.Day, 7, LastRunTime)
                If WeekLater.Month = LastRunTime.Month Then
                  LastRunTime = DateAdd(DateInterval.Day, 7, LastRunTime)
                End If
              Next
            ElseIf Obj.MonthlyProperties.DayOfMonth > 1 Then
              ' Day-of-month moves from the 1st by DayOfMonth - 1 days, so 15 gives the 15th.
              LastRunTime = DateAdd(DateInterval.Day, Obj.MonthlyProperties.DayOfMonth - 1, LastRunTime)
            End If
            ' The first candidate not earlier than now is taken; earlier ones continue with the
            ' next month.
            If LastRunTime >= Now() Then Exit While
          End If
          ' A year without a chosen month (none chosen) ends the search.
          If DateDiff(DateInterval.Month, DoTime, LastRunTime) > 12 Then Return ReturnString
        End While
    End Select

    ' The result stands only with no end date, or when it is strictly before EndDate; otherwise
    ' the task gets "-".
    If Obj.AdvancedProperties.IsEndDateSpecified = False OrElse LastRunTime < Obj.AdvancedProperties.EndDate Then
      'No end date or scheduler end date hasn't been reached. Calculate next runtime.
      Return LastRunTime.ToString("MMM-dd-yyyy hh:mm:ss tt")
    End If

    Return ReturnString
  End Function

  ''' <summary>
  ''' Maps a DayOfWeek number (Sunday 0 to Saturday 6) to the task's flag for that day; any other
  ''' number returns False.
  ''' </summary>
  Private Function IsWeekdaySelected(ByVal day As Integer, ByVal obj As CTasksettings) As Boolean
    Select Case day
      Case 1 'Monday
        Return obj.WeeklyProperties.Monday
      Case 2 'Tuesday
        Return obj.WeeklyProperties.TuesDay
      Case 3 'Wednesday
        Return obj.WeeklyProperties.Wednesday
      Case 4 'Thursday
        Return obj.WeeklyProperties.Thursday
      Case 5 'Friday
        Return obj.WeeklyProperties.Friday
      Case 6 'Saturday
        Return obj.WeeklyProperties.Saturday
      Case 0 'Sunday
        Return obj.WeeklyProperties.Sunday
    End Select
  End Function

  ''' <summary>
  ''' Maps a month number 1 to 12 to the task's flag for that month; any other number returns False.
  ''' </summary>
  Private Function IsMonthSelected(ByVal month As Integer, ByVal obj As CTasksettings) As Boolean
    Select Case month
      Case 1 'January
        Return obj.MonthlyProperties.January
      Case 2 'February
        Return obj.MonthlyProperties.February
      Case 3 'March
        Return obj.MonthlyProperties.March
      Case 4 'April
        Return obj.MonthlyProperties.April
      Case 5 'May
        Return obj.MonthlyProperties.May
      Case 6 'June
        Return obj.MonthlyProperties.June
      Case 7 'July
        Return obj.MonthlyProperties.July
      Case 8 'August
        Return obj.MonthlyProperties.August
      Case 9 'September
        Return obj.MonthlyProperties.September
      Case 10 'October
        Return obj.MonthlyProperties.October
      Case 11 'November
        Return obj.MonthlyProperties.November
      Case 12 'December
        Return obj.MonthlyProperties.december
    End Select
  End Function

  ''' <summary>
  ''' Runs until StopSchedule aborts its thread. Each loop handles one row, or ends a pass over all
  ''' rows. LastTime collects the earliest next run seen during a pass, starting two days ahead, and
  ''' the end of the pass sleeps until that time.
  ''' </summary>
  Private Sub StartSchedule()
    Dim LviScheduleItem As ListViewItem
    Dim DoTime As Date
    Dim iTimeDiff As Integer
    Dim RowIndex As Integer = 0
    Dim LastTime As Date
    Dim SleepTime As Integer = 0
    LastTime = Now.AddDays(2) 'Schedule time to be checked 2 days from current time.
    While (True)
      If RowIndex > LVScheduler.Items.Count - 1 Then
        RowIndex = 0
        ' After a full pass over the rows, sleep until the earliest run. WakeUpSchedule ends the
        ' sleep early and starts a new pass.
        iTimeDiff = DateDiff(DateInterval.Second, Now, LastTime)
        ' The wait is at most two days, 172800 s × 1000 = 172,800,000 ms, which fits in an
        ' Integer. LastTime is not reset after a wait, so the following pass ends with iTimeDiff
        ' <= 0 and resets it. One more pass then runs at once and measures the new earliest time.
        If iTimeDiff > 0 Then
          m_ScheduleWake.WaitOne(iTimeDiff * 1000)
        Else
          LastTime = Now.AddDays(2)
        End If

      Else
        ' The rows and tasks are read and written on the form's thread, where the user adds and deletes them.
        Me.Invoke(New MethodInvoker(Sub()
          If RowIndex > LVScheduler.Items.Count - 1 Then Exit Sub ' a row deleted since the check above
          LviScheduleItem = LVScheduler.Items(RowIndex)
          ' Only rows that have a next run and belong to an enabled task take part; the row index
          ' + 1 is the collection index.
          If LviScheduleItem.SubItems(7).Text <> "-" And _
              (CType(m_TaskCollection.Item(RowIndex + 1), CTasksettings).TaskSettings.Enabled = True) Then

            DoTime = Date.Parse(LviScheduleItem.SubItems(7).Text)
            ' A due row is queued and stamped with now as its last run in the row and the task.
            ' Its next run is recomputed into both, and the file is saved. DoTime then becomes the
            ' new next run, or two days out when there is none, for the LastTime minimum.
            If DoTime <= Now() Then
              'Add to queue. The argument is the 1-based collection index.
              ProcessItem(RowIndex + 1)
              LviScheduleItem.SubItems(6).Text = Now().ToString("MMM-dd-yyyy hh:mm:ss tt")
              CType(m_TaskCollection.Item(RowIndex + 1), CTasksettings).LastRunTime = LviScheduleItem.SubItems(6).Text
              LviScheduleItem.SubItems(7).Text = Me.CalculateNextRuntime(CType(m_TaskCollection.Item(RowIndex + 1), CTasksettings))
              CType(m_TaskCollection.Item(RowIndex + 1), CTasksettings).NextRunTime = LviScheduleItem.SubItems(7).Text
              If LviScheduleItem.SubItems(7).Text = "-" Then
                DoTime = Now.AddDays(2)
              Else
                DoTime = Date.Parse(LviScheduleItem.SubItems(7).Text)
              End If
              SaveToFile(Nothing)
              ' A task marked for deletion goes once it has no further run.
              If CType(m_TaskCollection.Item(RowIndex + 1), CTasksettings).TaskSettings.Delete = True And LviScheduleItem.SubItems(7).Text = "-" Then
                DeleteItem(LviScheduleItem)
                RowIndex -= 1 ' the next row has moved into this one's place
              End If
            End If
            ' Rows that are not yet due also lower LastTime with their next run.
            LastTime = IIf(DoTime < LastTime, DoTime, LastTime)

          End If
        End Sub))
        ' Invoke waits for the delegate to finish, so a decrement made inside it is already
        ' applied before this step.
        RowIndex += 1
      End If
    End While

  End Sub

  Private Sub StopSchedule()
    ' m_FailuresThread is created in Checkforfailures when a task is processed, so it may still be
    ' Nothing; its Abort is the only call wrapped, and any exception there is ignored.
    m_ScheduleThread.Abort()
    m_QueueThread.Abort()
    Try
      m_FailuresThread.Abort()
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Queues the transfers of the task at 1-based Index. It first starts a failure-check thread.
  ''' Without a transfer log, it adds one queue entry per remote path, built from the action type.
  ''' With the log, it adds one entry per log line. Either way it then updates the status and wakes
  ''' the queue thread.
  ''' </summary>
  Private Sub ProcessItem(ByVal Index As Integer)
    Dim FTPCurDir As String
    Dim type As Integer
    Dim tempTime As Long
    Dim Destination, Source As String
    Dim Intervaltime As Long
    Dim IsAdded As Boolean

    Try
      ' Control.Invoke runs the delegate on the form's thread, and runs it directly when called
      ' from that thread, as the schedule loop and the toolbar handlers do.
      Me.Invoke(New StartFailuresThread(AddressOf Checkforfailures))
    Catch ex As Exception
      CFtpLog.LogMessage(ex.Message, "ProcessItem")
    End Try

    With CType(m_TaskCollection.Item(Index), CTasksettings)
      Dim site As String = .TaskSettings.Site

      If Not .ActionSettings.UseTMLog Then
        Dim opt As Integer
        For opt = 0 To .ActionSettings.RemotePathProperties.Length - 1
          ' ActionType is the dialog's action: 0 Download, 1 Download new using snapshot, 2 Upload.
          Select .ActionSettings.ActionType
            Case 0
              'Download
              If .ActionSettings.RemotePathProperties(opt).RemoteProperties.choose = 2 Then
                FTPCurDir = .ActionSettings.RemotePathProperties(opt).RemoteProperties.foldername
              ElseIf .ActionSettings.RemotePathProperties(opt).RemoteProperties.choose = 1 Then
                FTPCurDir = CStr(.ActionSettings.RemotePathProperties(opt).RemoteProperties.levelofrootfolder)
              Else : FTPCurDir = ""
              End If
              Destination = .ActionSettings.LocalName
              Source = .ActionSettings.RemotePathProperties(opt).RemoteProperties.Remotepath
              Intervaltime = 0
              ' A remote folder is passed through CheckFolderFormat and queued as a folder
              ' download; a single file skips it.
              If .ActionSettings.RemotePathProperties(opt).RemoteProperties.Remoteisfolder Then
                CheckFolderFormat(Source)
                type = CType(TransferType.DOWNLOAD, Integer)
              Else
                type = CType(TransferType.DOWNLOADFILE, Integer)
              End If

            Case 2
              'Upload
              Source = .ActionSettings.RemotePathProperties(opt).RemoteProperties.Remotepath

              If .ActionSettings.RemotePathProperties(opt).RemoteProperties.choose = 2 Then
                FTPCurDir = .ActionSettings.RemotePathProperties(opt).RemoteProperties.foldername
              ElseIf .ActionSettings.RemotePathProperties(opt).RemoteProperties.choose = 1 Then
                FTPCurDir = CStr(.ActionSettings.RemotePathProperties(opt).RemoteProperties.levelofrootfolder)
              Else : FTPCurDir = ""
              End If
              Intervaltime = 0
              CheckFolderFormat(Source)
              Destination = .ActionSettings.LocalName

              If .ActionSettings.IsLocalFolder = True Then
                ' The upload kind follows IsLocalFolder, whether the local name is a folder or a
                ' single file.
                type = CType(TransferType.UPLOAD, Integer)
              Else
                type = CType(TransferType.UPLOADFILE, Integer)
              End If

            Case 1
              'Download new using snapshot
              Destination = .ActionSettings.LocalName

              ' For snapshot downloads an unset choice gives "-" instead of "", and the path's
              ' Interval is passed on; the other actions pass 0.
              If .ActionSettings.RemotePathProperties(opt).RemoteProperties.choose = 2 Then
                FTPCurDir = .ActionSettings.RemotePathProperties(opt).RemoteProperties.foldername
              ElseIf .ActionSettings.RemotePathProperties(opt).RemoteProperties.choose = 1 Then
                FTPCurDir = CStr(.ActionSettings.RemotePathProperties(opt).RemoteProperties.levelofrootfolder)
              Else : FTPCurDir = "-"
              End If
              Source = .ActionSettings.RemotePathProperties(opt).RemoteProperties.Remotepath
              Intervaltime = .ActionSettings.RemotePathProperties(opt).RemoteProperties.Interval


              CheckFolderFormat(Source)
              type = CType(TransferType.SNAPSHOTDOWNLOAD, Integer)

          End Select
          ' tempTime is still 0 on this path. The status update and the wake happen only when
          ' AddListItem reports the entry as added.
          IsAdded = AddListItem(site, Destination, Source, CStr(tempTime), type, _
              FTPCurDir, Intervaltime, False)
          If IsAdded = True Then

            UpdateStatus()
            WakeUpQueueThread()

          End If
        Next
      Else

        Dim l_sLOGFILE As String
        Dim l_oFS As FileStream

        Try

          ' The log is renamed to .Tmp before reading, so lines written later go to a fresh file
          ' at the original path. A .Tmp left by an earlier failed read is read again instead of
          ' being replaced.
          l_sLOGFILE = .ActionSettings.TMLogPath

          'Rename the file to .Tmp and read from it

          If Not File.Exists(l_sLOGFILE & ".Tmp") Then
            File.Move(l_sLOGFILE, l_sLOGFILE & ".Tmp")
          End If
          l_oFS = New FileStream(l_sLOGFILE & ".Tmp", FileMode.Open, FileAccess.Read)


          Dim l_oSr As New System.IO.StreamReader(l_oFS)


          Dim l_sLogLine As String = l_oSr.ReadLine()
          ' Lines are "type|site|destination|source" with a fifth time field for type 2. ReadLine
          ' returns Nothing at the end of the file, and VB compares Nothing equal to "", so the
          ' loop stops at the end or at the first empty line.
          Do Until l_sLogLine = ""
            type = Convert.ToInt32(l_sLogLine.Split("|"c)(0))
            site = l_sLogLine.Split("|"c)(1)
            Destination = l_sLogLine.Split("|"c)(2)
            Source = l_sLogLine.Split("|"c)(3)

            If type = 2 Then
              ' Type 2 is queued as type 14, after creating the local destination folder, with the
              ' fifth field as its time.
              type = 14
              'Create a new folder if it does not exists.
              If Not Directory.Exists(Destination) Then
                Directory.CreateDirectory(Destination)
              End If
              tempTime = CLng(l_sLogLine.Split("|"c)(4))
              FTPCurDir = "-"
            Else
              tempTime = 0
            End If

            Intervaltime = 0


            AddListItem(site, Destination, Source, CStr(tempTime), type, _
                FTPCurDir, Intervaltime, False)

            l_sLogLine = l_oSr.ReadLine()

          Loop
          l_oFS.Close()
          l_oFS = Nothing
          ' The .Tmp is deleted only after every line is queued. Any exception returns without
          ' waking the queue and leaves the .Tmp for the next run.
          If File.Exists(l_sLOGFILE & ".Tmp") Then
            Kill(l_sLOGFILE & ".Tmp")
          End If

        Catch ex As Exception
          Return
        Finally
          If Not (l_oFS Is Nothing) Then
            l_oFS.Close()
          End If
        End Try

        ' After a successful read the status is updated and the queue is woken, even if the log
        ' had no lines.
        IsAdded = True
        If IsAdded = True Then
          UpdateStatus()
          WakeUpQueueThread()
        End If
      End If

    End With

  End Sub

  Private Sub Checkforfailures()
    Try
      ' Each call starts a new background thread for CheckAndSendMail and replaces the reference;
      ' being a background thread, it does not keep the process alive.
      m_FailuresThread = New Thread(AddressOf CheckAndSendMail)
      m_FailuresThread.IsBackground = True
      m_FailuresThread.Start()
    Catch ex As Exception
      Common.CFtpLog.LogMessage(ex.Message, "CheckForFailures")
    End Try
  End Sub


  ' An event, not Thread.Interrupt: an interrupt throws at the schedule thread's next Invoke, and Mono loses
  ' one that comes just before its sleep.
  Private m_ScheduleWake As New AutoResetEvent(False)

  ''' <summary>
  ''' Wakes StartSchedule from its sleep, so a new, edited or enabled task counts at once.
  ''' </summary>
  Private Sub WakeUpSchedule()
    ' An AutoResetEvent releases the one waiting WaitOne; if the loop is not waiting, the event
    ' stays set and its next wait returns at once, so the wake is not lost.
    m_ScheduleWake.Set()
  End Sub

  Private Sub TBScheduler1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBScheduler1.ButtonClick
    If e.Button Is TBBStart Then
      MIStart.PerformClick()
    ElseIf e.Button Is TBBStartAll Then
      ' Disabled tasks stay out of Start All as they stay out of the schedule.
      For i As Integer = 1 To m_TaskCollection.Count
        ' Start All queues each enabled task directly; it does not change their last or next run
        ' times.
        If CType(m_TaskCollection(i), CTasksettings).TaskSettings.Enabled Then ProcessItem(i)
      Next
    ElseIf e.Button Is TBBNew Then
      MINew.PerformClick()
    ElseIf e.Button Is TBBEdit Then
      MIEdit.PerformClick()
    ElseIf e.Button Is TBBDelete Then
      MIDelete.PerformClick()
    ElseIf e.Button Is TBBEnableAll Then
      SetAllEnabled(True)
    ElseIf e.Button Is TBBDisableAll Then
      SetAllEnabled(False)
    ElseIf e.Button Is TBBToggleMessageWnd Then
      ToogleMessageWindow()
    End If
  End Sub

  Private Sub SetAllEnabled(ByVal Enabled As Boolean)
    For i As Integer = 1 To m_TaskCollection.Count
      ' Row i - 1 shows task i, so each row is refreshed right after its task changes.
      Dim Obj As CTasksettings = m_TaskCollection(i)
      Obj.TaskSettings.Enabled = Enabled
      UpdateListItem(i - 1, Obj)
    Next
    ' Only the opposite action stays available: after enabling all, only Disable All can be
    ' pressed.
    TBBEnableAll.Enabled = Not Enabled
    TBBDisableAll.Enabled = Enabled
    SaveToFile(Nothing)
    WakeUpSchedule()
  End Sub

  Private Sub MIStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIStart.Click
    If LVScheduler.SelectedItems.Count = 0 Then Exit Sub
    ' The selected row index + 1 is the collection index ProcessItem expects.
    ProcessItem(LVScheduler.SelectedItems(0).Index + 1)
  End Sub

  Private Sub MINew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MINew.Click
    AddNewTask()
    WakeUpSchedule()
  End Sub

  Private Sub MIEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIEdit.Click
    If LVScheduler.SelectedItems.Count = 0 Then Exit Sub
    EditTask(LVScheduler.SelectedItems(0).Index)
    WakeUpSchedule()
  End Sub

  Private Sub MIDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIDelete.Click
    ' The selection is copied first, because DeleteItem removes rows and so changes SelectedItems
    ' during the loop.
    For Each Item As ListViewItem In New ArrayList(LVScheduler.SelectedItems)
      DeleteItem(Item)
    Next
  End Sub

  ''' <summary>
  ''' Adds a copy of the selected task (a serialised round trip, so no part is shared) below the others.
  ''' </summary>
  Private Sub MIClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIClone.Click
    If LVScheduler.SelectedItems.Count = 0 Then Exit Sub
    Dim BinForm As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
    Dim Mem As New MemoryStream
    BinForm.Serialize(Mem, m_TaskCollection(LVScheduler.SelectedItems(0).Index + 1))
    ' The stream is rewound so Deserialize reads from the start. The copy is appended to both the
    ' collection and the list, which keeps their indexes aligned.
    Mem.Position = 0
    Dim Copy As CTasksettings = BinForm.Deserialize(Mem)
    m_TaskCollection.Add(Copy)
    AddItemToListview(Copy)
    SaveToFile(Nothing)
    WakeUpSchedule()
  End Sub

  Private Sub LVScheduler_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LVScheduler.MouseDown
    ' The flag is set on any press in the list and is not cleared here.
    m_MouseDown = True
  End Sub

  Private Sub LVScheduler_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVScheduler.DoubleClick
    ' A double click edits only with exactly one row selected and after a mouse press in the list.
    If LVScheduler.SelectedItems.Count = 1 And m_MouseDown Then MIEdit.PerformClick()
  End Sub

End Class
