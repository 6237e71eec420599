Option Strict Off
Option Explicit On

Imports Rebar
Imports System.Runtime.InteropServices.Marshal

Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Queue row types: each value is the row's ImageIndex, which CFtpThread.ProcessItem dispatches on.
    ''' UPLOAD(FILE) are the task dialog's uploads and SNAPSHOTDOWNLOAD its "Download new using snapshot".
    ''' </summary>
    Private Enum TransferType
        DOWNLOAD = 0
        UPLOAD = 1
        DOWNLOADFILE = 2
        UPLOADFILE = 3
        SNAPSHOTDOWNLOAD = 12
    End Enum

    ''' <summary>
    ''' Queues a row unless the same row is already queued; a queued row leaves the failures list.
    ''' Column 3 holds the size, or the interval for a snapshot download.
    ''' </summary>
    Private Function AddListItem(ByVal Site As String, ByVal LocalPath As String, ByVal RemotePath As String, ByVal TimeOrSize As String, ByVal Type As Integer, ByVal Tag As String, ByVal Interval As Long, ByVal IsManual As Boolean) As Boolean
        Dim Item As New ListViewItem(Site)
        Item.SubItems.Add(LocalPath)
        Item.SubItems.Add(RemotePath)
        Item.SubItems.Add(CStr(IIf(Type = TransferType.SNAPSHOTDOWNLOAD, Interval, TimeOrSize)))
        Item.SubItems.Add("0")
        Item.SubItems.Add(CStr(IsManual))
        Item.ImageIndex = Type
        Item.Tag = Tag
        If m_LvFindItem.FindItem(Item, LVQueue) Then Return False
        m_LvFindItem.RemoveItem(Item, LvFailures)
        LVQueue.Items.Add(Item)
        Return True
    End Function

    ''' <summary>
    ''' Remote folder form: "/" separators, a leading and a trailing "/".
    ''' </summary>
    Private Sub CheckFolderFormat(ByRef Path As String)
        Path = Path.Replace("\", "/")
        If Not Path.StartsWith("/") Then Path = "/" & Path
        If Not Path.EndsWith("/") Then Path = Path & "/"
    End Sub

    ''' <summary>
    ''' Removes a finished schedule; the task collection is 1-based.
    ''' </summary>
    Private Sub DeleteItem(ByVal Item As ListViewItem)
        m_TaskCollection.Remove(Item.Index + 1)
        LVScheduler.Items.Remove(Item)
        SaveToFile(Nothing)
        TBBStartAll.Enabled = LVScheduler.Items.Count > 0
        MIExportSch.Enabled = TBBStartAll.Enabled
    End Sub

    ''' <summary>
    ''' Runs on m_FailuresThread: mails the failures list to the administrator when that is set.
    ''' </summary>
    Private Sub CheckAndSendMail()
        If CAdministratorSettings.NotifyFailures <> 1 Then Exit Sub
        Dim Body As String = CStr(Me.Invoke(New Func(Of String)(Function()
            Dim Report As String = ""
            For Each Item As ListViewItem In LvFailures.Items
                Report &= Item.Text & " | " & Item.SubItems(1).Text & " | " & Item.SubItems(2).Text & vbCrLf
            Next
            Return Report
        End Function)))
        If Body <> "" Then
            Dim Mail As New CMail
            Mail.SendMail(CAdministratorSettings.EmailId, CAdministratorSettings.EmailId, "MELDEMEX failed transfers", Body, CAdministratorSettings.SmtpServer)
        End If
    End Sub

    Private Sub InitSchedule()
        m_ScheduleThread = New Threading.Thread(AddressOf StartSchedule)
        m_ScheduleThread.IsBackground = True
        m_ScheduleThread.Start()
        m_QueueThread = New Threading.Thread(AddressOf ProcessQueue)
        m_QueueThread.IsBackground = True
        m_QueueThread.Start()
    End Sub

    ''' <summary>
    ''' m_QueueThread: hands queued rows to idle workers, at most UDThreads of them, unless the queue is
    ''' paused (TBBIdle). A worker that finishes wakes nobody, so the sleep is also bounded.
    ''' </summary>
    Private Sub ProcessQueue()
        While True
            ' Each round refreshes the counters too: workers that went idle, their speeds.
            Try
                BeginInvoke(New MethodInvoker(AddressOf UpdateStatus))
            Catch ex As InvalidOperationException
            End Try
            If Not TBBIdle.Pushed Then
                For i As Integer = 0 To CInt(UDThreads.Value) - 1
                    If LVQueue.Items.Count > 0 And m_FtpThreads(i).State = CFtpThread.StateConstants.IDLE Then m_FtpThreads(i).CheckForFiles()
                Next
            End If
            m_QueueWake.WaitOne(1000)
        End While
    End Sub

    ' Set by WakeUpQueueThread. An event, not Thread.Interrupt, which would throw wherever the queue thread
    ' waits next (an Invoke, a lock) and end the program.
    Private m_QueueWake As New Threading.AutoResetEvent(False)

    Public Sub WakeUpQueueThread()
        m_QueueWake.Set()
    End Sub

    ''' <summary>
    ''' Refreshes the counters of the status bar, the tray menu and the threads panel. UI thread only.
    ''' </summary>
    Public Sub UpdateStatus()
        Dim Running As Integer = 0
        Dim Speed As Double = 0
        For i As Integer = 0 To m_MaxThreads - 1
            If m_FtpThreads(i).State = CFtpThread.StateConstants.BUSY Then
                Running += 1
                Speed += m_FtpThreads(i).TranferSpeed
            End If
        Next
        SBPQueue.Text = "Queue: " & LVQueue.Items.Count
        SBPFailures.Text = "Failures: " & LvFailures.Items.Count
        SBPDownloads.Text = "Downloads: " & LVDownloads.Items.Count
        SBPUploads.Text = "Uploads: " & LvUploads.Items.Count
        MIPendingPopUp.Text = "Queue:" & LVQueue.Items.Count
        MIFailuresPopUp.Text = "Failures:" & LvFailures.Items.Count
        MIDownloadsPopUp.Text = "Downloads:" & LVDownloads.Items.Count
        MIUploadsPopUp.Text = "Uploads:" & LvUploads.Items.Count
        MIRunningPopUp.Text = "Running:" & Running
        LblThreadsStatus.Text = Running & " Threads running, total transfer speed is " & Format(Speed, "0.##") & " kb/s"
    End Sub
End Class
