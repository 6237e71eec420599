' A ListView that browses a remote FTP site for the scheduler form, holding one FTP session and
' running each remote command on a single background worker kept in m_Thread. Most public commands
' first reconnect synchronously through ProcessCD when the link has dropped, then, if m_State is
' IDLE, abort the old worker and start a Process* method that sets IDLE again and falls into
' IdleProc, which counts up to the connection timeout and then disconnects. Session events arrive
' off the UI thread and are marshalled with Invoke to the parent's log box, the status panel, the
' transfer queue and this list. Downloads, recursive deletes and snapshots are only added as rows
' to the parent's queue list, not run here. Initilize must be called once before any other member,
' because it creates the session, the menus and the panel's window.
Option Explicit On

Imports CFtpLibrary2
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms

Partial Public Class CFtpListView
    Inherits ListView

#Region " Declarations "
    ''' <summary>
    ''' BUSY while a worker runs a command; IDLE otherwise, including the time a worker sits in
    ''' IdleProc, so a new command aborts that idle worker before starting its own.
    ''' </summary>
    Public Enum StateConstants
        BUSY = 0
        IDLE = 1
    End Enum

    ''' <summary>
    ''' Raised with "Connected" or "DisConnected" and a bookmark; apart from the call in Initilize
    ''' it is raised on worker threads, so handlers run there.
    ''' </summary>
    Public Event Switch(ByVal e As String, ByVal Host As String)
    Friend WithEvents MIRemoteSnapShot As CMenu
    Friend WithEvents MIRemoteDelete As CMenu
    Friend WithEvents MIRemoteDownload As CMenu
    Friend WithEvents MIRemoteSep2 As CMenu
    Friend WithEvents MIRemoteRefreshDirectory As CMenu
    Friend WithEvents MIRemoteSep3 As CMenu
    ''' <summary>
    ''' The only session; its StateChanged, ErrorOccured, ResponseReceived, CommandSent,
    ''' AddFileToQueue and ListingComplete events are handled below, and each handler reaches the UI
    ''' only through Invoke.
    ''' </summary>
    Private WithEvents m_FtpSession As CFtpLibrary2.FtpClient.CFtpMainThread
    ''' <summary>
    ''' Host form cast from the Parent given to Initilize; its log box, queue list, path combo and
    ''' menu items are updated from this class.
    ''' </summary>
    Private m_Parent As FrmScheduler
    Private m_ILFiles As ImageList
    Private m_ILScheduler As ImageList
    Private m_ILMenuImages As ImageList
    ''' <summary>
    ''' Used by AddItemToLv to skip rows already in the queue and to drop a matching row from the
    ''' failures list.
    ''' </summary>
    Private m_LvFindItem As New CListviewFindItem
    Private m_Panel As CFtpPanel
    ''' <summary>
    ''' Bookmark of the site being connected; passed to the CFtpDetails constructor and written as
    ''' the Text of every queue row built here.
    ''' </summary>
    Private m_BookMark As String
    ''' <summary>
    ''' Target of ProcessCD and ProcessMKD; ChangeDirectory appends the requested name to it.
    ''' </summary>
    Private m_NewDirectory As String
    Private m_LocalPath As String
    Private m_OldName As String
    Private m_NewName As String
    ''' <summary>
    ''' Destination folder for ProcessMOVE; ProcessMOVE and ProcessCHMOD set it back to "" when they
    ''' finish.
    ''' </summary>
    Private m_RemotePath As String
    ''' <summary>
    ''' Counts the rounds in Connect that rebuilt the connection details; ErrorOccured and Connect
    ''' compare it with m_TotalLoginRetries.
    ''' </summary>
    Private m_ConnectionRetry As Integer
    ''' <summary>
    ''' Ceiling for m_FailureRetry; once the count reaches it, Connect leaves its retry loop and
    ''' gives up.
    ''' </summary>
    Private m_MaxAttempts As Integer
    ''' <summary>
    ''' The single worker thread; each new command aborts it if it is running or sleeping, which is
    ''' how the idle loop is interrupted.
    ''' </summary>
    Private m_Thread As Thread
    Private m_ConnectedThread As Thread
    ''' <summary>
    ''' Set True only by the LoggedIn state and False by the Disconnected state and AbortConnection;
    ''' commands use it to decide whether to reconnect first.
    ''' </summary>
    Private m_isConnected As Boolean
    Friend WithEvents CMIThrd As MenuItem
    ''' <summary>
    ''' Number of seconds IdleProc keeps the session open; also copied to the session's own timeout.
    ''' </summary>
    Private m_ConTimeOut As Integer
    ''' <summary>
    ''' Seconds to wait between login attempts; Connect multiplies it by 1000 for Thread.Sleep.
    ''' </summary>
    Private m_DelayLoginRetry As Integer
    Private m_TotalLoginRetries As Integer
    Private CMThrd As ContextMenu
    Friend WithEvents MIRemoteSep1 As CMenu
    Friend WithEvents MIRemoteDownloadNew As CMenu
    Friend WithEvents MIRemoteRecursiveDelete As CMenu
    Friend WithEvents MIRemoteCreateDirectory As CMenu
    Friend WithEvents MIFileAttributes As CMenu
    Friend WithEvents MIRemoteRename As CMenu
    Friend WithEvents MIRemoteSchedule As CMenu
    Friend WithEvents MIRemoteCopyPath As CMenu
    Friend WithEvents MIRemoteMoveToParentFolder As CMenu
    Private CMListView As ContextMenu
    ''' <summary>
    ''' Error count kept by ErrorOccured; its value modulo 3 picks the panel's progress colour, and
    ''' reaching m_MaxAttempts ends the connect loop.
    ''' </summary>
    Private m_FailureRetry As Integer
    Private m_State As StateConstants
    ''' <summary>
    ''' Lower-cased folder paths, each stored under itself as key, whose cached listing is out of
    ''' date; ListingComplete fetches such a folder again from the server.
    ''' </summary>
    Private m_RefreshNeededDirectoriesCollection As Collection
    ''' <summary>
    ''' Set when Connect is asked for while busy or connected; the worker then runs AbortConnection
    ''' before connecting.
    ''' </summary>
    Private m_Abort As Boolean
    ''' <summary>
    ''' Passed to the session's Connect and, while True, makes the private Connect fall into
    ''' IdleProc. It is False after a failed connect or an abort with known paths, so a reconnect
    ''' made inside ProcessCD returns to its caller instead of idling.
    ''' </summary>
    Private First As Boolean = True
    ''' <summary>
    ''' Reset to True by AbortConnection and whenever IdleProc disconnects the session.
    ''' </summary>
    Private CallIdle As Boolean = True
    ''' <summary>
    ''' When not empty, ProcessCD changes to this path with the second argument False instead of
    ''' using m_NewDirectory; callers fill it from the path combo around a reconnect and clear it
    ''' afterwards.
    ''' </summary>
    Private m_directory As String = ""
    ''' <summary>
    ''' Bookmark of the last site that connected, or the first one requested; used to reconnect
    ''' after a drop and restored into m_BookMark when a connect fails.
    ''' </summary>
    Private Previous_Bookmark As String = ""
    Private m_SelectedPath As String
    ''' <summary>
    ''' Entries of the form "mode|path" built by ChangeAttributes and drained by ProcessCHMOD;
    ''' created on first use.
    ''' </summary>
    Private M_AttrCollection As Collection
#End Region

#Region " Properties "
    Public Property MaxAttempts() As Integer
        Get
            Return m_MaxAttempts
        End Get
        Set(ByVal Value As Integer)
            m_MaxAttempts = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the StateConstants value boxed as Object.
    ''' </summary>
    Public ReadOnly Property State() As Object
        Get
            Return m_State
        End Get
    End Property

    Public Property ConnectionTimeOut() As Integer
        Get
            Return m_ConTimeOut
        End Get
        Set(ByVal Value As Integer)
            m_ConTimeOut = Value
        End Set
    End Property

    Public ReadOnly Property SelectedPath() As String
        Get
            Return m_SelectedPath
        End Get
    End Property

    Public Property TotalLoginRetries() As Integer
        Get
            Return m_TotalLoginRetries
        End Get
        Set(ByVal Value As Integer)
            m_TotalLoginRetries = Value
        End Set
    End Property

    Public Property LoginRetryDelay() As Integer
        Get
            Return m_DelayLoginRetry
        End Get
        Set(ByVal Value As Integer)
            m_DelayLoginRetry = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rows start sorted by column 0 ascending; the stale-folder set exists from construction so
    ''' ListingComplete can use it before any command.
    ''' </summary>
    Sub New()
        MyBase.New()
        ListViewItemSorter = New CFtpLvSortOrder(0, SortOrder.Ascending, CFtpLvSortOrder.SortType.SortGeneral)
        m_RefreshNeededDirectoriesCollection = New Collection
        m_isConnected = False
    End Sub

    ''' <summary>
    ''' Parent must be a FrmScheduler and ThreadPnl a CFtpPanel, otherwise the CType calls throw
    ''' InvalidCastException. The session is created before UpdateTimeoutValues, which writes to it,
    ''' and the panel is stored before CreateMenuItems, which gives it a context menu.
    ''' </summary>
    Sub Initilize(ByVal ilFiles As ImageList, ByVal IlPanel As ImageList, ByVal ILMenuImages As ImageList, ByVal Parent As Form, ByVal ThreadPnl As Panel)
        m_Parent = CType(Parent, FrmScheduler)
        m_ILFiles = ilFiles
        m_ILScheduler = IlPanel
        m_ILMenuImages = ILMenuImages
        m_State = StateConstants.IDLE
        m_FtpSession = New CFtpLibrary2.FtpClient.CFtpMainThread
        m_Panel = CType(ThreadPnl, CFtpPanel)
        ' The panel stays hidden until a connect: its window is made here, on the UI thread, so that the
        ' workers' Invoke calls run there (Mono would make it on the first worker, which is later aborted).
        Dim PanelWindow As IntPtr = m_Panel.Handle
        UpdateTimeoutValues()
        CreateMenuItems()
        ' Announces the disconnected state with an empty host before any connect.
        RaiseEvent Switch("DisConnected", "")
        Me.LargeImageList = m_ILFiles
        Me.SmallImageList = m_ILFiles
    End Sub

    ''' <summary>
    ''' Builds the owner-drawn context menus. MICMListView_Click tells the items apart only by their
    ''' Text, so every item text here must stay distinct; items without an icon get ImageIndex -1
    ''' and no ImageList.
    ''' </summary>
    Private Sub CreateMenuItems()
        ' A plain MenuItem for the status panel's menu, handled by CMIThrd_Click.
        CMIThrd = New MenuItem("Cancel thread")

        MIRemoteSchedule = New CMenu
        MIRemoteSchedule.ImageIndex = -1
        MIRemoteSchedule.ImageList = Nothing
        MIRemoteSchedule.Index = -1
        MIRemoteSchedule.MergeOrder = 9
        MIRemoteSchedule.MergeType = MenuMerge.Replace
        MIRemoteSchedule.OwnerDraw = True
        MIRemoteSchedule.Text = "&Schedule"

        MIRemoteCopyPath = New CMenu
        MIRemoteCopyPath.ImageIndex = -1
        MIRemoteCopyPath.ImageList = Nothing
        MIRemoteCopyPath.Index = -1
        MIRemoteCopyPath.MergeOrder = 9
        MIRemoteCopyPath.MergeType = MenuMerge.Replace
        MIRemoteCopyPath.OwnerDraw = True
        MIRemoteCopyPath.Text = "&Copy Path"

        MIRemoteDelete = New CMenu
        MIRemoteDelete.Enabled = True
        MIRemoteDelete.ImageIndex = 8
        MIRemoteDelete.ImageList = m_ILMenuImages
        MIRemoteDelete.Index = -1
        MIRemoteDelete.MergeOrder = 2
        MIRemoteDelete.MergeType = MenuMerge.Replace
        MIRemoteDelete.OwnerDraw = True
        MIRemoteDelete.ShowShortcut = False
        MIRemoteDelete.Text = "D&elete selected item(s)"

        MIRemoteDownload = New CMenu
        MIRemoteDownload.Enabled = True
        MIRemoteDownload.ImageIndex = 7
        MIRemoteDownload.ImageList = m_ILMenuImages
        MIRemoteDownload.Index = -1
        MIRemoteDownload.MergeType = MenuMerge.Replace
        MIRemoteDownload.OwnerDraw = True
        MIRemoteDownload.Text = "&Download selected item(s)"

        MIRemoteSep1 = New CMenu
        MIRemoteSep1.ImageIndex = -1
        MIRemoteSep1.ImageList = Nothing
        MIRemoteSep1.Index = -1
        MIRemoteSep1.MergeOrder = 1
        MIRemoteSep1.MergeType = MenuMerge.Replace
        MIRemoteSep1.OwnerDraw = True
        MIRemoteSep1.Text = "-"

        MIRemoteCreateDirectory = New CMenu
        MIRemoteCreateDirectory.Enabled = True
        MIRemoteCreateDirectory.ImageIndex = 4
        MIRemoteCreateDirectory.ImageList = m_ILMenuImages
        MIRemoteCreateDirectory.Index = -1
        MIRemoteCreateDirectory.MergeOrder = 3
        MIRemoteCreateDirectory.MergeType = MenuMerge.Replace
        MIRemoteCreateDirectory.OwnerDraw = True
        MIRemoteCreateDirectory.Text = "&Create directory"

        MIRemoteRename = New CMenu
        MIRemoteRename.Enabled = True
        MIRemoteRename.ImageIndex = -1
        MIRemoteRename.ImageList = Nothing
        MIRemoteRename.Index = -1
        MIRemoteRename.MergeOrder = 4
        MIRemoteRename.MergeType = MenuMerge.Replace
        MIRemoteRename.OwnerDraw = True
        MIRemoteRename.Text = "&Rename File/Directory"

        MIRemoteRefreshDirectory = New CMenu
        MIRemoteRefreshDirectory.Enabled = True
        MIRemoteRefreshDirectory.ImageIndex = 5
        MIRemoteRefreshDirectory.ImageList = m_ILMenuImages
        MIRemoteRefreshDirectory.Index = -1
        MIRemoteRefreshDirectory.MergeOrder = 6
        MIRemoteRefreshDirectory.MergeType = MenuMerge.Replace
        MIRemoteRefreshDirectory.OwnerDraw = True
        MIRemoteRefreshDirectory.Text = "Re&fresh directory"

        MIRemoteSnapShot = New CMenu
        MIRemoteSnapShot.Enabled = True
        MIRemoteSnapShot.ImageIndex = 13
        MIRemoteSnapShot.ImageList = m_ILMenuImages
        MIRemoteSnapShot.Index = -1
        MIRemoteSnapShot.MergeOrder = 6
        MIRemoteSnapShot.MergeType = MenuMerge.Replace
        MIRemoteSnapShot.OwnerDraw = True
        MIRemoteSnapShot.Text = "Get Snaps&hot"

        MIRemoteDownloadNew = New CMenu
        MIRemoteDownloadNew.Enabled = True
        MIRemoteDownloadNew.ImageIndex = 14
        MIRemoteDownloadNew.ImageList = m_ILMenuImages
        MIRemoteDownloadNew.Index = -1
        MIRemoteDownloadNew.MergeOrder = 6
        MIRemoteDownloadNew.MergeType = MenuMerge.Replace
        MIRemoteDownloadNew.OwnerDraw = True
        MIRemoteDownloadNew.Text = "Download new files using snapshot"

        MIRemoteSep2 = New CMenu
        MIRemoteSep2.ImageIndex = -1
        MIRemoteSep2.ImageList = Nothing
        MIRemoteSep2.Index = -1
        MIRemoteSep2.MergeOrder = 1
        MIRemoteSep2.MergeType = MenuMerge.Replace
        MIRemoteSep2.OwnerDraw = True
        MIRemoteSep2.Text = "-"

        MIRemoteSep3 = New CMenu
        MIRemoteSep3.ImageIndex = -1
        MIRemoteSep3.ImageList = Nothing
        MIRemoteSep3.Index = -1
        MIRemoteSep3.MergeOrder = 1
        MIRemoteSep3.MergeType = MenuMerge.Replace
        MIRemoteSep3.OwnerDraw = True
        MIRemoteSep3.Text = "-"

        MIRemoteMoveToParentFolder = New CMenu
        MIRemoteMoveToParentFolder.ImageIndex = -1
        MIRemoteMoveToParentFolder.ImageList = Nothing
        MIRemoteMoveToParentFolder.Index = -1
        MIRemoteMoveToParentFolder.MergeOrder = 1
        MIRemoteMoveToParentFolder.MergeType = MenuMerge.Replace
        MIRemoteMoveToParentFolder.OwnerDraw = True
        MIRemoteMoveToParentFolder.Text = "Move to parent directory"

        MIFileAttributes = New CMenu
        MIFileAttributes.ImageIndex = -1
        MIFileAttributes.ImageList = Nothing
        MIFileAttributes.Index = -1
        MIFileAttributes.MergeOrder = 1
        MIFileAttributes.MergeType = MenuMerge.Replace
        MIFileAttributes.OwnerDraw = True
        MIFileAttributes.Text = "File Attributes.."

        CMListView = New ContextMenu
        ' The order in this array is the order the items appear in the list's context menu.
        CMListView.MenuItems.AddRange(New MenuItem() {MIRemoteDownload, MIRemoteSep1, MIRemoteCreateDirectory, MIRemoteRename, MIRemoteDelete, MIRemoteMoveToParentFolder, MIRemoteRefreshDirectory, MIRemoteSep2, MIRemoteSchedule, MIRemoteCopyPath, MIRemoteSep3, MIRemoteSnapShot, MIRemoteDownloadNew, MIFileAttributes})
        Me.ContextMenu = CMListView

        CMThrd = New ContextMenu
        CMThrd.MenuItems.Add(CMIThrd)
        ' Needs m_Panel, which Initilize assigns before calling this method.
        m_Panel.ContextMenu = CMThrd
    End Sub

