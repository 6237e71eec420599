Imports System.IO
Imports System.Threading
Imports CFtpLibrary2.CGeneral
Imports CFtpLibrary2.CFtpListView
Imports CFtpLibrary2.CFtp

Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once at startup. It stops a second instance, loads the saved tasks, builds the FTP
    ''' thread objects and their panels, reads the retry count and restores the saved transfer
    ''' queue. Any exception shows a message and ends the process.
    ''' </summary>
    Private Sub Init()
        Try
            ' GetProcessesByName includes this process, so a UBound above 0 means at least two
            ' processes share the name.
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                ActivatePrevInstance()
            End If


            m_AppPath = Application.StartupPath
            ' LoadItems joins m_AppPath and m_FileName with no separator, so the trailing
            ' backslash must be added here first.
            If Not m_AppPath.EndsWith("\") Then m_AppPath = m_AppPath & "\"
            m_FileName = "Schedule.dat"
            SetMenuItemState(False)
            ' With its defaults, LoadItems clears the list and the collection, then reads
            ' Schedule.dat from the startup folder.
            LoadItems()
            ' The Threads tab is selected first, so that PnlThread has its window before the panels' windows are made
            ' under it (LvRemote.Initilize, CFtpThread.New); Mono never moves a window made before its parent's.
            TCScheduler.SelectedIndex = 1
            m_FtpThreadMainPanel = New CFtpPanel
            m_FtpThreadMainPanel.Dock = DockStyle.Top
            m_FtpThreadMainPanel.Visible = False
            PnlThread.Controls.Add(m_FtpThreadMainPanel)

            LvRemote.Initilize(ILFiles, ILScheduler, ILMenuImages, Me, m_FtpThreadMainPanel)

            ' ReDim takes an upper bound, so each array gets m_MaxThreads + 1 slots, while the
            ' loop below fills only indices 0 to m_MaxThreads - 1. With m_MaxThreads = 3, slots 0
            ' to 2 get objects and slot 3 stays Nothing.
            ReDim m_FtpThreads(m_MaxThreads)
            ReDim m_FtpThreadPanels(m_MaxThreads)
            Dim i As Integer
            'intitilaize ftp threads
            For i = 0 To m_MaxThreads - 1

                ' Each CFtpThread gets its own hidden panel docked to the top of PnlThread, at the
                ' same index in both arrays.
                m_FtpThreadPanels(i) = New CFtpPanel
                m_FtpThreadPanels(i).Dock = DockStyle.Top
                m_FtpThreadPanels(i).Visible = False
                PnlThread.Controls.Add(m_FtpThreadPanels(i))
                m_FtpThreads(i) = New CFtpThread(ILScheduler, Me, m_FtpThreadPanels(i))
            Next
            Dim UPPath As String
            UPPath = Path.Combine(Path.GetTempPath, "FtpMaxAttempts.dat")
            If File.Exists(UPPath) Then
                Dim READFile As FileStream
                READFile = New FileStream(UPPath, FileMode.Open, FileAccess.Read)
                ' ReadByte returns 0 to 255, so the stored retry count is a single byte. A value
                ' outside UPAttempts's Minimum..Maximum makes the NumericUpDown setter throw, and
                ' the Catch below turns that into an exit.
                Dim Attempts As Integer = READFile.ReadByte
                READFile.Close()
                ' An empty file (-1) keeps the default.
                If Attempts <> -1 Then UPAttempts.Value = Attempts
            End If
            ' Sorts the local list by column 0 in ascending order, using the general comparison.
            LvLocal.ListViewItemSorter = (New CFtpLvSortOrder(0, SortOrder.Ascending, CFtpLvSortOrder.SortType.SortGeneral))

            CCommonMethods.ComboDrives(CmbLocal, Me, DriveCount)
            InitSchedule()
            ToogleMessageWindow()
            '=============================================================================
            'Transfer
            Dim Tran As Hashtable = Nothing
            ' GetTransferStatus fills Tran through its ByRef argument; when it returns False, the
            ' queue starts empty.
            If CCommonMethods.GetTransferStatus(Tran) Then
                If Tran.Count > 0 Then
                    TBBIdle.Pushed = True
                    ' The keys are the save order (0, 1, ...); a Hashtable's own order is not.
                    For Key As Integer = 0 To Tran.Count - 1
                        LVQueue.Items.Add(CType(Tran(Key), ListViewItem))
                    Next
                    ' Entry 0 is dropped, and entry 1 holds the saved idle state as "True" or
                    ' "False". Text that CBool cannot convert throws and ends the program through
                    ' the Catch, and fewer than two entries make Items(0) throw.
                    LVQueue.Items.RemoveAt(0)
                    Dim LVC As ListViewItem = LVQueue.Items(0)
                    TBBIdle.Pushed = CBool(LVC.Text)
                    LVQueue.Items.RemoveAt(0)
                    'set tag property
                    Dim CItemX As Integer
                    ' The remaining entries come in pairs, the first holding the Tag text for the
                    ' second. Walking from the end keeps the lower indices unchanged while
                    ' removing. With [t0, i0, t1, i1], step 3 sets i1.Tag from t1 and removes t1,
                    ' then step 1 sets i0.Tag from t0 and removes t0, leaving [i0, i1]. An odd
                    ' count leaves the first entry with no Tag.
                    For CItemX = LVQueue.Items.Count - 1 To 1 Step -2

                        LVQueue.Items(CItemX).Tag = LVQueue.Items(CItemX - 1).Text
                        LVQueue.Items(CItemX - 1).Remove()
                    Next
                End If

            End If
            UpdateStatus()

            Internet.Start()

        Catch Ex As Exception
            ' End stops the process at once, so no form is shown after a failed start.
            MsgBox("Initialization error- " & Ex.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Looks for a top-level window whose title equals this form's title. If one exists, it
    ''' restores that window, brings it forward and ends this process. Otherwise it puts the title
    ''' back and returns, so startup continues.
    ''' </summary>
    Private Sub ActivatePrevInstance()

        Dim wTitle As String
        wTitle = Me.Text
        ' Renaming this form first keeps FindWindow from matching this instance's own window.
        Me.Text = "unwanted instance"
        'This allows the SetForegroundWindow
        'function to bring the window to the
        'top.
        Dim AppActivated As Integer
        Dim hwnd As Integer
        ' FindWindow with no class name matches on the exact window title only.
        hwnd = FindWindow(vbNullString, wTitle)
        If hwnd = 0 Then Me.Text = wTitle : Exit Sub
        ' OpenIcon restores the window if it is minimized; the return values of these calls are
        ' never checked.
        AppActivated = OpenIcon(hwnd)
        'Activate the window the window.
        AppActivated = SetForegroundWindow(hwnd)
        End

    End Sub

    ''' <summary>
    ''' Brings an open window titled "MELDEMEX Help" forward, restoring it if minimized. It does
    ''' nothing when no such window exists and, unlike ActivatePrevInstance, never ends the process.
    ''' </summary>
    Private Sub ActivatePrevHelpInstance()
        Dim hwnd As Integer
        Dim AppActivated As Integer
        hwnd = FindWindow(vbNullString, "MELDEMEX Help")
        If hwnd = 0 Then Exit Sub
        AppActivated = OpenIcon(hwnd)
        'Activate the window the window.
        AppActivated = SetForegroundWindow(hwnd)

    End Sub


    ''' <summary>
    ''' Reads tasks from FilePath, or from Schedule.dat in m_AppPath when FilePath is empty. Each
    ''' task goes into m_TaskCollection and LVScheduler in file order, so list row i matches
    ''' collection item i + 1. With OverWrite False the existing tasks are cleared first; with True
    ''' the file's tasks are appended.
    ''' </summary>
    Private Sub LoadItems(Optional ByVal FilePath As String = "", Optional ByVal OverWrite As Boolean = False)
        If OverWrite = False Then
            LVScheduler.Items.Clear()
            ' Collection indices start at 1 and shift down after each removal, so removing item 1
            ' Count times empties it. The loop bound is read once, before the loop starts.
            For Index As Integer = 1 To m_TaskCollection.Count
                m_TaskCollection.Remove(1)
            Next
        End If

        Dim mfileData As FileStream = Nothing
        Try
            If FilePath = "" Then
                ' OpenOrCreate makes an empty file when none exists, and the length check below
                ' treats that as no tasks.
                mfileData = New FileStream(m_AppPath & m_FileName, FileMode.OpenOrCreate)
            Else
                mfileData = New FileStream(FilePath, FileMode.OpenOrCreate)
            End If
            If mfileData.Length = 0 Then
                mfileData.Close()
                TBBStartAll.Enabled = False
                MIExportSch.Enabled = False
                ' When OverWrite is False, the list has already been cleared before this early
                ' exit.
                Exit Sub
            End If
        Catch ex As Exception
            ' A file that cannot be opened or created ends the program.
            MsgBox("Could not create data file", MsgBoxStyle.Critical)
            End
        End Try

        Dim myFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim mObj As Object
        Try
            ' The file holds BinaryFormatter objects written one after another, and reading
            ' continues until the stream position reaches its length. An exception stops reading,
            ' shows its message and keeps the tasks already read.
            mObj = myFormatter.Deserialize(mfileData)

            While Not mObj Is Nothing
                m_TaskCollection.Add(mObj)
                AddItemToListview(mObj)
                ' TBBDisableAll is enabled once any enabled task is loaded, and TBBEnableAll once
                ' any disabled one is; neither is switched off here.
                If CType(mObj, CTasksettings).TaskSettings.Enabled Then
                    TBBDisableAll.Enabled = True
                Else
                    TBBEnableAll.Enabled = True
                End If

                If mfileData.Position < mfileData.Length Then
                    mObj = myFormatter.Deserialize(mfileData)
                Else
                    mObj = Nothing
                End If
            End While
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            If Not mfileData Is Nothing Then mfileData.Close()
            myFormatter = Nothing
            ' Start All and Export depend only on whether the list ends up with any rows.
            If LVScheduler.Items.Count > 0 Then
                TBBStartAll.Enabled = True
                MIExportSch.Enabled = True
            Else
                TBBStartAll.Enabled = False
                MIExportSch.Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row per task, in this column order: site, remote folder choice, action name,
    ''' local name, remote path, log path, last run and next run. UpdateListItem rewrites subitems 1
    ''' to 7 by these positions, so both methods must keep the same order.
    ''' </summary>
    Private Sub AddItemToListview(ByVal Task As CTasksettings)
        Dim myitem As New ListViewItem(Task.TaskSettings.Site)
        Dim mtype As String = Nothing
        If Task.ActionSettings.UseTMLog = False Then
            ' ActionType 3 is not listed because GetValueFromDialog sets UseTMLog exactly when the
            ' action index is 3, and the Else branch shows that as "Upload using Log". Any other
            ' value leaves mtype Nothing.
            Select Case Task.ActionSettings.ActionType.ToString
                Case "0" : mtype = "Download"
                Case "1" : mtype = "Download using snapshot"
                Case "2" : mtype = "Upload"
            End Select
        Else
            mtype = "Upload using Log"
        End If
        If Task.ActionSettings.UseTMLog = False Then
            ' Column 1 follows choose as set by GetValueFromDialog: 2 shows the folder name, 1 the
            ' root-folder level, and any other value an empty cell. Several remote paths show
            ' "Multiple", and log uploads show "-".
            If Task.ActionSettings.RemotePathProperties.Length > 1 Then
                myitem.SubItems.Add("Multiple")
            ElseIf Task.ActionSettings.RemotePathProperties(0).RemoteProperties.choose = 2 Then
                myitem.SubItems.Add(Task.ActionSettings.RemotePathProperties(0).RemoteProperties.foldername)
            ElseIf Task.ActionSettings.RemotePathProperties(0).RemoteProperties.choose = 1 Then
                myitem.SubItems.Add(Task.ActionSettings.RemotePathProperties(0).RemoteProperties.levelofrootfolder)
            Else
                myitem.SubItems.Add("")
            End If
        Else
            myitem.SubItems.Add("-")
        End If


        myitem.SubItems.Add(mtype)
        If Task.ActionSettings.UseTMLog = False Then
            myitem.SubItems.Add(Task.ActionSettings.LocalName)
            If Task.ActionSettings.RemotePathProperties.Length > 1 Then
                myitem.SubItems.Add("Multiple")
            ElseIf Task.ActionSettings.RemotePathProperties.Length = 1 Then
                myitem.SubItems.Add(Task.ActionSettings.RemotePathProperties(0).RemoteProperties.Remotepath)
            End If
            myitem.SubItems.Add("-")
        Else
            myitem.SubItems.Add("-")
            myitem.SubItems.Add("-")
            myitem.SubItems.Add(Task.ActionSettings.TMLogPath)
        End If

        myitem.SubItems.Add(Task.LastRunTime.ToString)
        myitem.SubItems.Add(Task.NextRunTime.ToString)
        If Task.TaskSettings.Enabled = False Then
            myitem.ForeColor = System.Drawing.Color.DarkGray
            ' Disabled tasks get image 21 and gray text; enabled ones get image 2 and the list's
            ' own colour.
            myitem.ImageIndex = 21
        Else
            myitem.ForeColor = LVScheduler.ForeColor
            myitem.ImageIndex = 2
        End If

        LVScheduler.Items.Add(myitem)
        If LVScheduler.Items.Count > 0 Then
            TBBStartAll.Enabled = True
            MIExportSch.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Index is the zero-based row in LVScheduler. The row must already have the eight columns that
    ''' AddItemToListview creates.
    ''' </summary>
    Private Sub UpdateListItem(ByVal Index As Integer, ByVal Obj As CTasksettings)
        Dim myitem As ListViewItem = LVScheduler.Items(Index)
        myitem.Text = Obj.TaskSettings.Site
        Dim mtype As String = Nothing
        If Obj.ActionSettings.UseTMLog = False Then
            Select Case Obj.ActionSettings.ActionType.ToString
                Case "0" : mtype = "Download"
                Case "1" : mtype = "Download using snapshot"
                Case "2" : mtype = "Upload"
            End Select
        Else
            mtype = "Upload using Log"
        End If
        If Obj.ActionSettings.UseTMLog = False Then
            If Obj.ActionSettings.RemotePathProperties.Length > 1 Then
                myitem.SubItems(1).Text = "Multiple"
            ElseIf Obj.ActionSettings.RemotePathProperties(0).RemoteProperties.choose = 2 Then
                myitem.SubItems(1).Text = Obj.ActionSettings.RemotePathProperties(0).RemoteProperties.foldername
            ElseIf Obj.ActionSettings.RemotePathProperties(0).RemoteProperties.choose = 1 Then
                myitem.SubItems(1).Text = Obj.ActionSettings.RemotePathProperties(0).RemoteProperties.levelofrootfolder
            Else
                myitem.SubItems(1).Text = ""
            End If
        Else
            myitem.SubItems(1).Text = "-"
        End If

        myitem.SubItems(2).Text = (mtype)
        If Obj.ActionSettings.UseTMLog = False Then
            myitem.SubItems(3).Text = (Obj.ActionSettings.LocalName)
            If Obj.ActionSettings.RemotePathProperties.Length > 1 Then
                myitem.SubItems(4).Text = ("Multiple")
            ElseIf Obj.ActionSettings.RemotePathProperties.Length = 1 Then
                myitem.SubItems(4).Text = Obj.ActionSettings.RemotePathProperties(0).RemoteProperties.Remotepath
            End If
            myitem.SubItems(5).Text = ("-")
        Else
            myitem.SubItems(3).Text = "-"
            myitem.SubItems(4).Text = "-"
            myitem.SubItems(5).Text = Obj.ActionSettings.TMLogPath
        End If

        myitem.SubItems(6).Text = (Obj.LastRunTime.ToString)
        myitem.SubItems(7).Text = (Obj.NextRunTime.ToString)
        If Obj.TaskSettings.Enabled = False Then
            myitem.ForeColor = System.Drawing.Color.DarkGray
            myitem.ImageIndex = 21
        Else
            myitem.ForeColor = LVScheduler.ForeColor
            myitem.ImageIndex = 2
        End If

    End Sub
    ''' <summary>
    ''' A fresh CTasksettings fills the dialog with its defaults, and Cancel drops it with nothing
    ''' stored. On OK the task gets its next run time and is appended to m_TaskCollection and
    ''' LVScheduler together, keeping row and item positions matched; then the schedule is saved.
    ''' </summary>
    Private Sub AddNewTask()
        Dim mobj As New CTasksettings
        Dim mDlg As New FrmTaskSettings
        mDlg.Text &= " [New Task]"
        GetValueToDialog(mobj, mDlg)
        If mDlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        GetValueFromDialog(mobj, mDlg)
        mobj.NextRunTime = CalculateNextRuntime(mobj)
        m_TaskCollection.Add(mobj)
        AddItemToListview(mobj)
        If mobj.TaskSettings.Enabled Then
            TBBDisableAll.Enabled = True
        Else
            TBBEnableAll.Enabled = True
        End If
        SaveToFile(Nothing)
    End Sub


    Private Sub EditTask(ByVal Index As Integer)
        ' The list row is zero-based and the Collection is one-based, so row 2 is Item(3).
        Dim mObj As CTasksettings = m_TaskCollection.Item(Index + 1)
        Dim mDlg As New FrmTaskSettings
        GetValueToDialog(mObj, mDlg)
        mDlg.Text &= " [Edit Task]"
        If mDlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        GetValueFromDialog(mObj, mDlg)
        ' An edited task shows no last run until it runs again, and its next run is recalculated
        ' from the new settings.
        mObj.LastRunTime = ""
        mObj.NextRunTime = CalculateNextRuntime(mObj)
        If mObj.TaskSettings.Enabled Then
            TBBDisableAll.Enabled = True
        Else
            TBBEnableAll.Enabled = True
        End If
        UpdateListItem(Index, mObj)
        SaveToFile(Nothing)
    End Sub

    ''' <summary>
    ''' Copies the dialog's controls into the task: site and flags, the action, one CRemotePath per
    ''' row of Lstremotes, and the schedule. The schedule is taken from the dialog for actions other
    ''' than 3 and fixed for action 3.
    ''' </summary>
    Private Sub GetValueFromDialog(ByRef Obj As CTasksettings, ByRef Dlg As FrmTaskSettings)
        With Obj
            '===============================================================================
            .TaskSettings.Site = Dlg.TxtSite.Text
            .TaskSettings.Enabled = Dlg.CBEnable.Checked
            .TaskSettings.Delete = Dlg.CBDelete.Checked
            '================================================================================
            With Obj
                .ActionSettings.ActionType = Dlg.CMBAction.SelectedIndex
                .ActionSettings.IsLocalFolder = Dlg.CBIsLocalFolder.Checked
                .ActionSettings.LocalName = Dlg.TxtLocal.Text
                ' Action index 3 is the log upload; both UseTMLog and the ActionType = 3 test
                ' below follow it.
                .ActionSettings.UseTMLog = (Dlg.CMBAction.SelectedIndex = 3)
                .ActionSettings.TMLogPath = Dlg.TxtTMLogPath.Text
                '===========================================================================================================================
                .ActionSettings.RemotePathCount = Dlg.Lstremotes.Items.Count
                ' The array is sized to the row count, so a list with no rows gives an empty
                ' array.
                ReDim .ActionSettings.RemotePathProperties(.ActionSettings.RemotePathCount - 1)
                Dim lvc As ListViewItem
                For rr As Integer = 0 To .ActionSettings.RemotePathCount - 1
                    .ActionSettings.RemotePathProperties(rr) = New CRemotePath
                    lvc = Dlg.Lstremotes.Items(rr)
                    .ActionSettings.RemotePathProperties(rr).RemoteProperties.Remotepath = (lvc.SubItems(0).Text)
                    ' A remote path ending in "/" is treated as a folder.
                    If .ActionSettings.RemotePathProperties(rr).RemoteProperties.Remotepath.EndsWith("/") Then
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Remoteisfolder = True
                    Else
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Remoteisfolder = False
                    End If

                    If Not Trim(lvc.SubItems(1).Text).Length = 0 Then
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Filecreatedtime = True
                        ' Column 1 holds "<number> <unit>": "30 Minutes" gives Time "30" and
                        ' Timeunit 0, and "2 Hours" gives Timeunit 1. Any other unit leaves
                        ' Timeunit as the new CRemotePath had it. Non-blank text with no space
                        ' makes IndexOf return -1, and Substring then throws.
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Time = Trim(lvc.SubItems(1).Text.Substring(0, lvc.SubItems(1).Text.IndexOf(" ")))
                        If Trim(lvc.SubItems(1).Text.Substring(lvc.SubItems(1).Text.IndexOf(" ") + 1)) = "Minutes" Then
                            .ActionSettings.RemotePathProperties(rr).RemoteProperties.Timeunit = 0
                        ElseIf Trim(lvc.SubItems(1).Text.Substring(lvc.SubItems(1).Text.IndexOf(" ") + 1)) = "Hours" Then
                            .ActionSettings.RemotePathProperties(rr).RemoteProperties.Timeunit = 1
                        End If
                    Else
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Filecreatedtime = False
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Time = 0
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.Timeunit = 0
                    End If
                    ' Column 2 sets choose: a number is a root-folder level (1), blank means none
                    ' (0), and other text is a folder name (2). The field that choose does not use
                    ' is reset.
                    If IsNumeric(lvc.SubItems(2).Text) Then
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.choose = 1
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.levelofrootfolder = lvc.SubItems(2).Text
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.foldername = ""
                    ElseIf lvc.SubItems(2).Text = "" Then
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.choose = 0
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.levelofrootfolder = 0
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.foldername = ""
                    Else
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.choose = 2
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.levelofrootfolder = 0
                        .ActionSettings.RemotePathProperties(rr).RemoteProperties.foldername = lvc.SubItems(2).Text
                    End If
                    .ActionSettings.RemotePathProperties(rr).RemoteProperties.LocalTime = lvc.SubItems(3).Text
                    .ActionSettings.RemotePathProperties(rr).RemoteProperties.ServerTime = lvc.SubItems(4).Text
                    .ActionSettings.RemotePathProperties(rr).RemoteProperties.Interval = lvc.SubItems(5).Text

                Next rr
            End With 'Remote
        End With
        With Obj
            If Not Obj.ActionSettings.ActionType = 3 Then
                .ScheduleSettings.ScheduleType = Dlg.CMBSchedule.SelectedIndex
                ' The date comes from DTPStartDate and the time of day from DTPStartAt, joined
                ' using VB's named formats in the current culture.
                .ScheduleSettings.StartDate = Format(Dlg.DTPStartDate.Value, "Short Date") & " " & Format(Dlg.DTPStartAt.Value, "Medium Time")
                With Obj
                    .AdvancedProperties.EndDate = Dlg.AdvancedSettings.DTPEndDate.Value
                    .AdvancedProperties.IsEndDateSpecified = Dlg.AdvancedSettings.CBEndDate.Checked
                    .AdvancedProperties.IsRepeatEnabled = Dlg.AdvancedSettings.CBRepeat.Checked
                    ' UntilTime combines the start date with DTPUntilTime's time of day and is
                    ' parsed back in the current culture.
                    .AdvancedProperties.UntilTime = Date.Parse(Dlg.DTPStartDate.Value.ToString("d MMMM yyyy ") & Dlg.AdvancedSettings.DTPUntilTime.Value.ToString("HH:mm:ss"))
                    .AdvancedProperties.RepeatFrequency = Convert.ToInt32(Dlg.AdvancedSettings.NUDEvery.Value)
                    .AdvancedProperties.RepeatType = Dlg.AdvancedSettings.CMBIntervals.SelectedIndex
                End With
                Select Case .ScheduleSettings.ScheduleType
                    ' Type 0 reads no frequency. Type 1 reads nudDaily, type 2 reads NUDWeekly
                    ' plus the weekday boxes, and type 3 reads NUDMonthly plus the month settings.
                    Case 0
                    Case 1
                        .ScheduleSettings.Frequency = Convert.ToInt32(Dlg.nudDaily.Value)
                    Case 2
                        .ScheduleSettings.Frequency = Convert.ToInt32(Dlg.NUDWeekly.Value)
                        With Obj
                            .WeeklyProperties.Monday = Dlg.CBMonday.Checked
                            .WeeklyProperties.TuesDay = Dlg.CBTuesday.Checked
                            .WeeklyProperties.Wednesday = Dlg.CBWednesday.Checked
                            .WeeklyProperties.Thursday = Dlg.CBThursday.Checked
                            .WeeklyProperties.Friday = Dlg.CBFriday.Checked
                            .WeeklyProperties.Saturday = Dlg.CBSaturday.Checked
                            .WeeklyProperties.Sunday = Dlg.CBSunday.Checked
                        End With
                    Case 3
                        .ScheduleSettings.Frequency = Convert.ToInt32(Dlg.NUDMonthly.Value)
                        With Obj
                            ' Type is 0 when RBDayOfMonth is checked, else 1. The day-of-month and
                            ' weekday fields are both stored, whichever option is chosen.
                            .MonthlyProperties.Type = IIf(Dlg.RBDayOfMonth.Checked, 0, 1)
                            .MonthlyProperties.DayOfMonth = Convert.ToInt32(Dlg.NUDDayOfMonth.Value)
                            .MonthlyProperties.WeekDay = Dlg.CMBWeek.SelectedIndex
                            .MonthlyProperties.WeekNumber = Dlg.CMBWeekNumber.SelectedIndex
                            .MonthlyProperties.January = Dlg.MonthsSettings.CBJanuary.Checked
                            .MonthlyProperties.February = Dlg.MonthsSettings.CBFebruary.Checked
                            .MonthlyProperties.March = Dlg.MonthsSettings.CBMarch.Checked
                            .MonthlyProperties.April = Dlg.MonthsSettings.CBApril.Checked
                            .MonthlyProperties.May = Dlg.MonthsSettings.CBMay.Checked
                            .MonthlyProperties.June = Dlg.MonthsSettings.CBJune.Checked
                            .MonthlyProperties.July = Dlg.MonthsSettings.CBJuly.Checked
                            .MonthlyProperties.August = Dlg.MonthsSettings.CBAugust.Checked
                            .MonthlyProperties.September = Dlg.MonthsSettings.CBSeptember.Checked
                            .MonthlyProperties.October = Dlg.MonthsSettings.CBOctober.Checked
                            .MonthlyProperties.November = Dlg.MonthsSettings.CBNovember.Checked
                            .MonthlyProperties.december = Dlg.MonthsSettings.CBDecember.Checked
                        End With
                End Select
            Else
                ' A log upload always runs on schedule type 1 with frequency 1, starting now and
                ' repeating every 1 unit of RepeatType 1, with no end date.
                .ScheduleSettings.ScheduleType = 1
                .ScheduleSettings.StartDate = Now
                '========================================================================================================
                With Obj
                    .AdvancedProperties.EndDate = Dlg.AdvancedSettings.DTPEndDate.Value
                    .AdvancedProperties.IsEndDateSpecified = False
                    .AdvancedProperties.IsRepeatEnabled = True
                    .AdvancedProperties.RepeatFrequency = 1
                    .AdvancedProperties.RepeatType = 1 'minute
                    ' 1439 minutes is 23 h 59 min, so a start at 08:00 repeats until 07:59 the
                    ' next day.
                    .AdvancedProperties.UntilTime = DateAdd(DateInterval.Minute, 1439, Obj.ScheduleSettings.StartDate)
                End With
                .ScheduleSettings.Frequency = 1
            End If
        End With

    End Sub

End Class
