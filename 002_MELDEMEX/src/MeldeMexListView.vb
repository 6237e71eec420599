' Shows the contents of a remote FTP folder in a Windows Forms list view and runs remote
' operations on one background worker held in m_Thread: connect, change folder, refresh, create
' folder, delete, rename and move. Each public entry point sets m_State to BUSY, aborts the
' previous worker, stores its arguments in fields such as m_NewDirectory, m_OldName/m_NewName or
' m_RemotePath, and starts a Process* method that reads those fields. Every worker ends by setting
' IDLE and calling IdleProc, which keeps the thread alive for the connection timeout and then
' disconnects. The session's ListingComplete event refills the rows on the UI thread, and
' StateChanged keeps m_isConnected in step with the connection. Initilize must run before anything
' else, because it creates the session that every other member uses.
Imports CFtpLibrary2.FtpClient
Imports CFtpLibrary2.Core
Imports CFtpLibrary2.Common

Partial Public Class MeldeMexListView
    Inherits System.Windows.Forms.ListView

#Region "Private Variables & Declarations"
    ''' <summary>
    ''' Context-menu items built in CreateMenuItems; their clicks all go to MICMListView_Click,
    ''' which tells them apart by caption.
    ''' </summary>
    Friend WithEvents MIRemoteDelete As MELDEMEX.CMenu
    Friend WithEvents MIRemoteCreateDirectory As MELDEMEX.CMenu
    Friend WithEvents MIRemoteRename As MELDEMEX.CMenu
    Friend WithEvents MIRemoteRefreshDirectory As MELDEMEX.CMenu
    Friend WithEvents MIRemoteSep3 As MELDEMEX.CMenu
    Friend WithEvents MIRemoteMoveToParentFolder As MELDEMEX.CMenu

    ''' <summary>
    ''' Created in Initilize. StateChanged, ErrorOccured and ResponseReceived are wired through
    ''' WithEvents, while ListingComplete is attached with AddHandler.
    ''' </summary>
    Private WithEvents m_FtpSession As CFtpLibrary2.FtpClient.CFtpMainThread
    ''' <summary>
    ''' The owning form, cast in Initilize. It supplies the path combo, the remote list, the status
    ''' bar, the OK button and the SelectFile mode.
    ''' </summary>
    Private m_Parent As FormScheduler
    Private m_ILFiles As ImageList
    Private m_ILMenuImages As ImageList
    ''' <summary>
    ''' Bookmark passed to Connect(Bookmark). Connect compares it with the session's current
    ''' bookmark to decide whether to rebuild the connection details.
    ''' </summary>
    Private m_BookMark As String
    ''' <summary>
    ''' Old and new item names handed from OnAfterLabelEdit to ProcessRENAME.
    ''' </summary>
    Private m_OldName As String
    Private m_NewName As String
    ''' <summary>
    ''' Folder argument for ProcessMKD and ProcessCD. ChangeDirectory can build it as combo text
    ''' plus the requested folder.
    ''' </summary>
    Private m_NewDirectory As String
    ''' <summary>
    ''' Move target handed from MoveSelected to ProcessMOVE. ProcessMOVE clears it when it finishes.
    ''' </summary>
    Private m_RemotePath As String
    ''' <summary>
    ''' Every status message is written to m_SelectedPanel. m_TotalPanel is set to Spring with width
    ''' 0 each time, so the message panel sizes to its text.
    ''' </summary>
    Private m_SelectedPanel As StatusBarPanel
    Private m_TotalPanel As StatusBarPanel
    ''' <summary>
    ''' Counts the passes in Connect that rebuilt the connection details. It is reset to 0 at the
    ''' start of each Connect and compared with m_TotalLoginRetries.
    ''' </summary>
    Private m_ConnectionRetry As Integer
    Private m_MaxAttempts As Integer
    ''' <summary>
    ''' The single worker thread. Each new operation aborts the one stored here before replacing it.
    ''' </summary>
    Private m_Thread As System.Threading.Thread
    ''' <summary>
    ''' Set by the LoggedIn and Disconnected states and cleared by AbortConnection. UI operations
    ''' start a worker only while this is True.
    ''' </summary>
    Private m_isConnected As Boolean
    Private m_ConTimeOut As Integer
    Private m_DelayLoginRetry As Integer
    Private m_TotalLoginRetries As Integer
    Dim CMListView As ContextMenu
    ''' <summary>
    ''' Raised in ErrorOccured while connected. Once login retries are used up it is forced to
    ''' m_MaxAttempts, which ends the loop in Connect.
    ''' </summary>
    Private m_FailureRetry As Integer
    ''' <summary>
    ''' BUSY while a worker is being started or running its operation. Entry points only start new
    ''' work when the state is IDLE.
    ''' </summary>
    Public Enum StateConstants
        BUSY
        IDLE
    End Enum
    Private m_State As StateConstants
    ''' <summary>
    ''' Paths that need a fresh listing, keyed by their lower-cased text. AddItemToRefreshCollection
    ''' adds entries and RefreshCurrentDirectory removes the current folder.
    ''' </summary>
    Private m_RefreshNeededDirectoriesCollection As New Collection
    ''' <summary>
    ''' Bound for the retry loop in Connect. If it is left at 0, the test at the end of the first
    ''' pass is already met, so only one connection attempt is made.
    ''' </summary>
    Public Property MaxAttempts() As Integer
        Get
            Return m_MaxAttempts
        End Get

        Set(ByVal Value As Integer)
            m_MaxAttempts = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so the enum value is returned as Object.
    ''' </summary>
    Public ReadOnly Property State()
        Get
            Return m_State
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Sets the number of seconds IdleProc waits. The session's own timeout is only assigned in
    ''' UpdateTimeoutValues.
    ''' </summary>
    Public Property ConnectionTimeOut() As Integer
        Get
            Return m_ConTimeOut
        End Get

        Set(ByVal Value As Integer)
            m_ConTimeOut = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of passes in Connect that may sleep before the next login attempt. ErrorOccured also
    ''' uses it to end retries while disconnected.
    ''' </summary>
    Public Property TotalLoginRetries() As Integer
        Get
            Return m_TotalLoginRetries
        End Get

        Set(ByVal Value As Integer)
            m_TotalLoginRetries = Value
        End Set
    End Property

    ''' <summary>
    ''' Delay in seconds between login attempts; Connect multiplies it by 1000 for Thread.Sleep.
    ''' </summary>
    Public Property LoginRetryDelay() As Integer
        Get
            Return m_DelayLoginRetry
        End Get

        Set(ByVal Value As Integer)
            m_DelayLoginRetry = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the LoggedIn and Disconnected states change m_isConnected; the other states fall
    ''' through. A non-empty message is shown in the status panel.
    ''' </summary>
    Private Sub m_FtpSession_StateChanged(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpStateChangedEventArgs) Handles m_FtpSession.StateChanged
        Dim dStateText As String
        Dim oStatus(1) As Object
        Dim oInfo(0) As Object
        Select Case e.State
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Connecting
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Disconnected
                m_isConnected = False
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Disconnecting
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.ListingItems
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggedIn
                m_isConnected = True
                dStateText = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Listing files..."
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggingIn
        End Select
        ' An empty message leaves the status bar unchanged.
        If e.Messsage <> "" Then
            oStatus(0) = "~" & e.Messsage
            oStatus(1) = Color.Black
            If dStateText = "" Then
                oInfo(0) = e.Messsage
            Else
                oInfo(0) = dStateText
            End If
            ' Exceptions from the panel updates are swallowed, for example when Initilize has not
            ' yet stored the panels.
            Try
                m_SelectedPanel.Text = e.Messsage
                m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
                m_TotalPanel.Width = 0
                m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' While connected, each error counts one failure and returns the view to IDLE. While
    ''' disconnected, reaching the login retry limit forces the failure count to m_MaxAttempts. For
    ''' example, with 3 retries, an error after the third attempt stops Connect's loop.
    ''' </summary>
    Private Sub m_FtpSession_ErrorOccured(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpErrorOccuredEventArgs) Handles m_FtpSession.ErrorOccured
        Dim oError(1) As Object
        Dim oInfo(0) As Object
        If (m_FtpSession.IsConnected) Then
            m_FailureRetry = m_FailureRetry + 1
            m_SelectedPanel.Text = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Waiting for next login attempt"
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
            m_State = StateConstants.IDLE
        Else
            If m_ConnectionRetry >= m_TotalLoginRetries Then m_FailureRetry = m_MaxAttempts
        End If
        ' The brush cycles with the failure count; for example, 4 failures gives 4 Mod 3 = 1,
        ' which is green.
        Select Case m_FailureRetry Mod 3
            Case 0
                oInfo(0) = Brushes.Blue
            Case 1
                oInfo(0) = Brushes.Green
            Case 2
                oInfo(0) = Brushes.Red

        End Select
        oError(0) = "!" & e.ErrorMessage
        If m_FailureRetry >= m_MaxAttempts Then
            oError(1) = Color.SaddleBrown
        Else
            oError(1) = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Server reply codes of 500 and above are coloured brown and all others green. Each reply line
    ''' gets a "&lt; " prefix, so {"250 OK"} becomes "&lt; 250 OK".
    ''' </summary>
    Private Sub m_FtpSession_ResponseReceived(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpResponseEventargs) Handles m_FtpSession.ResponseReceived
        Dim ReplyColor As Color
        Dim Response(1) As Object
        Select Case e.ResponseCode
            Case Is >= 500
                ReplyColor = Color.SaddleBrown
            Case Else
                ReplyColor = Color.Green
        End Select
        Dim Message As String
        Dim ReplyLine As Object
        For Each ReplyLine In e.Responses
            Message += "< " + ReplyLine + vbCrLf
        Next
        ' Removes the CR/LF left after the last line.
        Message = Message.TrimEnd(vbCrLf.ToCharArray())
        Response(0) = Message
        Response(1) = ReplyColor

    End Sub