#Region " Remote Site Commands "
    ''' <summary>
    ''' Adds a trailing slash so callers can append a name directly, e.g. "/pub" becomes "/pub/";
    ''' returns "" while not connected.
    ''' </summary>
    Public Function GetCurrentDirectory() As String
        Dim Dir As String
        If m_isConnected Then
            Dir = m_FtpSession.CurrentDirectory
            If Not Dir.EndsWith("/") Then Dir += "/"
            Return Dir
        Else
            Return ""
        End If
    End Function

    Public Function GetBookMark() As String
        Return m_BookMark
    End Function

    ''' <summary>
    ''' Kills any live worker, then runs AbortConnection on a new background thread at highest
    ''' priority so the UI does not wait for the disconnect. m_Thread now points at that thread, so
    ''' a command issued while it runs will abort it.
    ''' </summary>
    Public Sub Abort()
        If m_Thread IsNot Nothing AndAlso m_Thread.IsAlive Then m_Thread.Abort()
        m_Thread = New Thread(AddressOf AbortConnection)
        m_Thread.IsBackground = True
        m_Thread.Priority = ThreadPriority.Highest
        m_Thread.Start()
    End Sub

    ''' <summary>
    ''' Reloads the three values from CConnectionSettings, replacing anything set earlier through
    ''' the properties, and pushes the timeout into the session.
    ''' </summary>
    Public Sub UpdateTimeoutValues()
        m_ConTimeOut = CConnectionSettings.ConnectionTimeOut
        m_DelayLoginRetry = CConnectionSettings.DelayLoginRetry
        m_TotalLoginRetries = CConnectionSettings.LoginAttempts
        m_FtpSession.ConnectionTimeOut = m_ConTimeOut
    End Sub

    ''' <summary>
    ''' Asks before replacing a live or busy connection; answering Yes sets m_Abort so the worker
    ''' disconnects first. The state becomes BUSY before the worker starts.
    ''' </summary>
    Public Sub Connect(ByVal Bookmark As String)
        If m_State = StateConstants.BUSY Or m_isConnected Then
            Dim Reply As MsgBoxResult = MsgBox("You are still connected to server,Disconnect?", MsgBoxStyle.YesNo, "Core ftp")
            If Reply = MsgBoxResult.No Then Exit Sub
            m_Abort = True
        End If
        m_State = StateConstants.BUSY
        ' Aborts the old worker only when it is running or sleeping, which covers the one-second
        ' sleeps of IdleProc.
        If m_Thread IsNot Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
        ' The first call stores the requested bookmark; later calls store the one being replaced.
        ' Example: connect to A, then to B: Previous_Bookmark is A, m_BookMark is B, and if B
        ' fails Connect puts A back into m_BookMark.
        If Previous_Bookmark = "" Then
            Previous_Bookmark = Bookmark
        Else
            Previous_Bookmark = m_BookMark
        End If
        m_BookMark = Bookmark
        First = True
        ' AddressOf picks the parameterless private Connect, the overload that matches
        ' ThreadStart.
        m_Thread = New Thread(AddressOf Connect)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub

    Public Sub Disconnect()
        Abort()
    End Sub

    ''' <summary>
    ''' While disconnected it first reconnects on the calling thread through ProcessCD, with
    ''' CallIdle False so that call returns, and changes back to the folder shown in the path combo;
    ''' only then, if idle and connected, it starts RefreshCurrentDirectory on the worker.
    ''' </summary>
    Public Sub RefreshList()
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        ' And evaluates both operands; the refresh runs only when the reconnect above left the
        ' session connected and idle.
        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If m_Thread IsNot Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_State = StateConstants.BUSY
            m_Thread = New Thread(AddressOf RefreshCurrentDirectory)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same reconnect-then-start pattern as RefreshList; the name is handed to ProcessMKD through
    ''' m_NewDirectory.
    ''' </summary>
    Public Sub CreateDirectory(ByVal name As String)
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_NewDirectory = name
            m_State = StateConstants.BUSY
            m_Thread = New Thread(AddressOf ProcessMKD)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Reads the ten-character permission text of column 3 of each selected row, merges them so
    ''' that flags that differ across rows show as indeterminate boxes, and after OK builds a
    ''' three-digit mode for every row and queues it for ProcessCHMOD.
    ''' </summary>
    Public Sub ChangeAttributes()

        Dim Dlg As New FrmFileAttr
        Dim lstitem As ListViewItem, CommonPerms() As Char
        If SelectedItems.Count > 0 Then
            ' Character 0 is the entry type and characters 1 to 9 are the rwx flags; the first row
            ' is the starting point of the merge.
            CommonPerms = SelectedItems(0).SubItems(3).Text.ToCharArray
            For Each lstitem In SelectedItems
                ' CompareBitwise writes into CommonPerms itself, since the array reference is
                ' shared, marking each position that differs with "ƒ".
                CompareBitwise(CommonPerms, lstitem.SubItems(3).Text.ToCharArray)
            Next

            Dlg.TxtAttr.Text = "000"
            Dlg.selectedcount = SelectedItems.Count

            Dim i As Integer
            ' Checkbox i shows flag character i + 1, so a ten-character string fills boxes 0 to 8.
            For i = 0 To CommonPerms.Length - 2
                With Dlg
                    Select Case CommonPerms(i + 1)

                        Case "r"c, "w"c, "x"c
                            Dlg.ChArray(CShort(i)).CheckState = CheckState.Checked

                        Case "-"c
                            Dlg.ChArray(CShort(i)).CheckState = CheckState.Unchecked

                        Case "ƒ"c
                            Dlg.ChArray(CShort(i)).CheckState = CheckState.Indeterminate
                    End Select

                    ' Only a multi-row selection allows the third, indeterminate state; a single
                    ' row is either on or off per flag.
                    If Dlg.selectedcount > 1 Then
                        Dlg.ChArray(CShort(i)).ThreeState = True
                    End If

                End With
            Next

            If Dlg.ShowDialog = DialogResult.OK Then
                Dim Mode As String, ItemPerms() As Char, chk As Boolean
                For Each lstitem In SelectedItems

                    Mode = ""
                    ItemPerms = lstitem.SubItems(3).Text.ToCharArray

                    ' Each group of three appends a "0" digit and then adds 4, 2 or 1 to the whole
                    ' string read as an integer, which raises only its last digit. For rwxr-x---:
                    ' "0" becomes 4, 6, 7; then "70" becomes 74, 75; then "750" stays, giving
                    ' "750".
                    For i = 0 To 8
                        chk = False

                        If i Mod 3 = 0 Then Mode = Mode + "0"
                        If Dlg.ChArray(CShort(i)).CheckState <> CheckState.Indeterminate Then
                            chk = Dlg.ChArray(CShort(i)).Checked
                        Else
                            ' An indeterminate box leaves the row's own flag as it was: any
                            ' character other than "-" counts as set.
                            chk = CType(IIf(ItemPerms(i + 1) <> "-", True, False), Boolean)
                        End If

                        If chk = True Then

                            Select Case i Mod 3

                                Case 0 'r
                                    Mode = CStr(CType(Mode, Integer) + 4)

                                Case 1 'w
                                    Mode = CStr(CType(Mode, Integer) + 2)
                                Case 2 'x
                                    Mode = CStr(CType(Mode, Integer) + 1)
                            End Select

                        End If
                    Next
                    If M_AttrCollection Is Nothing Then
                        M_AttrCollection = New Collection
                    End If
                    ' The Tag is the row's full remote path, set by ListingComplete, so
                    ' ProcessCHMOD can act on each entry without the list.
                    M_AttrCollection.Add(Mode + "|" + CStr(lstitem.Tag))
                Next

                ' The reconnect happens only after the dialog, so the modes are computed from the
                ' rows shown before it.
                If Not m_isConnected Then
                    CallIdle = False
                    m_directory = m_Parent.CmbRemote.Text
                    ProcessCD()
                    m_directory = ""
                End If

                If m_State = StateConstants.IDLE And m_isConnected Then
                    m_State = StateConstants.BUSY
                    If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
                    m_State = StateConstants.BUSY
                    m_Thread = New Thread(AddressOf ProcessCHMOD)
                    m_Thread.IsBackground = True
                    m_Thread.Start()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty selection is reported before any reconnect. The confirmation is asked only once the
    ''' state check passes; answering No puts the state back to IDLE after the old worker has
    ''' already been aborted.
    ''' </summary>
    Public Sub Delete()
        If SelectedItems.Count = 0 Then
            MessageBox.Show("No file(s) or directory(s) selected.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_State = StateConstants.BUSY
            If MsgBox("Are you sure you want to delete the selected items?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete") = MsgBoxResult.No Then
                m_State = StateConstants.IDLE
                Exit Sub
            Else
                m_Thread = New Thread(AddressOf ProcessDELE)
                m_Thread.IsBackground = True
                m_Thread.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the local target folder and starts ProcessDownloadSelected, which only adds rows to
    ''' the transfer queue.
    ''' </summary>
    Public Sub Download(ByVal localpath As String)
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_LocalPath = localpath
            m_State = StateConstants.BUSY
            m_Thread = New Thread(AddressOf ProcessDownloadSelected)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Turns each selected row into a queue row: Text is the bookmark, then local folder, full
    ''' remote path, size, "0" and "True", Tag "", image 0 for folders and 2 for files. It reads
    ''' SelectedItems from the worker thread and adds each row through LVQueue.Invoke.
    ''' </summary>
    Public Sub ProcessDownloadSelected()
        Dim LstItem As ListViewItem, ndx As Integer
        Dim RemotePath As String, SearchItem As ListViewItem, arg(0) As Object, Filesize As String
        Try


            For ndx = 0 To SelectedItems.Count - 1
                SearchItem = SelectedItems(ndx)
                LstItem = New ListViewItem(m_BookMark)
                Filesize = SearchItem.SubItems(1).Text
                RemotePath = m_FtpSession.CurrentDirectory
                If Not RemotePath.EndsWith("/") Then RemotePath = RemotePath + "/"
                RemotePath = RemotePath + SearchItem.Text
                LstItem.SubItems.Add(m_LocalPath)
                LstItem.SubItems.Add(RemotePath)
                LstItem.SubItems.Add(Filesize)
                LstItem.SubItems.Add("0")
                LstItem.SubItems.Add("True")
                ' Image 1 or 2 marks a folder in this list; OnDoubleClick treats the same two
                ' images as directories.
                If SearchItem.ImageIndex = 1 Or SearchItem.ImageIndex = 2 Then
                    LstItem.ImageIndex = 0
                Else
                    LstItem.ImageIndex = 2
                End If
                LstItem.Tag = ""
                arg(0) = LstItem
                Try
                    m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), arg)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        ' Whether or not queueing failed, the worker returns to IDLE and keeps the session in the
        ' idle loop.
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Only starts label editing on a single selected row; the server rename is sent from
    ''' OnAfterLabelEdit once the new text is accepted.
    ''' </summary>
    Public Sub Rename()
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If m_State = StateConstants.IDLE And m_isConnected Then
            If SelectedItems.Count = 1 Then
                SelectedItems.Item(0).BeginEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' When disconnected it runs the private Connect on the calling thread, blocking through any
    ''' retry sleeps, and seeds m_NewDirectory with the combo path, so the requested name is
    ''' appended to it: "/pub/" and ".." give "/pub/..". When connected the name is used as given.
    ''' </summary>
    Public Sub ChangeDirectory(ByVal directory As String)
        m_NewDirectory = ""
        If Not m_isConnected Then
            CallIdle = True
            m_NewDirectory = m_Parent.CmbRemote.Text
            m_BookMark = Previous_Bookmark
            Connect()
            m_directory = ""
        End If
        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_NewDirectory = m_NewDirectory + directory
            m_State = StateConstants.BUSY
            m_Thread = New Thread(AddressOf ProcessCD)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing while not connected, the default value of a String function that ends
    ''' without Return.
    ''' </summary>
    Public Function GetServerDescription() As String
        If m_isConnected Then
            Return m_FtpSession.ServerInformation
        End If
    End Function

    ''' <summary>
    ''' Returns False while not connected.
    ''' </summary>
    Public Function IsResumeSupported() As Boolean
        If m_isConnected Then
            Return m_FtpSession.IsResumeSupported
        End If
    End Function

    ''' <summary>
    ''' With no selection the current directory is copied as is; otherwise the first selected name
    ''' is appended after a "/", e.g. "/pub" and "a.txt" give "/pub/a.txt". Any exception, including
    ''' one from the clipboard, is ignored.
    ''' </summary>
    Public Sub CopyPath()
        Try
            Dim str As String
            If SelectedItems.Count = 0 Then
                str = m_FtpSession.CurrentDirectory
            Else
                str = m_FtpSession.CurrentDirectory
                If Not str.EndsWith("/") Then str += "/"
                str += SelectedItems(0).Text
            End If
            Clipboard.SetDataObject(str)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Records a folder only when it already appears in the path combo. The lower-cased path is
    ''' both item and key, so adding it a second time throws, the error is swallowed and one entry
    ''' remains.
    ''' </summary>
    Public Sub AddItemToRefreshCollection(ByVal path As String)
        Try
            If m_Parent.CmbRemote.Items.IndexOf(path) >= 0 Then
                m_RefreshNeededDirectoriesCollection.Add(path.ToLower, path.ToLower)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An existing snapshot file named after the bookmark in the startup folder is replaced only on
    ''' Yes, together with its .tmp, .cur and .mov companions; No leaves them and returns. The
    ''' snapshot itself is only queued by ProcessSnapShot.
    ''' </summary>
    Public Sub SnapShotSite()
        If IO.File.Exists(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns")) Then
            If MessageBox.Show("Snapshot for the site already exists" + vbNewLine + "Do you want to replace it?", "Information", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                IO.File.Delete(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns"))
                If IO.File.Exists(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns.tmp")) Then
                    IO.File.Delete(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns.tmp"))
                End If
                If IO.File.Exists(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns.cur")) Then
                    IO.File.Delete(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns.cur"))
                End If
                If IO.File.Exists(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns.mov")) Then
                    IO.File.Delete(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns.mov"))
                End If
            Else
                Exit Sub
            End If
        End If
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If

        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_State = StateConstants.BUSY
            m_Thread = New Thread(AddressOf ProcessSnapShot)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Refuses when no .sns file exists for the bookmark; otherwise queues a snapshot-based
    ''' download of the current directory into localPath.
    ''' </summary>
    Public Sub DownloadUsingSnapShot(ByVal localPath As String)
        If Not IO.File.Exists(IO.Path.Combine(Application.StartupPath, m_FtpSession.FtpDetails.Bookmark + ".sns")) Then
            MessageBox.Show("Snapshot for the site doesn't exists", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If Not m_isConnected Then
                CallIdle = False
                m_directory = m_Parent.CmbRemote.Text
                ProcessCD()
                m_directory = ""
            End If

            If m_State = StateConstants.IDLE And m_isConnected Then
                m_State = StateConstants.BUSY
                If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
                m_LocalPath = localPath
                m_State = StateConstants.BUSY
                m_Thread = New Thread(AddressOf ProcessDownloadUsingSnapShot)
                m_Thread.IsBackground = True
                m_Thread.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the path to the session's cache only while connected.
    ''' </summary>
    Public Sub RemoveCache(ByVal path As String)
        If m_isConnected Then
            m_FtpSession.RemoveCache(path)
        End If
    End Sub

    ''' <summary>
    ''' The destination is handed to ProcessMOVE through m_RemotePath.
    ''' </summary>
    Public Sub MoveSelected(ByVal path As String)
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If m_State = StateConstants.IDLE And m_isConnected Then
            m_State = StateConstants.BUSY
            If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
            m_RemotePath = path
            m_State = StateConstants.BUSY
            m_Thread = New Thread(AddressOf ProcessMOVE)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs the same handler as the "Move to parent directory" menu item, but only while the list
    ''' is enabled.
    ''' </summary>
    Public Sub PerformMove()
        If Me.Enabled Then
            MIRemoteMoveToParentFolder.PerformClick()
        End If
    End Sub
#End Region

#Region " Thread Invoke Events "
    ''' <summary>
    ''' Chooses a panel image for each session state and keeps m_isConnected in step with LoggedIn
    ''' and Disconnected. Any state message is appended to the log with a "~" prefix in black and
    ''' also shown on the panel.
    ''' </summary>
    Private Sub m_FtpSession_StateChanged(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpStateChangedEventArgs) Handles m_FtpSession.StateChanged
        Dim Message As String
        Dim Text(1) As Object
        Dim Args(0) As Object
        Select Case e.State
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Connecting
                Try
                    Args(0) = m_ILScheduler.Images(4)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Disconnected
                m_isConnected = False
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Connected
                Try
                    Args(0) = m_ILScheduler.Images(4)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggingIn
                Try
                    Args(0) = m_ILScheduler.Images(5)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggedIn
                m_isConnected = True
                Try
                    Args(0) = m_ILScheduler.Images(9)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
                Catch ex As Exception
                End Try

                ' Message is set only for LoggedIn; in every other state it stays Nothing, which
                ' VB compares equal to "", so the panel shows the session's own message instead.
                Message = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                        "Listing files..."
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Listing
                Try
                    Args(0) = m_ILScheduler.Images(5)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
                Catch ex As Exception
                End Try
        End Select

        If e.Messsage <> "" Then
            Text(0) = "~" + e.Messsage
            Text(1) = Color.Black
            Try
                m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Text)
            Catch ex As Exception
            End Try

            If Message = "" Then
                Args(0) = e.Messsage
            Else
                Args(0) = Message
            End If


            Try
                m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' While the session is still connected an error counts as a failure, sets IDLE, turns off the
    ''' disconnect controls and rolls the bookmark back. While disconnected, once login retries are
    ''' used up the failure count jumps to m_MaxAttempts, which makes Connect give up. The error is
    ''' logged with a "!" prefix.
    ''' </summary>
    Private Sub m_FtpSession_ErrorOccured(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpErrorOccuredEventArgs) Handles m_FtpSession.ErrorOccured
        Dim Text(1) As Object
        Dim Args(0) As Object
        If m_FtpSession.IsConnected Then
            m_FailureRetry += 1
            m_State = StateConstants.IDLE
            m_Parent.MIDisconnect.Enabled = False
            m_Parent.TBBDisconnect.Enabled = False
            If m_BookMark = "~QUICKCONNECT1" Then
                ' Writes a "DELETED" flag for the quick-connect bookmark in the application's
                ' settings store.
                SaveSetting("CFTP", "~QUICKCONNECT1", "DELETED", "True")
            End If
            If m_Parent.CmbRemote.Items.Count > 0 Then
                m_BookMark = Previous_Bookmark
            End If
        Else
            ' Example: with TotalLoginRetries 3 and three rounds made, m_FailureRetry becomes
            ' m_MaxAttempts.
            If m_ConnectionRetry >= m_TotalLoginRetries Then m_FailureRetry = m_MaxAttempts
        End If

        ' The colour cycles with the failure count: 0 blue, 1 green, 2 red, 3 blue again, 4 green.
        Select Case m_FailureRetry Mod 3

            Case 0
                Args(0) = Brushes.Blue
            Case 1
                Args(0) = Brushes.Green
            Case 2
                Args(0) = Brushes.Red
        End Select

        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf SetPanelProgressColor), Args)

        Catch ex As Exception
        End Try
        Text(0) = "!" + e.ErrorMessage


        ' The last failure, the one that reaches the limit, is logged in SaddleBrown; earlier ones
        ' in red.
        If m_FailureRetry >= m_MaxAttempts Then
            Text(1) = Color.SaddleBrown
        Else
            Text(1) = Color.Red
        End If

        Try
            m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Text)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Logs a server reply: codes of 500 and above in SaddleBrown, all others in green. Each reply
    ''' line gets a "&lt; " prefix and the lines are joined with newlines, with the trailing newline
    ''' trimmed.
    ''' </summary>
    Private Sub m_FtpSession_ResponseReceived(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpResponseEventargs) Handles m_FtpSession.ResponseReceived
        Dim TempColor As System.Drawing.Color
        Dim Args(1) As Object, sItem As Object, Response As String
        Select Case e.ResponseCode
            Case Is >= 500
                TempColor = Color.SaddleBrown
            Case Else
                TempColor = Color.Green
        End Select

        For Each sItem In e.Responses
            Response += "< " + sItem + vbNewLine
        Next
        Response = Response.TrimEnd(vbNewLine.ToCharArray)
        Args(0) = Response
        Args(1) = TempColor
        Try
            m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Args)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Logs each command sent with a "&gt; " prefix in blue.
    ''' </summary>
    Private Sub m_FtpSession_CommandSent(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpCommandEventargs) Handles m_FtpSession.CommandSent
        Dim Args(1) As Object
        Args(0) = "> " + e.Command
        Args(1) = Color.Blue
        Try
            m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Args)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a transfer announced by the session to the queue: downloads get image 2 and a remote
    ''' path of folder plus "/" plus file name; uploads get image 3 and a local path joined with
    ''' "\". Any other action leaves both paths Nothing.
    ''' </summary>
    Private Sub m_FtpSession_AddFileToQueue(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs) Handles m_FtpSession.AddFileToQueue
        Dim TItem As New ListViewItem, LocalPath, RemotePath As String
        Dim Args(0) As Object

        TItem.Text = e.Bookmark
        Select Case e.Action

            Case CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs.ActionType.DOWNLOAD
                TItem.ImageIndex = 2
                LocalPath = e.LocalPath
                RemotePath = e.RemotePath
                If Not RemotePath.EndsWith("/") Then RemotePath += "/"
                RemotePath += e.Filename
            Case CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs.ActionType.UPLOAD
                TItem.ImageIndex = 3
                RemotePath = e.RemotePath
                LocalPath = e.LocalPath
                If Not LocalPath.EndsWith("\") Then LocalPath += "\"
                LocalPath += e.Filename

        End Select
        TItem.SubItems.Add(LocalPath)
        TItem.SubItems.Add(RemotePath)
        TItem.SubItems.Add(e.Size)
        Args(0) = TItem

        Try
            m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), Args)
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Dispatches every context-menu click by comparing the clicked item's Text with each item's
    ''' Text; the separator is wired in but matches none of the branches. Several commands are
    ''' routed through the parent form, which gathers their arguments.
    ''' </summary>
    Private Sub MICMListView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MIRemoteSep1.Click, MIRemoteSchedule.Click, MIRemoteSnapShot.Click, MIRemoteDownloadNew.Click, MIRemoteCreateDirectory.Click, MIRemoteMoveToParentFolder.Click, MIRemoteRename.Click, MIRemoteRefreshDirectory.Click, MIRemoteDelete.Click, MIRemoteDownload.Click, MIFileAttributes.Click, MIRemoteCopyPath.Click
        Dim sMenuTxt As String, CurrentDir As String, Ndx As Integer
        sMenuTxt = CType(sender, MenuItem).Text
        If sMenuTxt = MIRemoteSchedule.Text Then
            m_Parent.ScheduleTask()
        ElseIf sMenuTxt = MIRemoteCopyPath.Text Then
            CopyPath()
        ElseIf sMenuTxt = MIRemoteDelete.Text Then
            Delete()
        ElseIf sMenuTxt = MIRemoteDownload.Text Then
            m_Parent.Download()
        ElseIf sMenuTxt = MIRemoteCreateDirectory.Text Then
            m_Parent.CreateDirectory()
        ElseIf sMenuTxt = MIRemoteRename.Text Then
            Rename()
        ElseIf sMenuTxt = MIRemoteRefreshDirectory.Text Then
            RefreshList()
        ElseIf sMenuTxt = MIRemoteSnapShot.Text Then
            SnapShotSite()
        ElseIf sMenuTxt = MIRemoteDownloadNew.Text Then
            m_Parent.DownloadUsingSnapShot()
        ElseIf sMenuTxt = MIRemoteMoveToParentFolder.Text Then
            ' Computes the parent folder: "/pub/docs/" loses its trailing slash to "/pub/docs",
            ' the last "/" is at index 4, so the target is "/pub/"; "/pub" gives "/". The root "/"
            ' is skipped by the length test.
            CurrentDir = m_FtpSession.CurrentDirectory
            If CurrentDir.Length > 1 Then
                If CurrentDir.EndsWith("/") Then
                    CurrentDir = CurrentDir.Substring(0, CurrentDir.Length - 1)
                End If
                Ndx = CurrentDir.LastIndexOf("/")
                CurrentDir = CurrentDir.Substring(0, Ndx + 1)
                m_Parent.MoveRemoteSelected(CurrentDir)
            End If
        ElseIf sMenuTxt = MIFileAttributes.Text Then
            ChangeAttributes()
        End If
    End Sub

    ''' <summary>
    ''' Compares from index 1, leaving the entry-type character out, and writes "ƒ" into the first
    ''' array wherever the two differ; the second array has to be at least as long as the first.
    ''' </summary>
    Private Sub CompareBitwise(ByVal ChrArr1 As Char(), ByVal ChrArr2 As Char())
        Dim Ndx As Integer
        For Ndx = 1 To ChrArr1.Length - 1
            If Not (ChrArr1(Ndx) = ChrArr2(Ndx)) Then

                ChrArr1(Ndx) = "ƒ"c
            End If
        Next
    End Sub
#Region " Item Format Methods (Evoked By DoubleClicked) "
    ''' <summary>
    ''' This and the following helpers run on the UI thread through Invoke; their Object parameters
    ''' fit PanelDelegate's single argument.
    ''' </summary>
    Private Sub ShowPanelProgress(ByVal show As Object)
        m_Panel.ShowProgress = CBool(show)
    End Sub

    Private Sub SetPanelProgressColor(ByVal PBrush As Object)
        m_Panel.ProgressColor = CType(PBrush, Brush)
    End Sub

    ''' <summary>
    ''' Moving the caret to the end and replacing the empty selection appends the text, and the
    ''' colour set first applies only to that new text.
    ''' </summary>
    Private Sub SetRtfText(ByVal txt As String, ByVal txtColor As System.Drawing.Color)
        With m_Parent.RFTSvrMsg
            .SelectionStart = .TextLength
            .SelectionColor = txtColor
            .SelectedText = txt + vbNewLine
        End With
    End Sub

    Private Sub setPanelText(ByVal txt As Object)
        m_Panel.Text = "(Main)" + vbNewLine + CStr(txt)
    End Sub

    Private Sub setPanelImage(ByVal img As Object)
        m_Panel.SetImage = CType(img, Image)
    End Sub

    ''' <summary>
    ''' A shown panel is sent to the back of its container's z-order.
    ''' </summary>
    Private Sub ShowPanel(ByVal Show As Object)
        m_Panel.Visible = CBool(Show)
        If Show = True Then
            m_Panel.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Rows already in the queue are ignored; a new row first removes its match from the failures
    ''' list, is then added, and the parent updates its status and wakes its queue thread.
    ''' </summary>
    Private Sub AddItemToLv(ByVal Item As ListViewItem)
        If m_LvFindItem.FindItem(Item, m_Parent.LVQueue) Then

        Else
            m_LvFindItem.RemoveItem(Item, m_Parent.LvFailures)
            m_Parent.LVQueue.Items.Add(Item)
            m_Parent.UpdateStatus()
            m_Parent.WakeUpQueueThread()
        End If
    End Sub

    ''' <summary>
    ''' Removes only an exact, case-insensitive match of the path from the combo; a missing path is
    ''' ignored.
    ''' </summary>
    Private Sub DeleteItemFromRemoteCmb(ByVal item As Object)
        Dim Ndx As Integer
        Try
            Ndx = m_Parent.CmbRemote.FindStringExact(CStr(item))
            If Ndx >= 0 Then
                m_Parent.CmbRemote.Items.RemoveAt(Ndx)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When disabling, the list takes the panel's background colour, focus moves to the local panel
    ''' and the remote status text is cleared; the top label is cleared in both cases and the parent
    ''' updates its menu state.
    ''' </summary>
    Private Sub SetPnlRemoteEnabled(ByVal enable As Object)
        Try
            m_Parent.LvRemote.Enabled = CBool(enable)
            m_Parent.CmbRemote.Enabled = CBool(enable)


            If enable = True Then
                m_Parent.LvRemote.BackColor = Color.White
            Else
                m_Parent.LvRemote.BackColor = m_Parent.PnlRemote.BackColor
            End If
            m_Parent.LvRemote.Refresh()
            If enable = False Then
                m_Parent.PnlLocal.Select()
                m_Parent.SBPRemote.Text = ""
            End If
            m_Parent.LblRemotetop.Text = ""
            m_Parent.SetMenuItemState(CBool(enable))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the text into the first status-bar panel and lets the parent refresh the selection
    ''' text.
    ''' </summary>
    Private Sub SetRemoteStatus(ByVal status As Object)
        m_Parent.sbRemote.Panels(0).Text = CStr(status)
        m_Parent.SetSelectedString(Me, m_Parent.SBPRemoteSelected, m_Parent.SBPRemote)
    End Sub
#End Region

    ''' <summary>
    ''' Runs either on its own thread from Abort or at the start of the private Connect when m_Abort
    ''' is set. It hides the panel; a connected session is closed and Switch is raised with its
    ''' bookmark, otherwise "~Disconnected" is logged and the disconnect controls are turned off. In
    ''' both cases it ends disconnected, with CallIdle True and the state IDLE.
    ''' </summary>
    Private Sub AbortConnection()
        Dim Text(1) As Object
        Dim Arg(0) As Object
        Arg(0) = False

        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), Arg)
        Catch ex As Exception
        End Try
        If m_FtpSession.IsConnected Then
            m_FtpSession.Disconnect()
            m_Parent.LvRemote.Enabled = True
            m_Parent.CmbRemote.Enabled = True
            m_Parent.LvRemote.BackColor = Color.White
            m_Parent.LvRemote.Refresh()
            RaiseEvent Switch("DisConnected", m_FtpSession.Bookmark)
        Else
            Text(0) = "~Disconnected"
            Text(1) = Color.Black
            Try
                m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Text)

                m_Parent.TBBDisconnect.Enabled = False
                m_Parent.MIDisconnect.Enabled = False
                ' The remote list is re-enabled only when the combo already holds a listed path;
                ' First turns False here, so a later reconnect made inside ProcessCD will not
                ' idle.
                If m_Parent.CmbRemote.Items.Count > 0 Then
                    m_Parent.LvRemote.Enabled = True
                    m_Parent.CmbRemote.Enabled = True
                    m_Parent.LvRemote.BackColor = Color.White
                    m_Parent.LvRemote.Refresh()
                    First = False
                End If
            Catch ex As Exception
            End Try
        End If
        m_isConnected = False
        CallIdle = True
        m_State = StateConstants.IDLE
    End Sub
#Region " Thread Methods "
    ''' <summary>
    ''' Worker body of a connect, also called synchronously by ProcessCD and ChangeDirectory. It
    ''' disables the remote list while connecting, then loops: rebuild the details if needed,
    ''' reconnect, stop on success, otherwise wait m_DelayLoginRetry seconds while retries remain,
    ''' until the failure count reaches m_MaxAttempts.
    ''' </summary>
    Private Sub Connect()
        If m_Abort Then
            AbortConnection()
            m_Abort = False
        End If
        Dim Args(0) As Object
        Dim Text(1) As Object
        Args(0) = True
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), Args)
        Catch ex As Exception
            MsgBox(ex.Message + "|" + ex.StackTrace)
        End Try
        Args(0) = m_ILScheduler.Images(4)
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
        Catch ex As Exception
        End Try

        ' Both counters start from zero for each connect, so earlier failures do not shorten the
        ' new attempt.
        m_ConnectionRetry = 0
        m_FailureRetry = 0
        Args(0) = Brushes.Blue

        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf SetPanelProgressColor), Args)
        Catch ex As Exception
        End Try
        m_Parent.LvRemote.Enabled = False
        m_Parent.CmbRemote.Enabled = False
        m_Parent.LvRemote.BackColor = m_Parent.PnlRemote.BackColor
        m_Parent.MIDisconnect.Enabled = True
        m_Parent.TBBDisconnect.Enabled = True
        m_Parent.Refresh()
        Do
            ' Details are rebuilt whenever the session is not connected, so each failed attempt
            ' counts as one retry round.
            If m_FtpSession.FtpDetails.Bookmark <> m_BookMark Or Not m_FtpSession.IsConnected Then
                m_FtpSession.FtpDetails = New CFtpLibrary2.Common.CFtpDetails(m_BookMark)
                m_ConnectionRetry += 1
            End If
            ' Any live connection is closed first so each attempt starts from a fresh login.
            If m_FtpSession.IsConnected Then m_FtpSession.Disconnect()
            m_FtpSession.Connect(First)
            If m_FtpSession.IsConnected = True Then

                Previous_Bookmark = m_BookMark

                RaiseEvent Switch("Connected", m_BookMark)
                Exit Do
            ElseIf Not m_ConnectionRetry >= m_TotalLoginRetries Then
                ' Example: with TotalLoginRetries 3 and delay 5, after the first failed round the
                ' log reads "retries left 2" and the thread sleeps 5000 ms.
                Text(0) = "~Waiting for next login attempt [retries left " + CStr(m_TotalLoginRetries - m_ConnectionRetry) + "]..."
                Text(1) = Color.Black
                Try
                    m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Text)

                Catch ex As Exception
                End Try
                Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                          "Waiting for next login attempt"

                Try
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
                Catch ex As Exception
                End Try

                Thread.Sleep(m_DelayLoginRetry * 1000)
            End If

            ' Gives up: IDLE, disconnect controls off, bookmark rolled back when there are known
            ' paths, First False and the panel hidden.
            If m_FailureRetry >= m_MaxAttempts Then
                m_State = StateConstants.IDLE
                m_Parent.MIDisconnect.Enabled = False
                m_Parent.TBBDisconnect.Enabled = False
                If m_BookMark = "~QUICKCONNECT1" Then
                    SaveSetting("CFTP", "~QUICKCONNECT1", "DELETED", "True")
                End If
                If m_Parent.CmbRemote.Items.Count > 0 Then
                    m_BookMark = Previous_Bookmark
                End If
                First = False
                Try
                    Args(0) = False
                    m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), Args)
                Catch ex As Exception
                End Try
                Exit Do
            End If

            If m_FailureRetry >= m_MaxAttempts Then
                Exit Do
            End If
        Loop

        If m_Parent.CmbRemote.Items.Count > 0 Then
            m_Parent.LvRemote.Enabled = True
            m_Parent.CmbRemote.Enabled = True
            m_Parent.LvRemote.BackColor = Color.White
            m_Parent.LvRemote.Refresh()
        End If

        ' Only a connect that started with First True and did not give up enters the idle loop
        ' here; other callers get control back once the loop ends.
        If First Then
            First = False
            m_State = StateConstants.IDLE
            IdleProc()
        End If

    End Sub

    ''' <summary>
    ''' Re-lists the current directory on the server. The folder is dropped from the stale set
    ''' first, so the listing this produces is shown instead of being fetched again.
    ''' </summary>
    Private Sub RefreshCurrentDirectory()
        Dim Args(0) As Object
        Try
            Args(0) = m_ILScheduler.Images(9)
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
        Catch ex As Exception
        End Try
        Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                 "Listing files..."
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
        Catch ex As Exception
        End Try

        Try
            ' Collection.Remove throws when the key is missing; that case is ignored.
            m_RefreshNeededDirectoriesCollection.Remove(m_FtpSession.CurrentDirectory.ToLower)
        Catch ex As Exception
        End Try

        Try
            m_FtpSession.RefreshCurrentDirectory()
        Catch
        End Try

        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Keeps the worker alive for m_ConTimeOut seconds, updating "Thread Idle for n Of m Sec(s)"
    ''' every second, then closes the session. With keep-alive on it queries the server every
    ''' KeepAliveTime seconds; with it off it checks the session's timeout each second and stops
    ''' early, raising Switch, once the session has dropped. Example: timeout 60 and keep-alive 20
    ''' send checks at 20, 40 and 60 seconds.
    ''' </summary>
    Private Sub IdleProc()
        Dim Ndx As Integer, Text(0) As Object
        Dim Args(0) As Object

        Dim KeepAlive As Boolean = CConnectionSettings.IsKeepAlive
        Dim KeepAliveTime As Integer = CConnectionSettings.KeepAliveTime
        Try
            Args(0) = False
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanelProgress), Args)
        Catch ex As Exception
        End Try
        Ndx = 0
        Text(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine + _
                  "Thread Idle for " + CStr(Ndx) + " Of " + CStr(m_ConTimeOut) + " Sec(s)"
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Text)
        Catch ex As Exception
        End Try

        ' A new command ends this loop early by aborting the thread during its sleep.
        Do While Ndx < m_ConTimeOut
            Ndx += 1
            Text(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine + _
                      "Thread Idle for " + CStr(Ndx) + " Of " + CStr(m_ConTimeOut) + " Sec(s)"
            Try
                m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Text)

                If KeepAlive Then
                    If Ndx Mod KeepAliveTime = 0 Then
                        m_FtpSession.ConnectionStatusFromServer()
                    End If
                Else
                    m_FtpSession.GetConnectionTimeOut(False)

                    If Not m_FtpSession.IsConnected Then
                        m_FtpSession.Disconnect()
                        RaiseEvent Switch("DisConnected", m_FtpSession.Bookmark)
                        CallIdle = True
                        Try
                            Args(0) = False
                            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), Args)
                        Catch ex As Exception
                        End Try
                        Exit Sub
                    End If
                End If

            Catch ex As Exception
            End Try
            Thread.Sleep(1000)
        Loop
        Try
            Args(0) = False
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), Args)
        Catch ex As Exception
        End Try
        ' The timeout has run out: the session is closed and Switch reports it, with the bookmark.
        If m_FtpSession.IsConnected Then
            m_FtpSession.Disconnect()
            RaiseEvent Switch("DisConnected", m_FtpSession.Bookmark)
            CallIdle = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Shows the create-directory image and text, asks the session to create m_NewDirectory,
    ''' ignores any error and idles.
    ''' </summary>
    Private Sub ProcessMKD()
        Dim Args(0) As Object
        Try
            Args(0) = m_ILScheduler.Images(10)
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
        Catch ex As Exception
        End Try
        Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
            "Creating directory(" + m_NewDirectory + ")..."
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
        Catch ex As Exception
        End Try

        Try
            m_FtpSession.CreateDirectory(m_NewDirectory)
        Catch
        End Try
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Files are deleted at once by name in the current directory. Folders are not deleted here:
    ''' ProcessRECURDELE queues a recursive-delete job for each, and the folder's path with a
    ''' trailing "/" is removed from the combo. The listing is refreshed afterwards; any exception
    ''' ends the loop.
    ''' </summary>
    Private Sub ProcessDELE()
        Dim lstitem As ListViewItem, ndx As Integer, Args(0) As Object, FolderPath As String
        Args(0) = m_ILScheduler.Images(8)
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)


        Catch ex As Exception
        End Try
        Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                  "Deleting files..."
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)

        Catch ex As Exception
        End Try
        Try
            For ndx = 0 To SelectedItems.Count - 1
                lstitem = SelectedItems(ndx)
                If lstitem.ImageIndex = 1 Or lstitem.ImageIndex = 2 Then
                    ProcessRECURDELE(lstitem)
                    FolderPath = m_FtpSession.CurrentDirectory
                    If Not FolderPath.EndsWith("/") Then FolderPath += "/"
                    FolderPath = FolderPath + lstitem.Text + "/"
                    m_Parent.CmbRemote.Invoke(New DlgDeleteItemFromRemoteCmb(AddressOf DeleteItemFromRemoteCmb), New Object() {FolderPath})
                Else
                    m_FtpSession.DeleteFile(lstitem.Text)
                End If
            Next
            m_FtpSession.RefreshCurrentDirectory()
        Catch
        End Try
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Applies each queued "mode|path" entry through the session, removing it as it goes, then
    ''' refreshes the listing; on any error the remaining entries are discarded so they are not
    ''' applied by the next run.
    ''' </summary>
    Private Sub ProcessCHMOD()
        Dim Ndx As Integer, Args(0) As Object, Entry As Object

        Args(0) = m_ILScheduler.Images(8)
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
        Catch ex As Exception
        End Try
        Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                  "Applying permissions..."
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
        Catch ex As Exception
        End Try
        Try
            Me.Invoke(New DlgAddToRefreshCollection(AddressOf AddItemToRefreshCollection), New Object() {m_RemotePath})

            ' Walks the 1-based Collection from the end so that removing entry Ndx leaves lower
            ' indices unchanged.
            For Ndx = M_AttrCollection.Count To 1 Step -1
                Entry = M_AttrCollection.Item(Ndx)
                ' The entry is split at its first "|": "750|/pub/a.txt" gives mode "750" and path
                ' "/pub/a.txt".
                m_FtpSession.ChangeAttributes(Entry.ToString.Substring(0, Entry.ToString.IndexOf("|")), Entry.ToString.Substring(Entry.ToString.IndexOf("|") + 1))
                M_AttrCollection.Remove(Ndx)
            Next
            m_FtpSession.RefreshCurrentDirectory()
        Catch
            M_AttrCollection.Clear()
        End Try
        m_RemotePath = ""
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Renames each selected item from its full path in Tag into the destination folder and removes
    ''' moved folders from the combo history. The destination is first marked stale, so its cached
    ''' listing is fetched again when next opened.
    ''' </summary>
    Private Sub ProcessMOVE()
        Dim lstitem As ListViewItem, FolderPath As String
        Dim Args(0) As Object
        Args(0) = m_ILScheduler.Images(8)
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)

        Catch ex As Exception
        End Try
        Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                  "Moving files..."
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
        Catch ex As Exception
        End Try
        Try
            Me.Invoke(New DlgAddToRefreshCollection(AddressOf AddItemToRefreshCollection), New Object() {m_RemotePath})

            For Each lstitem In SelectedItems
                If Not m_RemotePath.EndsWith("/") Then
                    ' A "/" is inserted only when the destination lacks one: "/pub/archive" and
                    ' "a.txt" give "/pub/archive/a.txt".
                    m_FtpSession.RenameFile(CStr(lstitem.Tag), (m_RemotePath + "/" + lstitem.Text))
                Else
                    m_FtpSession.RenameFile(CStr(lstitem.Tag), (m_RemotePath + lstitem.Text))
                End If
                If lstitem.ImageIndex = 1 Or lstitem.ImageIndex = 2 Then
                    FolderPath = m_FtpSession.CurrentDirectory
                    If Not FolderPath.EndsWith("/") Then FolderPath += "/"
                    FolderPath = FolderPath + lstitem.Text + "/"
                    m_Parent.CmbRemote.Invoke(New DlgDeleteItemFromRemoteCmb(AddressOf DeleteItemFromRemoteCmb), New Object() {FolderPath})

                End If
            Next
            m_FtpSession.RefreshCurrentDirectory()
        Catch
        End Try
        m_RemotePath = ""
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Adds a recursive-delete job to the queue for a folder row: image 6, local path "-", size 0,
    ''' remote path the folder's full path. File rows are ignored.
    ''' </summary>
    Private Sub ProcessRECURDELE(ByVal Lstitem As ListViewItem)
        Try
            If Lstitem.ImageIndex = 1 Or Lstitem.ImageIndex = 2 Then
                Dim li As ListViewItem, LocalPath As String, Args(0) As Object, RemotePath As String, Filesize As Long
                li = New ListViewItem(m_BookMark)
                li.ImageIndex = 6
                LocalPath = "-"
                Filesize = 0
                RemotePath = m_FtpSession.CurrentDirectory
                If Not RemotePath.EndsWith("/") Then RemotePath += "/"
                RemotePath = RemotePath + Lstitem.Text
                li.SubItems.Add(LocalPath)
                li.SubItems.Add(RemotePath)
                li.SubItems.Add(CStr(Filesize))
                Args(0) = li

                Try
                    m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), Args)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same queue entry as ProcessDownloadSelected but without the last two columns and with Tag "-".
    ''' </summary>
    Private Sub ProcessDOWNLOAD()
        Dim LstItem As ListViewItem, ndx As Integer
        Dim RemotePath As String, SearchItem As ListViewItem, arg(0) As Object, Filesize As String
        Try

            For ndx = 0 To SelectedItems.Count - 1
                SearchItem = SelectedItems(ndx)
                LstItem = New ListViewItem(m_BookMark)
                Filesize = SearchItem.SubItems(1).Text
                ' The remote path is the current directory joined with the row's name, as in
                ' ProcessDownloadSelected.
                RemotePath = m_FtpSession.CurrentDirectory
                If Not RemotePath.EndsWith("/") Then RemotePath = RemotePath + "/"
                RemotePath = RemotePath + SearchItem.Text
                LstItem.SubItems.Add(m_LocalPath)
                LstItem.SubItems.Add(RemotePath)
                LstItem.SubItems.Add(Filesize)


                If SearchItem.ImageIndex = 1 Or SearchItem.ImageIndex = 2 Then
                    LstItem.ImageIndex = 0
                Else
                    LstItem.ImageIndex = 2
                End If
                LstItem.Tag = "-"
                arg(0) = LstItem
                Try
                    m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), arg)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Queues a snapshot job for the current directory: image 11, with "-" in both the local path
    ''' and size columns.
    ''' </summary>
    Private Sub ProcessSnapShot()
        Try
            Dim li As ListViewItem, arg(0) As Object
            li = New ListViewItem(m_BookMark)
            li.SubItems.Add("-")
            li.SubItems.Add(m_FtpSession.CurrentDirectory)
            li.SubItems.Add("-")
            li.ImageIndex = 11
            arg(0) = li

            Try
                m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), arg)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Queues a snapshot-based download job: image 12, local target m_LocalPath, remote path the
    ''' current directory, size "0", Tag "".
    ''' </summary>
    Private Sub ProcessDownloadUsingSnapShot()
        Try
            Dim li As ListViewItem, arg(0) As Object
            li = New ListViewItem(m_BookMark)
            li.SubItems.Add(m_LocalPath)
            li.SubItems.Add(m_FtpSession.CurrentDirectory)
            li.SubItems.Add("0")
            li.Tag = ""
            li.ImageIndex = 12
            arg(0) = li

            Try
                m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), arg)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' The old name is the row's label text, a name relative to the current directory, whereas
    ''' ProcessMOVE renames from the full path in Tag.
    ''' </summary>
    Private Sub ProcessRENAME()
        Try
            m_FtpSession.RenameFile(m_OldName, m_NewName)
        Catch
        End Try

        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Runs as the worker for ChangeDirectory and synchronously on the calling thread when a
    ''' command has to reconnect. A dropped session is reconnected with the previous bookmark before
    ''' the change of directory.
    ''' </summary>
    Private Sub ProcessCD()
        Dim Args(0) As Object
        If Not m_isConnected Then
            m_BookMark = Previous_Bookmark
            Connect()
        End If

        Args(0) = m_ILScheduler.Images(6)
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), Args)
        Catch ex As Exception
        End Try
        Args(0) = "Host:" + m_FtpSession.FtpDetails.Host + vbNewLine & _
                  "Changing directory to " + m_NewDirectory + " ..."
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), Args)
        Catch ex As Exception
        End Try
        Try
            ' An empty m_directory means a normal browse to m_NewDirectory, with the second
            ' argument True; otherwise the reconnect path in m_directory is restored with False.
            If m_directory = "" Then
                m_FtpSession.ChangeDirectory(m_NewDirectory, True)
            Else
                m_FtpSession.ChangeDirectory(m_directory, False)
            End If
        Catch
        End Try
        ' False only for the synchronous reconnects, which must not block in the idle loop; it is
        ' set again for the next change of folder.
        If CallIdle Then
            m_State = StateConstants.IDLE
            IdleProc()
        Else
            CallIdle = True
        End If
    End Sub

    ''' <summary>
    ''' Adds the formatted timestamp column; when parsing throws, ListingComplete adds the raw
    ''' timestamp instead.
    ''' </summary>
    Private Sub ParseTimeStamp(ByVal item As CFtpLibrary2.Core.FtpItemInfo, ByRef lstitem As ListViewItem)
        lstitem.SubItems.Add(CFtpLibrary2.Common.CFtpLog.ParseTimeStamp(item.Timestamp))
    End Sub

    ''' <summary>
    ''' The sorter is built with the order in effect before the click, then Sorting is flipped, so
    ''' successive clicks on a column alternate between ascending and descending.
    ''' </summary>
    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        ListViewItemSorter = New CFtpLvSortOrder(e.Column, Sorting, e.Column)
        If Sorting = SortOrder.Ascending Then
            Sorting = SortOrder.Descending
        Else
            Sorting = SortOrder.Ascending
        End If
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts: F5 refreshes, Delete deletes, Backspace goes to "..", Ctrl+A selects
    ''' every row and F2 edits the first selected label.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F5 Then RefreshList()
        If e.KeyCode = Keys.Delete Then Delete()
        If e.KeyCode = Keys.Back Then ChangeDirectory("..")
        If e.KeyCode = Keys.A And e.Modifiers = Keys.Control Then
            Dim LstItem As ListViewItem
            For Each LstItem In Items
                LstItem.Selected = True
            Next
        End If
        If e.KeyCode = Keys.F2 And SelectedItems.Count > 0 Then
            SelectedItems(0).BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' A Nothing label means the edit was cancelled; an unchanged or empty name cancels the edit so
    ''' the old text returns. Otherwise the rename is sent by ProcessRENAME after the usual
    ''' reconnect check.
    ''' </summary>
    Protected Overrides Sub OnAfterLabelEdit(ByVal e As System.Windows.Forms.LabelEditEventArgs)
        If e.Label IsNot Nothing Then
            If Not e.Label = Items(e.Item).Text And Not e.Label = "" Then
                If Not m_isConnected Then
                    CallIdle = False
                    m_directory = m_Parent.CmbRemote.Text
                    ProcessCD()
                    m_directory = ""
                End If
                If m_State = StateConstants.IDLE And m_isConnected Then
                    m_State = StateConstants.BUSY
                    If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And ThreadState.WaitSleepJoin) = ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And ThreadState.Running) = ThreadState.Running) Then m_Thread.Abort()
                    m_State = StateConstants.BUSY
                    m_OldName = Items(e.Item).Text
                    m_NewName = e.Label
                    m_Thread = New Thread(AddressOf ProcessRENAME)
                    m_Thread.IsBackground = True
                    m_Thread.Start()
                End If
            Else
                e.CancelEdit = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a folder only when exactly one row is selected and its image marks it as a folder.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        If SelectedItems.Count = 1 AndAlso (SelectedItems(0).ImageIndex = 1 Or SelectedItems(0).ImageIndex = 2) Then
            ChangeDirectory(SelectedItems(0).Text)
        End If
    End Sub

    ''' <summary>
    ''' Enter behaves like a double-click on the selection.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            OnDoubleClick(e)
        End If
    End Sub

    ''' <summary>
    ''' Raised on the library thread after each listing: the rows (name, size, date, permissions; Tag
    ''' is the full remote path; folders image 1), then the path combo, the totals and the Remote menu
    ''' through the UI thread. A listed folder no longer needs a refresh.
    ''' </summary>
    Private Sub m_FtpSession_ListingComplete(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpListingCompleteEventArgs) Handles m_FtpSession.ListingComplete
        ' Rows holds the rows in list order, folders first, then files; Size adds up file sizes
        ' only. Example: 2 folders and files of 10, 20 and 30 bytes give "Total: 2 Folder(s) and 3
        ' File(s) with 60 bytes".
        Dim Rows As New ArrayList, Folders, Files As Integer, Size As Long
        ' A cached listing of a folder changed since (a move, a transfer) is listed again from the server.
        If e.Message <> "" AndAlso m_RefreshNeededDirectoriesCollection.Contains(e.Directory.Fullpath.ToLower) Then
            m_RefreshNeededDirectoriesCollection.Remove(e.Directory.Fullpath.ToLower)
            ' The refresh raises this event again; the path was removed just above, so that second
            ' listing is displayed.
            m_FtpSession.RefreshCurrentDirectory()
            Exit Sub
        End If
        ' Visits the subdirectory array and then the file array; an array that is Nothing is
        ' skipped.
        For Each List As CFtpLibrary2.Core.FtpItemInfo() In New CFtpLibrary2.Core.FtpItemInfo()() {e.Directory.SubDirectories, e.Directory.Files}
            If Not List Is Nothing Then
                For Each Info As CFtpLibrary2.Core.FtpItemInfo In List
                    Dim Item As New ListViewItem(Info.Name)
                    Item.SubItems.Add(CStr(Info.Size))
                    Try
                        ParseTimeStamp(Info, Item)
                    Catch
                        Item.SubItems.Add(Info.Timestamp)
                    End Try
                    Item.SubItems.Add(Info.Permission)
                    Item.Tag = Info.Fullpath
                    If Info.IsDirectory Then
                        Item.ImageIndex = 1
                        Folders += 1
                    Else
                        ' Files get -1 here and their real icon in FillList, which picks one by
                        ' extension on the UI thread.
                        Item.ImageIndex = -1
                        Files += 1
                        Size += Info.Size
                    End If
                    Rows.Add(Item)
                Next
            End If
        Next
        Try
            ' The ArrayList is passed as the single Object argument of PanelDelegate.
            Me.Invoke(New PanelDelegate(AddressOf FillList), New Object() {Rows})
            Me.Invoke(New DlgSetPnlRemoteEnable(AddressOf SetPnlRemoteEnabled), New Object() {True})
            m_Parent.Invoke(New DlgAddItemToRemoteCmb(AddressOf m_Parent.AddItemToRemoteCmb), New Object() {e.Directory.Fullpath})
            Me.Invoke(New DlgSetRemoteStatus(AddressOf SetRemoteStatus), New Object() {"Total: " & Folders & " Folder(s) and " & Files & " File(s) with " & Size & " bytes"})
            ' A folder just shown is no longer stale; if it was never in the set, Remove throws
            ' after all updates are done and the Catch ignores it.
            m_RefreshNeededDirectoriesCollection.Remove(e.Directory.Fullpath.ToLower)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the rows on the UI thread; file rows get their icon here.
    ''' </summary>
    Private Sub FillList(ByVal Rows As Object)
        ' BeginUpdate and EndUpdate hold repainting while the whole list is replaced.
        BeginUpdate()
        Items.Clear()
        For Each Item As ListViewItem In CType(Rows, ArrayList)
            ' Only rows still at -1, which are files, get an icon chosen from their extension in
            ' the file image list.
            If Item.ImageIndex = -1 Then Item.ImageIndex = CCommonMethods.GetIcon(IO.Path.GetExtension(Item.Text), m_ILFiles)
            Items.Add(Item)
        Next
        EndUpdate()
    End Sub

    ''' <summary>
    ''' "Cancel thread" on the main panel: ends the running browse operation and its connection.
    ''' </summary>
    Private Sub CMIThrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMIThrd.Click
        ' Abort also kills the current worker before the disconnect thread starts.
        Abort()
    End Sub

End Class