#Region "Message Box and Menu Clicks"
    ''' <summary>
    ''' The item is found by comparing the sender's caption with each item's Text in turn, so the
    ''' first item whose caption matches wins.
    ''' </summary>
    Private Sub MICMListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRemoteDelete.Click, MIRemoteCreateDirectory.Click, MIRemoteRename.Click, MIRemoteRefreshDirectory.Click, MIRemoteMoveToParentFolder.Click
        Dim strCaption As String
        Dim c As String
        Dim index As Integer
        Dim s As String
        strCaption = CType(sender, System.Windows.Forms.MenuItem).Text
        If strCaption = MIRemoteDelete.Text Then
            Delete()
        ElseIf strCaption = MIRemoteCreateDirectory.Text Then
            CreateDirectory()
        ElseIf strCaption = MIRemoteRename.Text Then
            Rename()
        ElseIf strCaption = MIRemoteRefreshDirectory.Text Then
            RefreshList()
        ElseIf strCaption = MIRemoteMoveToParentFolder.Text Then
            ' Parent of the current folder: "/a/b/" is trimmed to "/a/b", its last "/" is at index
            ' 2, giving "/a/". "/a" gives "/". A root of length 1 moves nothing.
            Dim CurrentDir As String
            CurrentDir = m_FtpSession.CurrentDirectory
            If CurrentDir.Length > 1 Then
                If CurrentDir.EndsWith("/") Then
                    CurrentDir = CurrentDir.Substring(0, CurrentDir.Length - 1)
                End If
                index = CurrentDir.LastIndexOf("/")
                CurrentDir = CurrentDir.Substring(0, index + 1)
                MoveSelected(CurrentDir)
            End If
        End If
    End Sub
#End Region

#Region "Utility methods to update the UI"
    ''' <summary>
    ''' Removes the combo entry that matches the item exactly. No match (-1) does nothing.
    ''' ProcessMOVE calls this through the combo's Invoke so it runs on the UI thread.
    ''' </summary>
    Private Sub DeleteItemFromRemoteCmb(ByVal item As Object)
        Try
            Dim i As Integer = m_Parent.CmbRemote.FindStringExact(item)
            If i >= 0 Then
                m_Parent.CmbRemote.Items.RemoveAt(i)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the text into the first panel of the parent's remote status bar, then lets the parent
    ''' lay out its selected and remote panels.
    ''' </summary>
    Private Sub SetRemoteStatus(ByVal status)
        m_Parent.sbRemote.Panels(0).Text = status
        m_Parent.SetSelectedString(Me, m_Parent.SBPRemoteSelected, m_Parent.SBPRemote)
    End Sub

#End Region
    ''' <summary>
    ''' True from Connect(Bookmark) until the first Connect pass finishes. It is passed to the
    ''' session's Connect and makes Connect end in IdleProc.
    ''' </summary>
    Private First As Boolean = True
    ''' <summary>
    ''' When it is False, ProcessCD skips IdleProc once and sets it back to True.
    ''' </summary>
    Private CallIdle As Boolean = True

#Region "State Machine methods calls"
    ''' <summary>
    ''' Started on its own thread by Abort. It disconnects a live session; otherwise it clears First
    ''' when the combo already holds paths. In every case it resets the connection flag, CallIdle
    ''' and the state to IDLE.
    ''' </summary>
    Private Sub AbortConnection()
        Dim oInfo(0) As Object
        Try
        Catch ex As Exception
        End Try
        If (m_FtpSession.IsConnected) Then
            m_FtpSession.Disconnect()
        Else
            Dim st(1) As Object
            st(0) = "~Disconnected"
            st(1) = Color.Black
            Try
                If (m_Parent.CmbRemote.Items.Count > 0) Then First = False
            Catch ex As Exception
            End Try
        End If
        m_isConnected = False
        CallIdle = True
        m_State = StateConstants.IDLE
    End Sub

    ''' <summary>
    ''' When this is non-empty, ProcessCD changes to this path with False instead of to
    ''' m_NewDirectory with True. UI callers set it to the combo text and clear it afterwards.
    ''' </summary>
    Dim m_directory As String = ""

    ''' <summary>
    ''' Worker body for Connect(Bookmark), and also called directly by ProcessCD and
    ''' ChangeDirectory. It retries the login until the session connects or the failure count
    ''' reaches m_MaxAttempts.
    ''' </summary>
    Private Sub Connect()
        If m_Abort Then AbortConnection() : m_Abort = False
        Dim oInfo(0) As Object
        Dim oStatus(1) As Object
        oInfo(0) = True
        m_ConnectionRetry = 0
        m_FailureRetry = 0
        oInfo(0) = Brushes.Blue
        ' The remote list stays disabled until ListingComplete enables it again.
        m_Parent.LvRemote.Enabled = False
        Do

            ' Details are rebuilt from the bookmark when the bookmark changed or the session is
            ' down, and only these passes count toward m_ConnectionRetry.
            If m_FtpSession.FtpDetails.Bookmark <> m_BookMark Or Not (m_FtpSession.IsConnected) Then
                m_FtpSession.FtpDetails = New CFtpDetails(m_BookMark)
                m_ConnectionRetry = m_ConnectionRetry + 1
            End If
            ' Closes any open session so that Connect starts from a clean state.
            If (m_FtpSession.IsConnected) Then m_FtpSession.Disconnect()
            m_FtpSession.Connect(First)
            If (m_FtpSession.IsConnected) Then Exit Do

            ' Waits only while login attempts remain; for example, a delay of 5 sleeps 5000 ms.
            If m_ConnectionRetry < m_TotalLoginRetries Then
                Try
                    m_SelectedPanel.Text = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Waiting for next login attempt"
                    m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
                    m_TotalPanel.Width = 0
                    m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
                Catch ex As Exception

                End Try
                System.Threading.Thread.Sleep(m_DelayLoginRetry * 1000)
            End If

            If (m_FailureRetry >= m_MaxAttempts) Then m_State = StateConstants.IDLE : Exit Do
        Loop While (m_FailureRetry < m_MaxAttempts)
        ' Re-enables the remote panel only if the combo already has folder entries.
        If (m_Parent.CmbRemote.Items.Count > 0) Then
            m_Parent.PnlRemote.Enabled = True
            m_Parent.LvRemote.BackColor = Color.White
            m_Parent.LvRemote.Refresh()
        End If
        ' On the first connection the thread goes straight into the idle wait, so it stays alive
        ' until the timeout or until the next operation aborts it.
        If First Then
            First = False
            m_State = StateConstants.IDLE
            IdleProc()
        End If
    End Sub
    ''' <summary>
    ''' Shows a listing message, takes the current folder off the refresh list, and asks the session
    ''' to list it again; the rows arrive through ListingComplete.
    ''' </summary>
    Private Sub RefreshCurrentDirectory()
        Dim oStatus(0) As Object
        oStatus(0) = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Listing files..."
        Try
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
            m_SelectedPanel.Text = CStr(oStatus(0))
        Catch ex As Exception
        End Try
        Try
            ' The key is the lower-cased folder; a folder not in the collection throws, and that
            ' exception is ignored.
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
    ''' When this is set, Connect first runs AbortConnection and then clears it.
    ''' </summary>
    Private m_Abort As Boolean
    ''' <summary>
    ''' Holds the worker for m_ConTimeOut seconds, updating the countdown once per second; with the
    ''' default of 900 that is 15 minutes. It leaves early if the session drops, and disconnects
    ''' when the time runs out. Because the thread sleeps here, the next operation finds it in
    ''' WaitSleepJoin and aborts it.
    ''' </summary>
    Private Sub IdleProc()
        Dim oInfo(0) As Object
        Dim oStatus(0) As Object
        Dim time As Integer = 0
        oStatus(0) = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Thread Idle for " & CStr(time) & " Of " & CStr(m_ConTimeOut) & " Sec(s)"
        Try
            m_SelectedPanel.Text = oStatus(0)
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
        Catch ex As Exception
        End Try
        While (time < m_ConTimeOut)
            time = time + 1
            oStatus(0) = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Thread Idle for " & CStr(time) & " Of " & CStr(m_ConTimeOut) & " Sec(s)"
            Try
                m_SelectedPanel.Text = oStatus(0)
                m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
                m_TotalPanel.Width = 0
                m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
                ' A lost session ends the wait at once with an error message instead of counting
                ' to the timeout.
                If (Not (m_FtpSession.IsConnected)) Then
                    m_FtpSession.Disconnect()
                    CallIdle = True
                    Try
                        m_SelectedPanel.Text = "Information Incorrect(or)Error Connecting to remote"
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If

            Catch ex As Exception
            End Try
            System.Threading.Thread.Sleep(1000)
        End While
        Try
            m_SelectedPanel.Text = "DisConnected"
        Catch ex As Exception
        End Try
        ' Timeout reached: the session is closed and CallIdle is restored.
        If (m_FtpSession.IsConnected) Then m_FtpSession.Disconnect() : CallIdle = True
    End Sub
    ''' <summary>
    ''' Creates m_NewDirectory relative to the session's current folder. Failures are swallowed, and
    ''' the view always returns to IDLE.
    ''' </summary>
    Private Sub ProcessMKD()
        Dim oStatus(0) As Object
        Dim oInfo(0) As Object
        Try
        Catch ex As Exception
        End Try
        oStatus(0) = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Creating directory(" & m_NewDirectory & ")..."
        Try
            m_SelectedPanel.Text = oStatus(0)
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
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
    ''' Deletes every selected row, then changes to the folder that holds them and lists it again.
    ''' Any exception skips the remaining steps, but the state is still reset.
    ''' </summary>
    Private Sub ProcessDELE()
        Try
            Dim itemcount As Integer
            Dim dirname As String
            Dim Item As ListViewItem
            Dim oStatus(0) As Object
            ' Make sure we go to the right directory first.
            dirname = CStr(SelectedItems(itemcount).Tag)
            dirname = CStr(IIf(dirname.EndsWith("/"), dirname.TrimEnd("/"), dirname))
            dirname = dirname.Substring(0, dirname.LastIndexOf("/"))
            For itemcount = 0 To SelectedItems.Count - 1
                Item = SelectedItems(itemcount)
                ' Image indexes 1 and 2 are treated as folders (ListingComplete gives directories
                ' index 1) and are removed recursively instead of by DeleteFile.
                If Item.ImageIndex = 1 Or Item.ImageIndex = 2 Then
                    RecursiveDelete(CStr(Item.Tag))
                    Try
                        RemoveCache(Item.SubItems(2).Text)
                    Catch ex As Exception
                    End Try
                    GoTo NextIt
                End If
                oStatus(0) = "Deleting Files " + Item.Text + " please wait....."
                Try
                    m_SelectedPanel.Text = oStatus(0)
                    m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
                    m_TotalPanel.Width = 0
                    m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
                Catch ex As Exception
                End Try
                ' Files are deleted by their displayed name, so the name is resolved against the
                ' session's current folder.
                m_FtpSession.DeleteFile(Item.Text)
NextIt:
            Next

            ' Returns to the parent folder found above so the listing shows what is left.
            m_FtpSession.ChangeDirectory(dirname, False)
            m_FtpSession.RefreshCurrentDirectory()
        Catch
        End Try
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub

    ''' <summary>
    ''' Shows a progress message, then hands the full path to the session's recursive delete.
    ''' </summary>
    Private Sub RecursiveDelete(ByVal fname As String)
        Dim oStatus(0) As Object
        oStatus(0) = "Recursively deleting directory " & fname & "..."
        Try
            m_SelectedPanel.Text = oStatus(0)
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
        Catch ex As Exception
        End Try
        If m_FtpSession.RecursiveDelete(fname) Then
        End If
    End Sub
    ''' <summary>
    ''' Renames each selected row into m_RemotePath, drops moved folders from the path combo, and
    ''' relists the current folder. Any exception stops the loop.
    ''' </summary>
    Private Sub ProcessMOVE()
        Dim oStatus(0) As Object
        oStatus(0) = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Moving files..."
        Try
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
            m_SelectedPanel.Text = CStr(oStatus(0))
        Catch ex As Exception
        End Try

        Try
            ' The target is only queued for refresh if it is already in the combo. Invoke runs
            ' that check on the UI thread.
            Me.Invoke(New DlgAddToRefreshCollection(AddressOf AddItemToRefreshCollection), New Object() {m_RemotePath})

            Dim item As ListViewItem
            For Each item In SelectedItems
                ' New path is the target plus the item name, with a "/" inserted when needed: "/a"
                ' and "x.txt" give "/a/x.txt".
                If Not m_RemotePath.EndsWith("/") Then
                    m_FtpSession.RenameFile(CStr(item.Tag), m_RemotePath & "/" & item.Text)
                Else
                    m_FtpSession.RenameFile(CStr(item.Tag), m_RemotePath & item.Text)
                End If
                ' A moved folder's old path, such as "/a/sub/" for "sub" moved from "/a", no
                ' longer exists, so it is removed from the combo.
                If item.ImageIndex = 1 Or item.ImageIndex = 2 Then
                    Dim FolderPath As String = m_FtpSession.CurrentDirectory
                    If Not FolderPath.EndsWith("/") Then FolderPath = FolderPath & "/"
                    FolderPath = FolderPath & item.Text & "/"
                    m_Parent.CmbRemote.Invoke(New DlgDeleteItemFromRemoteCmb(AddressOf DeleteItemFromRemoteCmb), New Object() {FolderPath})
                End If
            Next
            m_FtpSession.RefreshCurrentDirectory()
        Catch ex As Exception
        End Try
        m_RemotePath = ""
        m_State = StateConstants.IDLE
        IdleProc()
    End Sub
    ''' <summary>
    ''' Renames by the row's old and new text, relative to the current folder; the edited label is
    ''' not reverted if the rename fails.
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
    ''' Reconnects first if needed, then changes folder. The idle wait runs only when CallIdle is
    ''' set.
    ''' </summary>
    Private Sub ProcessCD()
        Dim oStatus(0) As Object
        If Not m_isConnected Then Connect()
        oStatus(0) = "Host:" & m_FtpSession.FtpDetails.Host & Chr(13) & Chr(10) & "Changing directory to " & m_NewDirectory & " ..."
        Try
            m_TotalPanel.AutoSize = StatusBarPanelAutoSize.Spring
            m_TotalPanel.Width = 0
            m_SelectedPanel.AutoSize = StatusBarPanelAutoSize.Contents
            m_SelectedPanel.Text = CStr(oStatus(0))
        Catch ex As Exception
        End Try
        Try
            ' UI callers that reconnect put the combo text in m_directory and get False as the
            ' second argument; worker calls from ChangeDirectory pass m_NewDirectory with True.
            If m_directory = "" Then
                m_FtpSession.ChangeDirectory(m_NewDirectory, True)
            Else
                m_FtpSession.ChangeDirectory(m_directory, False)
            End If
        Catch e As Exception

        End Try
        ' Callers that run ProcessCD on the UI thread clear CallIdle, so the idle wait does not
        ' hold the form for the whole timeout; it is set again for the next change of folder.
        If CallIdle Then
            m_State = StateConstants.IDLE
            IdleProc()
        Else
            CallIdle = True
        End If
    End Sub
    ''' <summary>
    ''' Appends the formatted time as the next subitem, so it must be called right after the size
    ''' column is added.
    ''' </summary>
    Private Sub ParseTimeStamp(ByVal item As FtpItemInfo, ByRef lstitem As ListViewItem)
        lstitem.SubItems.Add(CFtpLog.ParseTimeStamp(item.Timestamp))
    End Sub

    ''' <summary>
    ''' Fills the list with the listed folder (rows: name, size, date, flags; Tag is the full path),
    ''' puts the folder in the path combo and the totals in the status bar. Runs on the UI thread.
    ''' </summary>
    Private Sub m_FtpSession_ListingComplete(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpListingCompleteEventArgs)
        ' Session events can arrive off the UI thread; the handler re-invokes itself on the
        ' control's thread and returns.
        If InvokeRequired Then
            Invoke(New ListingCompleteEventHandler(AddressOf m_FtpSession_ListingComplete), New Object() {sender, e})
            Exit Sub
        End If
        Dim Folders, Files As Integer
        Dim Size As Long
        BeginUpdate()
        Items.Clear()
        ' Folders are listed before files; a Nothing array for either is skipped.
        For Each List As FtpItemInfo() In New FtpItemInfo()() {e.Directory.SubDirectories, e.Directory.Files}
            If Not List Is Nothing Then
                For Each Info As FtpItemInfo In List
                    Dim Item As New ListViewItem(Info.Name)
                    Item.SubItems.Add(CStr(Info.Size))
                    ParseTimeStamp(Info, Item)
                    Item.SubItems.Add(Info.Permission)
                    Item.Tag = Info.Fullpath
                    If Info.IsDirectory Then
                        Item.ImageIndex = 1
                        Folders += 1
                    Else
                        ' File icons are chosen by extension through the shared image list and the
                        ' parent's icon collection.
                        Item.ImageIndex = CCommonMethods.GetIcon(IO.Path.GetExtension(Info.Name), m_ILFiles, m_Parent.IconCollection)
                        Files += 1
                        ' The byte total counts files only; folder sizes are not added.
                        Size += Info.Size
                    End If
                    Items.Add(Item)
                Next
            End If
        Next
        EndUpdate()
        ' The listed folder can be browsed and, unless a file is to be picked, confirmed.
        m_Parent.LvRemote.Enabled = True
        If Not m_Parent.SelectFile Then m_Parent.BtnOk.Enabled = True
        m_Parent.AddItemToRemoteCmb(e.Directory.Fullpath)
        SetRemoteStatus("Total: " & Folders & " Folder(s) and " & Files & " File(s) with " & Size & " bytes")
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Must run before any other member: it stores the parent form, panels and image list, creates
    ''' the session, hooks ListingComplete and builds the context menu.
    ''' </summary>
    Public Overloads Sub Initilize(ByVal Parent As System.Windows.Forms.Form, ByVal SelectedPanel As StatusBarPanel, ByVal TotalPanel As StatusBarPanel, ByRef ilFiles As ImageList)
        m_Parent = CType(Parent, FormScheduler)


        m_ILFiles = ilFiles
        m_State = StateConstants.IDLE
        m_FtpSession = New CFtpLibrary2.FtpClient.CFtpMainThread
        AddHandler m_FtpSession.ListingComplete, AddressOf m_FtpSession_ListingComplete
        ' Needs the session created just above, because it sets the session's timeout.
        UpdateTimeoutValues()
        Me.m_SelectedPanel = SelectedPanel
        Me.m_TotalPanel = TotalPanel
        Me.CreateMenuItems()

        Me.LargeImageList = m_ILFiles
        Me.SmallImageList = m_ILFiles
    End Sub

    ''' <summary>
    ''' Resets the values to fixed defaults: a 900 s idle timeout, a 5 s login delay and 3 login
    ''' retries. This overwrites any values set through the properties.
    ''' </summary>
    Public Sub UpdateTimeoutValues()
        m_ConTimeOut = 900
        m_DelayLoginRetry = 5
        m_TotalLoginRetries = 3
        m_FtpSession.ConnectionTimeOut = m_ConTimeOut
    End Sub

    ''' <summary>
    ''' Builds the owner-drawn context-menu items and attaches them as this control's context menu.
    ''' </summary>
    Private Sub CreateMenuItems()
        '***********Start of Menu Options for Remote List View**************
        Me.MIRemoteDelete = New MELDEMEX.CMenu
        Me.MIRemoteDelete.Enabled = True
        Me.MIRemoteDelete.ImageIndex = 8
        Me.MIRemoteDelete.ImageList = Me.m_ILMenuImages
        Me.MIRemoteDelete.Index = -1
        Me.MIRemoteDelete.MergeOrder = 2
        Me.MIRemoteDelete.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteDelete.OwnerDraw = True
        Me.MIRemoteDelete.ShowShortcut = False
        Me.MIRemoteDelete.Text = "D&elete selected item(s)"
        Me.MIRemoteCreateDirectory = New MELDEMEX.CMenu
        Me.MIRemoteCreateDirectory.Enabled = True
        Me.MIRemoteCreateDirectory.ImageIndex = 4
        Me.MIRemoteCreateDirectory.ImageList = Me.m_ILMenuImages
        Me.MIRemoteCreateDirectory.Index = -1
        Me.MIRemoteCreateDirectory.MergeOrder = 3
        Me.MIRemoteCreateDirectory.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteCreateDirectory.OwnerDraw = True
        Me.MIRemoteCreateDirectory.Text = "&Create directory"
        Me.MIRemoteRename = New MELDEMEX.CMenu
        Me.MIRemoteRename.Enabled = True
        Me.MIRemoteRename.ImageIndex = -1
        Me.MIRemoteRename.ImageList = Nothing
        Me.MIRemoteRename.Index = -1
        Me.MIRemoteRename.MergeOrder = 4
        Me.MIRemoteRename.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteRename.OwnerDraw = True
        Me.MIRemoteRename.Text = "&Rename File/Directory"
        Me.MIRemoteRefreshDirectory = New MELDEMEX.CMenu
        Me.MIRemoteRefreshDirectory.Enabled = True
        Me.MIRemoteRefreshDirectory.ImageIndex = 5
        Me.MIRemoteRefreshDirectory.ImageList = Me.m_ILMenuImages
        Me.MIRemoteRefreshDirectory.Index = -1
        Me.MIRemoteRefreshDirectory.MergeOrder = 6
        Me.MIRemoteRefreshDirectory.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteRefreshDirectory.OwnerDraw = True
        Me.MIRemoteRefreshDirectory.Text = "Re&fresh directory"
        Me.MIRemoteSep3 = New MELDEMEX.CMenu
        Me.MIRemoteSep3.ImageIndex = -1
        Me.MIRemoteSep3.ImageList = Nothing
        Me.MIRemoteSep3.Index = -1
        Me.MIRemoteSep3.MergeOrder = 1
        Me.MIRemoteSep3.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteSep3.OwnerDraw = True
        Me.MIRemoteSep3.Text = "-"
        Me.MIRemoteMoveToParentFolder = New MELDEMEX.CMenu
        Me.MIRemoteMoveToParentFolder.ImageIndex = -1
        Me.MIRemoteMoveToParentFolder.ImageList = Nothing
        Me.MIRemoteMoveToParentFolder.Index = -1
        Me.MIRemoteMoveToParentFolder.MergeOrder = 1
        Me.MIRemoteMoveToParentFolder.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteMoveToParentFolder.OwnerDraw = True
        Me.MIRemoteMoveToParentFolder.Text = "Move to parent directory"
        '************End of Menu Options for Remote List View*******************
        CMListView = New ContextMenu
        ' This array sets the menu order: delete, create, rename, separator, parent folder,
        ' refresh.
        CMListView.MenuItems.AddRange(New MenuItem() {Me.MIRemoteDelete, Me.MIRemoteCreateDirectory, Me.MIRemoteRename, Me.MIRemoteSep3, MIRemoteMoveToParentFolder, Me.MIRemoteRefreshDirectory})
        Me.ContextMenu = CMListView
    End Sub

    ''' <summary>
    ''' Returns the session's folder with a trailing "/", or "" when not connected.
    ''' </summary>
    Public Function GetCurrentDirectory() As String
        If m_isConnected Then
            Dim dir As String = m_FtpSession.CurrentDirectory
            If Not dir.EndsWith("/") Then dir = dir & "/"
            Return dir
        End If
        Return ""
    End Function

    Public Function GetBookMark() As String
        Return m_BookMark
    End Function

    ''' <summary>
    ''' Aborts the worker only when its state is exactly Background plus WaitSleepJoin (4 + 32 =
    ''' 36), as while it sleeps in IdleProc or Connect. It then starts AbortConnection on a new
    ''' high-priority background thread.
    ''' </summary>
    Public Sub Abort()
        If (Not m_Thread Is Nothing) Then
            If m_Thread.IsAlive Then
                If m_Thread.ThreadState = System.Threading.ThreadState.Background + System.Threading.ThreadState.WaitSleepJoin Then
                    m_Thread.Abort()
                ElseIf m_Thread.ThreadState = System.Threading.ThreadState.Background Then
                End If
            End If
        End If
        m_Thread = New System.Threading.Thread(AddressOf AbortConnection)
        m_Thread.IsBackground = True
        m_Thread.Priority = System.Threading.ThreadPriority.Highest
        m_Thread.Start()
    End Sub


    ''' <summary>
    ''' Starts a fresh connection for the bookmark on a new background worker and marks it as the
    ''' first connection.
    ''' </summary>
    Public Sub Connect(ByVal Bookmark As String)
        m_State = StateConstants.BUSY
        If (Not m_Thread Is Nothing) Then
            ' ThreadState.Running is 0, so the second test is true whatever the state, and any
            ' existing worker has Abort called on it.
            If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
               m_Thread.Abort()
        End If
        m_BookMark = Bookmark
        First = True
        m_Thread = New System.Threading.Thread(AddressOf Connect)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub
    Public Sub Disconnect()
        Abort()
    End Sub
    ''' <summary>
    ''' F5 and the refresh menu call this. When disconnected it first reconnects on the calling
    ''' thread through ProcessCD, using the combo text as the folder.
    ''' </summary>
    Public Sub RefreshList()
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        ' Does nothing unless the view is IDLE and connected.
        If (m_State = StateConstants.IDLE And m_isConnected) Then
            m_State = StateConstants.BUSY
            If (Not m_Thread Is Nothing) Then
                If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
                   m_Thread.Abort()
            End If
            m_State = StateConstants.BUSY
            m_Thread = New System.Threading.Thread(AddressOf RefreshCurrentDirectory)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If

    End Sub

    ''' <summary>
    ''' Asks for a folder name; Cancel leaves everything unchanged. The name is created relative to
    ''' the current folder.
    ''' </summary>
    Public Sub CreateDirectory()
        Dim Dlg As New FrmInput
        Dlg.Text = "Create Directory"
        Dlg.TxtMessage.Text = "Enter the name of the directory."
        If Dlg.ShowDialog = DialogResult.OK Then
            If Not m_isConnected Then
                CallIdle = False
                m_directory = m_Parent.CmbRemote.Text
                ProcessCD()
                m_directory = ""
            End If
            If (m_State = StateConstants.IDLE And m_isConnected) Then

                m_State = StateConstants.BUSY
                If (Not m_Thread Is Nothing) Then
                    If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
                       m_Thread.Abort()
                End If
                m_NewDirectory = Dlg.TxtResult.Text
                m_State = StateConstants.BUSY
                m_Thread = New System.Threading.Thread(AddressOf ProcessMKD)
                m_Thread.IsBackground = True
                m_Thread.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With nothing selected it only shows a message.
    ''' </summary>
    Public Sub Delete()
        If Me.SelectedItems.Count = 0 Then System.Windows.Forms.MessageBox.Show("No file(s) or directory(s) selected.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If (m_State = StateConstants.IDLE And m_isConnected) Then
            m_State = StateConstants.BUSY
            If (Not m_Thread Is Nothing) Then
                If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
                   m_Thread.Abort()
            End If
            m_State = StateConstants.BUSY
            ' The confirmation comes after the old worker was aborted; answering No returns the
            ' view to IDLE without deleting.
            If MsgBox("Are you sure you want to delete the selected items?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete") = MsgBoxResult.No Then m_State = StateConstants.IDLE : Exit Sub
            m_Thread = New System.Threading.Thread(AddressOf ProcessDELE)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub


    ''' <summary>
    ''' Only starts editing a label, and only for exactly one selected row; the rename itself
    ''' happens in OnAfterLabelEdit.
    ''' </summary>
    Public Sub Rename()
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If (m_State = StateConstants.IDLE And m_isConnected) Then
            If Me.SelectedItems.Count = 1 Then Me.SelectedItems(0).BeginEdit()
        End If
    End Sub


    ''' <summary>
    ''' When connected, the folder is passed as given, such as ".." from Backspace. When
    ''' disconnected, the combo text is prefixed and Connect runs on the calling thread.
    ''' </summary>
    Public Sub ChangeDirectory(ByVal directory As String)
        m_NewDirectory = ""
        If Not m_isConnected Then CallIdle = True : m_NewDirectory = m_Parent.CmbRemote.Text : Connect() : m_directory = ""
        If (m_State = StateConstants.IDLE And m_isConnected) Then
            m_State = StateConstants.BUSY
            If (Not m_Thread Is Nothing) Then
                If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
                   m_Thread.Abort()
            End If
            ' For example, combo text "/pub/" and folder "docs" give "/pub/docs"; the slash must
            ' already be in the combo text.
            m_NewDirectory = m_NewDirectory + directory
            m_State = StateConstants.BUSY
            m_Thread = New System.Threading.Thread(AddressOf ProcessCD)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Stores the current folder, or the folder plus the first selected name (for example, "/a" and
    ''' "f" give "/a/f"), in SelectedPath. In SelectFile mode exactly one row must be selected,
    ''' otherwise the path is Nothing.
    ''' </summary>
    Public Sub CopyPath()
        Dim path As String
        Try
            If Not m_Parent.SelectFile Then
                If Me.SelectedItems.Count = 0 Then
                    path = m_FtpSession.CurrentDirectory
                    'No file or dir selected so the currrent dir path.
                Else
                    path = m_FtpSession.CurrentDirectory
                    If Not path.EndsWith("/") Then path = path + "/"
                    path = path + Me.SelectedItems(0).Text
                End If
            Else
                If Me.SelectedItems.Count = 1 Then
                    path = m_FtpSession.CurrentDirectory
                    If Not path.EndsWith("/") Then path = path & "/"
                    path = path & Me.SelectedItems(0).Text
                End If
            End If
            m_SelectedPath = path

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only paths already in the combo are queued. A second Add with the same lower-cased key
    ''' throws and is ignored, so each path is queued once.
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
    ''' Does nothing while disconnected.
    ''' </summary>
    Public Sub RemoveCache(ByVal path As String)
        If m_isConnected Then m_FtpSession.RemoveCache(path)
    End Sub
    Dim m_SelectedPath As String
    Public ReadOnly Property SelectedPath() As String
        Get
            Return m_SelectedPath
        End Get

    End Property

    ''' <summary>
    ''' Asks for confirmation only when rows are selected. With no selection the move worker still
    ''' runs, moves nothing and relists the folder.
    ''' </summary>
    Public Sub MoveSelected(ByVal path As String)

        If Me.SelectedItems.Count > 0 Then
            If System.Windows.Forms.MessageBox.Show("Are you sure you want to move the selected items to " & path, "ZALVETIA FTP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
            Try

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information)
            End Try
        End If
        If Not m_isConnected Then
            CallIdle = False
            m_directory = m_Parent.CmbRemote.Text
            ProcessCD()
            m_directory = ""
        End If
        If (m_State = StateConstants.IDLE And m_isConnected) Then
            m_State = StateConstants.BUSY
            If (Not m_Thread Is Nothing) Then
                If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
                   m_Thread.Abort()
            End If
            m_RemotePath = path
            m_State = StateConstants.BUSY
            m_Thread = New System.Threading.Thread(AddressOf ProcessMOVE)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If


    End Sub
    ''' <summary>
    ''' Starts sorted by the first column, ascending.
    ''' </summary>
    Public Sub New()
        Me.ListViewItemSorter = New CFtpLvSortOrder(0, SortOrder.Ascending, CFtpLvSortOrder.SortType.SortGeneral)
        m_isConnected = False
    End Sub

    ''' <summary>
    ''' The sorter uses the current direction, and the direction is then flipped, so the next click
    ''' on any column sorts the other way.
    ''' </summary>
    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        BeginUpdate()
        Me.ListViewItemSorter = New CFtpLvSortOrder(e.Column, Sorting, e.Column)

        If Sorting = SortOrder.Ascending Then
            Sorting = SortOrder.Descending
        Else
            Sorting = SortOrder.Ascending
        End If

        EndUpdate()
    End Sub
    ''' <summary>
    ''' F5 refreshes, Backspace goes to "..", Ctrl+A selects every row, F2 edits the first selected
    ''' label, and Delete removes the selection.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F5 Then RefreshList()
        If e.KeyCode = Keys.Back Then ChangeDirectory("..")
        If e.KeyCode = Keys.A And e.Modifiers = Keys.Control Then
            Dim item As ListViewItem
            For Each item In Items
                item.Selected = True
            Next
        End If
        If e.KeyCode = Keys.F2 And SelectedItems.Count > 0 Then
            Me.SelectedItems(0).BeginEdit()
        End If
        If e.KeyCode = Keys.Delete And SelectedItems.Count > 0 Then Me.Delete()
    End Sub
    ''' <summary>
    ''' Label is Nothing when the edit is cancelled, and then nothing happens.
    ''' </summary>
    Protected Overrides Sub OnAfterLabelEdit(ByVal e As System.Windows.Forms.LabelEditEventArgs)
        If Not e.Label Is Nothing Then
            ' An unchanged or empty name cancels the edit, so the row keeps its old text.
            If e.Label <> Items(e.Item).Text And e.Label <> "" Then
                If Not m_isConnected Then
                    CallIdle = False
                    m_directory = m_Parent.CmbRemote.Text
                    ProcessCD()
                    m_directory = ""
                End If
                If (m_State = StateConstants.IDLE And m_isConnected) Then
                    m_State = StateConstants.BUSY
                    If (Not m_Thread Is Nothing) Then
                        If ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin) Or ((m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then _
                           m_Thread.Abort()
                    End If
                    m_State = StateConstants.BUSY
                    m_OldName = Items(e.Item).Text
                    m_NewName = e.Label
                    m_Thread = New System.Threading.Thread(AddressOf ProcessRENAME)
                    m_Thread.IsBackground = True
                    m_Thread.Start()
                End If
            Else
                e.CancelEdit = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables OK until ListingComplete enables it again, then changes into the single selected
    ''' row by name.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        If SelectedItems.Count = 1 Then
            m_Parent.BtnOk.Enabled = False

            ChangeDirectory(SelectedItems(0).Text)

        End If
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter behaves like a double-click.
        If e.KeyCode = Keys.Enter Then OnDoubleClick(e)
    End Sub
#End Region


End Class
