Imports Scripting

Imports System.DateTime
Imports System.Threading
Imports System.IO
Imports CFtpLibrary2.Common
Imports CFtpLibrary2.FtpClient
Imports CFtpLibrary2.Core
Imports WindowsUtilities.FileSystemUtilities

Imports System.Xml
Imports FTP_CoreTMLog

Imports Ftp_Corecrypto

Partial Public Class CFtpThread
    Private WithEvents m_FtpSession As CFtpLibrary2.FtpClient.CFtpTransferThread
    Private m_ListItem As ListViewItem
    Private m_Thread As Thread
    Private m_TransferPercent As Integer
    Private m_Panel As CFtpPanel
    Private m_ILScheduler As ImageList
    Private m_Parent As FrmScheduler
    Private m_TransferSpeed As Double
    Private m_PrevTime As DateTime
    Private m_TransferStarted As Boolean
    Private m_ConTimeOut As Integer
    Private m_IdlTimeOut As Integer
    Private m_DelayLoginRetry As Integer
    Private m_TotalLoginRetries As Integer
    Private m_ConnectionRetry As Integer
    Private m_FailureRetry As Integer
    ''' <summary>
    ''' With the default of 1, an item gets one attempt before it is reported as failed.
    ''' </summary>
    Private m_MaxAttempts As Integer = 1
    Private m_LvFindItem As New CListviewFindItem

    '// Append File Locking
    Public Shared AppendLock As Object = "Testing"

    Dim m_SerializeItemToFile As Boolean

    '// Property to set the max attempt the downloading/ uploading able to be
    ' perform before reporting failure
    Public Property MaxAttempts() As Integer
        Get
            Return m_MaxAttempts
        End Get
        Set(ByVal Value As Integer)
            m_MaxAttempts = Value
        End Set
    End Property

    Public Property ConnectionTimeOut() As Integer
        Get
            Return m_ConTimeOut
        End Get
        Set(ByVal Value As Integer)
            m_ConTimeOut = Value
        End Set
    End Property

    Public Property IdleTimeOut() As Integer
        Get
            Return m_IdlTimeOut
        End Get
        Set(ByVal Value As Integer)
            m_IdlTimeOut = Value
        End Set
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

    Private m_CancellingTransfer As Boolean
    Dim is_Numeric As Boolean = False

    ''' <summary>
    ''' Transfer speed is in KB/s.
    ''' </summary>
    Public ReadOnly Property TranferSpeed() As Double
        Get
            Return m_TransferSpeed
        End Get
    End Property

    Public Sub New(ByVal IL As ImageList, ByVal Parent As Form, ByVal ThreadPnl As Panel)
        m_Parent = Parent
        m_ILScheduler = IL
        m_State = StateConstants.IDLE
        m_FtpSession = New CFtpLibrary2.FtpClient.CFtpTransferThread
        m_Panel = ThreadPnl
        ' The panel's window is made here, on the UI thread, so that the workers' Invoke calls run there
        ' (Mono would make it on the first worker thread, and Invokes from a later worker would hang).
        Dim PanelWindow As IntPtr = ThreadPnl.Handle
        UpdateTimeoutValues()

        ' The panel's context menu holds the "Cancel thread" entry, which calls
        ' CancelTransfer(False).
        CMThrd = New ContextMenu
        CMIThrd = New System.Windows.Forms.MenuItem("Cancel thread")
        CMThrd.MenuItems.Add(CMIThrd)
        ThreadPnl.ContextMenu = CMThrd
    End Sub

    Enum StateConstants
        BUSY
        IDLE
    End Enum

    Dim m_State As StateConstants
    Public ReadOnly Property State()
        Get
            Return m_State
        End Get
    End Property

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '%    Name:            Abort
    '%    Parameters:
    '%    Returns: 
    '%    Description:      Aborts the thread
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Public Sub Abort()
        If Not m_Thread Is Nothing Then
            If m_Thread.IsAlive Then
                m_Thread.Abort()
            End If
        End If
        ' Invoke throws if the panel's handle is gone, and that failure is ignored so the session
        ' still disconnects. It is posted, not waited for: Abort runs on the UI thread too (Cancel
        ' thread, closing), where a waiting Invoke never returns.
        Dim pbVal(0) As Object
        Try
            pbVal(0) = False
            m_Panel.BeginInvoke(New PanelDelegate(AddressOf ShowPanel), pbVal)
        Catch ex As Exception
        End Try
        If m_FtpSession.IsConnected Then
            ' A running transfer is aborted before disconnecting.
            If m_FtpSession.IsBusy Then
                m_FtpSession.Abort()
            End If
            m_FtpSession.Disconnect()
        End If

        m_ListItem = Nothing
        ' After Abort the instance reports IDLE with no current item.
        m_State = StateConstants.IDLE
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '%    Name:            CheckForFiles
    '%    Parameters:      None.
    '%    Returns: 
    '%    Description:     Checks if the thread needs to process a file from the queue.
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Public Sub CheckForFiles()
        Try
            m_Parent.LVQueue.Invoke(New CheckDelegate(AddressOf GetItem))
        Catch ex As Exception
        End Try
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '%    Name:            GetItem
    '%    Parameters:      None.
    '%    Returns: 
    '%    Description:     Gets an item from the queue
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub GetItem()

        Dim pbVal(0) As Object
        Dim liTemp As Long = 0
        Dim chrTemp, chrFind As Char
        Dim arrTemp() As String

        ' GetItem runs on the queue list view's UI thread through CheckForFiles.
        If m_Parent.LVQueue.Items.Count > 0 Then
            ' The head of the queue is taken first and then removed. An empty queue leaves the
            ' state unchanged.
            m_ListItem = m_Parent.LVQueue.Items(0)
            SyncLock m_Parent.LVQueue
                m_Parent.LVQueue.Items.RemoveAt(0)
            End SyncLock

            m_Parent.UpdateStatus()
            is_Numeric = False

            If m_ListItem Is Nothing Then
                Exit Sub
            End If
            If IsNumeric(m_ListItem.Tag) And m_ListItem.ImageIndex = 2 Then
                chrFind = "/"
                For Each chrTemp In m_ListItem.SubItems(2).Text
                    If chrTemp = chrFind Then
                        liTemp = liTemp + 1
                    End If
                Next
                ReDim arrTemp(liTemp)
                arrTemp = m_ListItem.SubItems(2).Text.Split(chrFind)
                ' Length - 2 is the index of the file's parent folder. With Length 5, a Tag of 4
                ' gives 3 < 4, so Tag becomes "".
                If arrTemp.Length - 2 < CInt(m_ListItem.Tag) Then
                    m_ListItem.Tag = ""
                Else
                    ' The numeric Tag counts folder levels up from the file's parent. For
                    ' "/a/b/c/f.txt" Split gives "", a, b, c, f.txt (Length 5), so Tag 0 picks "c"
                    ' and Tag 1 picks "b". A Tag larger than Length - 2 leaves Tag empty.
                    m_ListItem.Tag = arrTemp(arrTemp.Length - 2 - CInt(m_ListItem.Tag))
                End If
                is_Numeric = True
            End If
            ' This flag is released in ProcessItem only after a successful folder creation.
            If m_ListItem.ImageIndex = 7 Then
                m_Parent.TBBIdle.Pushed = True
            End If

            m_State = StateConstants.BUSY
            ' A thread left from the previous item may still be counting down in IdleProc, in
            ' Sleep and so in WaitSleepJoin. It is aborted so the new item gets its own thread.
            If Not m_Thread Is Nothing Then
                If (m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin Or (m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running Then
                    m_Thread.Abort()
                End If
            End If
            m_Thread = New Thread(AddressOf ProcessItem)
            m_Thread.IsBackground = True
            m_Thread.Start()
        End If

    End Sub

    Private Delegate Sub IsProcessDelegate(ByVal is_Numeric As Boolean)

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '%    Name:            ProcessItem
    '%    Description:     Processes the current item of the queue
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub ProcessItem()
        Dim prsuccess As Boolean
        Dim arrLogRecords() As LogRecordSet
        Dim pbVal(0) As Object
        Dim pbItem(0) As Object
        Dim strTemp As String
        Dim strLogFolder As String
        Dim liTemp As Integer

        ' This is a local copy because GetItem resets the shared field when it hands out the next
        ' item, possibly while this thread is still running.
        Dim is_Numeric As Boolean
        is_Numeric = Me.is_Numeric

        Try
            strTemp = m_ListItem.Tag
            strLogFolder = m_ListItem.Tag
        Catch
            strTemp = ""
            strLogFolder = ""
        End Try
        '// Enable the panel
        Try
            pbVal(0) = True
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), pbVal)
        Catch ex As Exception
        End Try
        m_ConnectionRetry = 0
        m_FailureRetry = 0

        '// Set the color to blue as the thread starts to exeucte
        pbVal(0) = Brushes.Blue
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf SetPanelProgressColor), pbVal)
        Catch ex As Exception

        End Try

        ' The loop ends only when prsuccess is True or m_FailureRetry reaches m_MaxAttempts. While
        ' the session stays disconnected nothing here raises m_FailureRetry. Only
        ' m_FtpSession_ErrorOccured does, and it jumps straight to m_MaxAttempts once the login
        ' retries are used up.
        Do
            ' An open connection is reused only when it belongs to the same bookmark. IdleProc
            ' keeps the session connected during its countdown, so the next item for that bookmark
            ' skips the reconnect.
            If m_FtpSession.FtpDetails.Bookmark <> m_ListItem.Text Or Not m_FtpSession.IsConnected Then
                m_FtpSession.FtpDetails = New CFtpLibrary2.Common.CFtpDetails(m_ListItem.Text)
                m_ConnectionRetry += 1
                If m_FtpSession.IsConnected Then
                    m_FtpSession.Disconnect()
                End If
                m_FtpSession.Connect()
            End If
            If Not m_FtpSession.IsConnected Then
                If m_ConnectionRetry < m_TotalLoginRetries Then
                    '// Wait before re initiating a login connection
                    pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Waiting for next login attempt"
                    Try
                        m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                    Catch ex As Exception
                    End Try
                    ' LoginRetryDelay is in seconds.
                    System.Threading.Thread.Sleep(m_DelayLoginRetry * 1000)
                End If
            Else
                '// Set the image within the panel
                Try
                    pbVal(0) = m_ILScheduler.Images(m_ListItem.ImageIndex)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), pbVal)
                Catch ex As Exception
                End Try
                Select Case m_ListItem.ImageIndex
                    Case 0
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Exploring remote directory " & m_ListItem.SubItems(2).Text & " for download."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch ex As Exception
                        End Try
                        Dim strLocalPath As String
                        strLocalPath = m_ListItem.SubItems(1).Text
                        Try
                            m_IsManualDownload = CBool(m_ListItem.SubItems(5).Text)
                        Catch ex As Exception
                            m_IsManualDownload = False
                        End Try
                        ' Both outcomes set prsuccess, so a folder download makes one pass per
                        ' queue item and a failure only raises the counter.
                        If m_FtpSession.DownloadFolder(m_ListItem.SubItems(2).Text, strLocalPath, strTemp, m_IsManualDownload) Then
                            prsuccess = True
                            '// Set it to idle whatever happens, is it correct cant find a way to cancel files once you press cancel
                        Else
                            prsuccess = True
                            m_FailureRetry = m_FailureRetry + 1
                        End If

                    Case 1
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Preparing local directory " & m_ListItem.SubItems(1).Text & " for upload."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch ex As Exception
                        End Try
                        ' Both outcomes set prsuccess, so a folder upload makes one pass per queue
                        ' item and a failure only raises the counter.
                        If m_FtpSession.UploadFolder(m_ListItem.SubItems(1).Text, m_ListItem.SubItems(2).Text) = True Then
                            prsuccess = True
                            '// Set it to idle whatever happens, is it correct cant find a way to cancel files once you press cancel
                            Try
                                m_Parent.Invoke(New CheckForRefreshDelegate(AddressOf CheckForRefreshNeeded), m_ListItem)
                            Catch ex As Exception
                            End Try
                        Else
                            prsuccess = True
                            m_FailureRetry = m_FailureRetry + 1
                        End If
                    Case 2, 14 '//Case 14 is just a file that we have been asked to download then delete so we have to take the same process of normal downloading, but delete it from the ftp server once downloaded which required the same code as case 2
                        pbVal(0) = True
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanelProgress), pbVal)
                        Catch ex As Exception
                        End Try
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Downloading file " & m_ListItem.SubItems(2).Text & "."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        m_TransferStarted = True
                        m_PrevTime = Now
                        Dim strLocalPath As String
                        strLocalPath = m_ListItem.SubItems(1).Text
                        If is_Numeric Then '// For selected dir so we get it from the root for the file
                            m_FtpSession.ExplorePath("", strLocalPath, strTemp)
                            If strTemp <> "" Then
                                strLocalPath = Path.Combine(strLocalPath, strTemp)
                                strTemp = ""
                            End If
                        Else
                            ' A Tag ending in "-" means the local folder is used as is, without
                            ' exploring the remote path.
                            If strTemp.EndsWith("-") = False Then
                                m_FtpSession.ExplorePath(m_ListItem.SubItems(2).Text, strLocalPath, strTemp)
                                If strTemp <> "" Then
                                    strLocalPath = Path.Combine(strLocalPath, strTemp)
                                    strTemp = ""
                                End If
                                strLocalPath = strLocalPath.Substring(0, strLocalPath.Length)
                            End If
                        End If
                        Dim outputfilename As String
                        If m_FtpSession.DownloadFile(m_ListItem.SubItems(2).Text, strLocalPath, CLng(m_ListItem.SubItems(3).Text), outputfilename) Then
                            ' The remote file is deleted only after DownloadFile reports success.
                            If m_ListItem.ImageIndex = 14 Then
                                Me.m_FtpSession.DeleteFile(m_ListItem.SubItems(2).Text)
                            End If
                            '// Log the file if set
                            Dim objLog As New ClsTMLog
                            Dim strExt As String
                            Dim strFname As String
                            Dim strLocalFileName As String
                            Dim strLocalFileNameNoEnc As String
                            strLocalFileName = outputfilename
                            strExt = Path.GetExtension(strLocalFileName)
                            strFname = Path.GetFileName(strLocalFileName)
                            strLocalFileNameNoEnc = outputfilename
                            m_ListItem.Tag = outputfilename


                            '//Have to decrypt the file first and mention the decrypted filename only in the log but make it the strfilename in all other cases;
                            '  The decrytion module no longer deletes the encrypted file but leaves it upto the trasnfer thread to delete the file
                            Try

                                If strExt.ToLower = ".enc" Then
                                    If m_FtpSession.FtpDetails.IsDecrypt Then
                                        Dim strPassword As String
                                        strPassword = m_FtpSession.FtpDetails.EncOrDecPassword
                                        ' Only the stored value is tested for emptiness. It is
                                        ' decrypted with DecryptString before it is used as the
                                        ' file password.
                                        If strPassword <> "" Then
                                            pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Decrypting file " & strLocalFileName & "."
                                            Try
                                                m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                                            Catch ex As Exception
                                            End Try
                                            ' strExt equals ".enc" in any case here, so dropping 4
                                            ' characters removes exactly the extension.
                                            ' "data.csv.ENC" becomes "data.csv" in the temp
                                            ' folder.
                                            strLocalFileNameNoEnc = System.IO.Path.Combine(System.IO.Path.GetTempPath, strFname.Substring(0, strFname.Length - 4))
                                            strPassword = CBookmarkSite.EncOrDecObj.DecryptString(m_FtpSession.FtpDetails.EncOrDecPassword, "<encryption-key>")
                                            If CCryptography.DecryptFile(strLocalFileName, strPassword, strLocalFileNameNoEnc, False) Then
                                                strFname = CBookmarkSite.EncOrDecObj.fso.GetFileName(strLocalFileNameNoEnc)
                                                Dim strFnameNew As String
                                                strFnameNew = System.IO.Path.Combine(m_ListItem.SubItems(1).Text, strFname)
                                                ' File.Move throws when the target exists, so the
                                                ' target either gets a unique name (TrasferAction
                                                ' Rename) or the existing file is deleted first.
                                                If CConnectionSettings.TrasferAction = FtpTransferAction.Rename Then
                                                    strFnameNew = CFtpLog.GetUniqueFilename(strFnameNew)
                                                Else
                                                    If File.Exists(strFnameNew) Then
                                                        File.Delete(strFnameNew)
                                                    End If
                                                End If
                                                File.Move(strLocalFileNameNoEnc, strFnameNew)
                                                m_ListItem.Tag = strFnameNew
                                                strLocalFileNameNoEnc = strFnameNew
                                            Else
                                                ' If decryption fails, the encrypted file's name is
                                                ' what gets logged.
                                                strLocalFileNameNoEnc = strLocalFileName
                                                'Continue that is the file is not decrypted
                                            End If
                                        Else
                                            strLocalFileNameNoEnc = strLocalFileName
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                'do noting the file is not decrypted 
                            End Try
                            Try
                                If Not CLogSettings.GetNoLog4Downlaod() Then
                                    Dim strdt As String
                                    ' An empty remote timestamp falls back to now, so Date.Parse
                                    ' below always gets a value. It parses with the current
                                    ' culture.
                                    strdt = m_FtpSession.GetFileCreateTime(m_ListItem.SubItems(2).Text)
                                    If strdt = "" Then
                                        strdt = Now.ToString
                                    End If
                                    If (GetAttr(strLocalFileNameNoEnc) And FileAttribute.Directory) <> FileAttribute.Directory Then
                                        ' AppendLock is Shared, so download log writes from every
                                        ' CFtpThread instance are serialized here.
                                        SyncLock AppendLock
                                            'Only append if it is wasnt a directory, and if a folder was created with same name user wont be able to see or follow that folder
                                            objLog.SetTempLogPath(CLogSettings.GetLog_Download())
                                            liTemp = 0
                                            ' TrimEnd removes every trailing "-", so "Reports--"
                                            ' becomes "Reports".
                                            If strLogFolder.EndsWith("-") Then ' Means user only wanted to find stuff with that extension from server, so we use the local path from the local folder selected for adding new path
                                                strLogFolder = strLogFolder.TrimEnd("-")
                                            ElseIf strLogFolder = "" Then
                                                ' With no Tag the log folder is the last segment of
                                                ' the local folder. "C:\Data\In\" becomes "In".
                                                strLogFolder = m_ListItem.SubItems(1).Text.TrimEnd("\")
                                                strLogFolder = strLogFolder.Substring(strLogFolder.LastIndexOf("\") + 1)
                                            End If
                                            objLog.AddNewLogRecord("0", strFname, strLogFolder, "", strLocalFileNameNoEnc, Date.Parse(strdt), Now.ToString, m_ListItem.Text & m_ListItem.SubItems(2).Text, "0")
                                            '//Set all previous records as sucessful (3) to ensure future references are consistent
                                            Dim lngLastSucessfullRec As Long
                                            lngLastSucessfullRec = objLog.GetTMLastSucessRec
                                            objLog.LoadLogRecords(arrLogRecords)
                                            '// Find the first location of the last sucessfull record
                                            For liTemp = 0 To UBound(arrLogRecords)
                                                If arrLogRecords(liTemp).RecNo = lngLastSucessfullRec Then
                                                    Exit For
                                                End If
                                            Next
                                            If liTemp > UBound(arrLogRecords) Then
                                                lngLastSucessfullRec = -1
                                            End If
                                            ' Only the leading run of records is marked, up to the
                                            ' first RecNo above the last successful one, so the
                                            ' records are expected in ascending RecNo order. With
                                            ' -1 the first record already stops the loop and
                                            ' nothing is marked.
                                            For liTemp = 0 To UBound(arrLogRecords)
                                                If arrLogRecords(liTemp).RecNo > lngLastSucessfullRec Then ' > or >=, as the last downloaded item would have been added with the same rec id, but we have to reset it.
                                                    Exit For
                                                End If
                                                arrLogRecords(liTemp).Status = "3"
                                            Next
                                            objLog.UpdateLogRecords(arrLogRecords)
                                            objLog.LoadLogRecords(arrLogRecords)
                                            ' A UBound of 0 means exactly one record remains after
                                            ' the update.
                                            If UBound(arrLogRecords) = 0 Then
                                                '// Log has been emptied and if the computer crashed and the users new file had the same rec name then it may be not downloaded
                                                CLogSettings.SetNextRecNumber(0)
                                            End If
                                        End SyncLock
                                    End If
                                    objLog.TakePemissions2Write(False)
                                Else
                                    'Do not add to log nor delete the file, so if action is delete then ignore instruction to delete the file
                                    prsuccess = False
                                    m_FailureRetry = m_FailureRetry + 1
                                End If
                            Catch ex As Exception
                                CFtpLog.LogMessage(ex.Source & "  " & ex.HelpLink & "   " & ex.Message, "CFTP Thread class,Processitem Funtion,Download case")
                            End Try

                            pbItem(0) = m_ListItem
                            ' m_ListItem is cleared before the hand-off so a later ErrorOccured no
                            ' longer sees this item and cannot also add it to the failures list.
                            m_ListItem = Nothing
                            Try
                                m_Parent.LVDownloads.Invoke(New AddItemDelegate(AddressOf AddItemToDownloads), pbItem)
                            Catch ex As Exception
                            End Try
                            prsuccess = True
                            '// Set it to idle whatever happens, is it correct cant find a way to cancel files once you press cancel
                        End If

                    Case 3
                        Dim strBaseName As String
                        Dim strExtName As String
                        strBaseName = CBookmarkSite.EncOrDecObj.fso.GetBaseName(m_ListItem.SubItems(1).Text)
                        strExtName = CBookmarkSite.EncOrDecObj.fso.GetExtensionName(m_ListItem.SubItems(1).Text)
                        If strExtName <> "" Then
                            strBaseName = strBaseName & "." & strExtName
                        End If

                        Dim strLocalFileName As String
                        Dim strLocalLogFile As String
                        strLocalFileName = m_ListItem.SubItems(1).Text
                        strLocalLogFile = m_ListItem.SubItems(1).Text
                        Dim blnEncFileDeleted As Boolean
                        Try
                            ' GetExtensionName returns the extension without its dot, so "enc" is
                            ' compared here. Files that already end in .enc are uploaded
                            ' unchanged.
                            If strExtName.ToLower <> "enc" Then
                                If m_FtpSession.FtpDetails.IsEncrypt Then
                                    Dim strPassword As String
                                    strPassword = m_FtpSession.FtpDetails.EncOrDecPassword
                                    If strPassword <> "" Then
                                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Encrypting file " & strLocalFileName & " for upload."
                                        Try
                                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                                        Catch ex As Exception
                                        End Try
                                        ' The encrypted copy goes to the temp folder as the full
                                        ' file name plus ".enc". "a.txt" becomes "a.txt.enc".
                                        strLocalLogFile = System.IO.Path.Combine(System.IO.Path.GetTempPath, strBaseName & ".enc")
                                        strPassword = CBookmarkSite.EncOrDecObj.DecryptString(m_FtpSession.FtpDetails.EncOrDecPassword, "<encryption-key>")
                                        If CCryptography.EncryptFile(strLocalFileName, strPassword, strLocalLogFile, True) Then
                                            ' blnEncFileDeleted marks that a temp .enc file
                                            ' exists, and the cleanup below deletes it whether or
                                            ' not the upload succeeded.
                                            blnEncFileDeleted = True
                                        Else
                                            strLocalLogFile = strLocalFileName
                                            'Continue that is the file is not encrypted
                                        End If
                                    Else
                                        strLocalLogFile = strLocalFileName
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            'do noting the file is not encrypted 
                        End Try
                        '// On error the unencrypted file will be transferred
                        pbVal(0) = True
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanelProgress), pbVal)
                        Catch ex As Exception
                        End Try
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Uploading file " & m_ListItem.SubItems(1).Text & "."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        m_TransferStarted = True
                        m_PrevTime = Now
                        If m_FtpSession.UploadFile(strLocalLogFile, m_ListItem.SubItems(2).Text) = True Then
                            pbItem(0) = m_ListItem
                            Try
                                m_Parent.LvUploads.Invoke(New AddItemDelegate(AddressOf AddItemToUploads), pbItem)
                            Catch
                            End Try
                            prsuccess = True
                            '// Set it to idle whatever happens, is it correct cant find a way to cancel files once you press cancel
                        Else
                            prsuccess = False
                            m_FailureRetry = m_FailureRetry + 1
                        End If
                        '// Delete temp enc file if created
                        Try
                            If blnEncFileDeleted Then
                                ' Dir returns an empty string when the file does not exist.
                                If Not Dir(strLocalLogFile) = "" Then
                                    Kill(strLocalLogFile)
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            If prsuccess Then
                                Dim objLog As New ClsTMLog
                                Dim strDt As String
                                If Not CLogSettings.GetNoLog4Upload() Then
                                    strDt = Date.Now.ToString
                                    If (GetAttr(m_ListItem.SubItems(1).Text) And FileAttribute.Directory) <> FileAttribute.Directory Then
                                        'Only append if it is wasnt a directory, and if a folder was created with same name user wont be able to see or follow that folder
                                        objLog.SetTempLogPath(CLogSettings.GetLog_Upload())
                                        ' The log keeps the unencrypted name and the original
                                        ' local path even when an encrypted copy was sent.
                                        objLog.AddNewLogRecord("0", strBaseName, m_FtpSession.FtpDetails.Bookmark, "", m_ListItem.SubItems(1).Text, strDt, Now.ToString, "", "0")
                                    End If
                                End If
                                RaiseEvent Refresh(m_ListItem.SubItems(1).Text)
                                ' This is cleared for the same reason as in the download case. A
                                ' later error must not move an uploaded item into the failures
                                ' list.
                                m_ListItem = Nothing
                            End If
                        Catch ex As Exception
                            CFtpLog.LogMessage(ex.Message, "CFTP Thread class,Process item funtion,Upload case")
                        End Try

                    Case 6
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Recursively deleting directory " & m_ListItem.SubItems(2).Text & "."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        If m_FtpSession.RecursiveDelete(m_ListItem.SubItems(2).Text) = True Then
                            prsuccess = True
                            '// Set it to idle whatever happens, is it correct cant find a way to cancel files once you press cancel
                            Try
                                m_Panel.Invoke(New CheckForRefreshDelegate(AddressOf CheckForRefreshNeeded), m_ListItem)
                            Catch ex As Exception
                            End Try
                            Try
                                m_Panel.Invoke(New RemoveCacheDelegate(AddressOf RemoveCache), m_ListItem.SubItems(2).Text)
                            Catch
                            End Try
                        End If

                    Case 7
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Creating directory " & m_ListItem.SubItems(1).Text & "."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        Dim strTempDir As String
                        Dim strNewDir As String
                        strTempDir = ""
                        strNewDir = ""
                        strTempDir = m_ListItem.SubItems(2).Text
                        If Not strTempDir.EndsWith("/") Then
                            strTempDir = strTempDir & "/"
                        End If
                        ' The remote parent and the new folder name are joined with exactly one
                        ' slash. "/pub" and "docs" give "/pub/docs".
                        strTempDir = strTempDir & m_ListItem.SubItems(1).Text


                        If m_FtpSession.CreateDirectory(strTempDir, strNewDir) = True Then
                            prsuccess = True
                            ' When the session reports a different created path, the item takes
                            ' that path before the refresh check reads it.
                            If strNewDir <> "" Then
                                Try
                                    m_ListItem.SubItems(2).Text = strNewDir
                                    m_Panel.Invoke(New CheckForRefreshDelegate(AddressOf CheckForRefreshNeeded), m_ListItem)
                                Catch
                                End Try
                            End If
                        Else
                            prsuccess = False
                            m_FailureRetry = m_FailureRetry + 1
                        End If
                        If m_Parent.TBBIdle.Pushed And prsuccess Then 'only if it was to create a new folder, ie from user
                            m_Parent.TBBIdle.Pushed = False
                        End If

                    Case 8
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Deleting file " & m_ListItem.SubItems(2).Text & "."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        If m_FtpSession.DeleteFile(m_ListItem.SubItems(2).Text) = True Then
                            prsuccess = True
                            '// Set it to idle whatever happens, is it correct cant find a way to cancel files once you press cancel
                        Else
                            prsuccess = False
                            m_FailureRetry = m_FailureRetry + 1
                        End If
                    Case 11 'Snapshot site
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Getting snapshot of the site"
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        Dim strRempath As String
                        strRempath = m_ListItem.SubItems(2).Text
                        ' "-" stands for the site root and is passed on as an empty remote path.
                        If strRempath = "-" Then
                            strRempath = ""
                        End If
                        If m_FtpSession.SnapshotSite(strRempath) Then
                            prsuccess = True
                        Else
                            prsuccess = False
                        End If
                    Case 12
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Checking for new updates..."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        Dim strLocalPath As String
                        strLocalPath = m_ListItem.SubItems(1).Text
                        ' A numeric strTemp leaves the local path as given and creates no folder.
                        ' "-" adds no subfolder, but the folder is still created if missing.
                        If Not IsNumeric(strTemp) Then
                            If strTemp <> "-" Then
                                strLocalPath = Path.Combine(strLocalPath, strTemp)
                                strTemp = ""
                            End If
                            If Not Directory.Exists(strLocalPath) Then
                                Directory.CreateDirectory(strLocalPath)
                            End If
                        End If
                        If m_FtpSession.DownloadUsingSnapShot(m_ListItem.SubItems(2).Text, strLocalPath, CLng(m_ListItem.SubItems(3).Text), strTemp) Then
                            prsuccess = True
                        Else
                            prsuccess = False
                        End If
                    Case 13
                        pbVal(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Checking for new XML Files..."
                        Try
                            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), pbVal)
                        Catch
                        End Try
                        Dim strLocalPath As String
                        strLocalPath = m_ListItem.SubItems(1).Text
                        If Not Directory.Exists(strLocalPath) Then
                            Directory.CreateDirectory(strLocalPath)
                        End If
                        If m_FtpSession.DownloadUsingLog(strLocalPath, m_ListItem.SubItems(2).Text) Then
                            prsuccess = True
                        Else
                            prsuccess = False
                        End If
                End Select
            End If

            ' m_State is set to IDLE before IdleProc, so State already reads IDLE during the idle
            ' countdown. The countdown runs on this worker thread.
            ' An item that Abort (Cancel thread) took away ends it too: under Mono the thread runs on.
            If prsuccess = True Or m_FailureRetry >= m_MaxAttempts Or m_ListItem Is Nothing Then
                m_ListItem = Nothing
                m_State = StateConstants.IDLE
                Call IdleProc()
                Exit Do
            End If
        Loop While m_FailureRetry < m_MaxAttempts
    End Sub


    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '%    Name:            ftpcomm_StateChanged
    '%    Parameters:     NA
    '%    Returns: 
    '%    Description:         Traps the stateChange event of m_ftpcomm
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%

    Private Sub m_FtpSession_StateChanged(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpStateChangedEventArgs) Handles m_FtpSession.StateChanged
        Dim msg(1) As Object
        Dim vrt(0) As Object
        Select Case e.State
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Connecting
                Try
                    vrt(0) = m_ILScheduler.Images(4)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), vrt)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Disconnected
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Connected
                Try
                    vrt(0) = m_ILScheduler.Images(4)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), vrt)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggingIn ' Connected
                Try
                    vrt(0) = m_ILScheduler.Images(5)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), vrt)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggedIn
                Try
                    vrt(0) = m_ILScheduler.Images(4)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), vrt)
                Catch ex As Exception
                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.IDLE 'set the down/upload
                ' The speed and the start flag are reset here so a finished transfer no longer
                ' updates the speed.
                m_TransferSpeed = 0
                m_TransferStarted = False
                Try
                    vrt(0) = m_ILScheduler.Images(5)
                    m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), vrt)
                Catch ex As Exception
                End Try

                If e.Messsage <> "" Then
                    msg(0) = "~" & e.Messsage
                    msg(1) = Color.Black
                    Try
                        m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), msg)
                    Catch ex As Exception
                    End Try
                End If
        End Select
        ' The state message always replaces the panel text, whatever the state.
        Try
            vrt(0) = e.Messsage
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), vrt)
        Catch ex As Exception
        End Try
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '%    Name:            FileTransferProgressEvent
    '%    Parameters:     e as CFtpFileTransferProgressEventArgs
    '%    Returns: 
    '%    Description:         To handle progress updates of  current file transfer.
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%

    Private Sub m_FtpSession_FileTransferProgressEvent(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpFileTransferProgressEventArgs) Handles m_FtpSession.FileTransferProgressEvent
        Dim pbVal(0) As Object
        Dim ElapsedSeconds As Double
        If m_TransferStarted Then
            ' DateDiff counts whole seconds, so the first second gives 0 and the division is
            ' skipped.
            ElapsedSeconds = DateDiff(DateInterval.Second, m_PrevTime, Now)
            If ElapsedSeconds > 0 Then
                ' The speed is in KB/s averaged from the start of the transfer. 2,048,000 bytes
                ' after 10 seconds gives 200.
                m_TransferSpeed = e.TotalBytesTransfered / 1024 / ElapsedSeconds
            End If
        End If
        pbVal(0) = e.TransferedPercentage
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf SetPanelProgressValue), pbVal)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub m_FtpSession_GettingListInSnapshot(ByVal sender As Object, ByVal Message As String) Handles m_FtpSession.GettingListInSnapshot
        If sender.ToString.StartsWith("3") Then
            Dim vrt(0) As Object
            Try
                vrt(0) = m_ILScheduler.Images(m_ListItem.ImageIndex)
                m_Panel.Invoke(New PanelDelegate(AddressOf setPanelImage), vrt)
            Catch ex As Exception
            End Try
        End If

        Dim msg(0) As Object
        If m_ListItem.ImageIndex = 11 Then
            msg(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Getting snapshot of the site" & vbCrLf & Message
        ElseIf m_ListItem.ImageIndex = 12 Then
            msg(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Checking for new updates..." & vbCrLf & Message
        End If
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), msg)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub m_FtpSession_AddFileToQueue(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs) Handles m_FtpSession.AddFileToQueue

        Dim lvNewItem As ListViewItem
        Dim msg(0) As Object
        Dim strLocal, strRemote As String
        Dim lngCmpTimeMinutes As Long = 0
        lvNewItem = New ListViewItem

        lvNewItem.Text = e.Bookmark
        Select Case e.Action
            Case Is = CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs.ActionType.Download
                lvNewItem.ImageIndex = 2
                strLocal = e.LocalPath
                strRemote = e.RemotePath
                If Not strRemote.EndsWith("/") Then strRemote = strRemote & "/"
                strRemote = strRemote & e.Filename
            Case Is = CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs.ActionType.Upload
                lvNewItem.ImageIndex = 3
                strRemote = e.RemotePath
                strLocal = e.LocalPath
                If Not strLocal.EndsWith("\") Then strLocal = strLocal & "\"
                strLocal = strLocal & e.Filename
            Case Is = CFtpLibrary2.Core.CFtpAddFileToQueueEventArgs.ActionType.DownloadandDelete
                lvNewItem.ImageIndex = 14
                strLocal = e.LocalPath
                strRemote = e.RemotePath
                If Not strRemote.EndsWith("/") Then strRemote = strRemote & "/"
                strRemote = strRemote & e.Filename
        End Select

        lvNewItem.SubItems.Add(strLocal)
        lvNewItem.SubItems.Add(strRemote)
        lvNewItem.SubItems.Add(e.Size)
        ' For downloads this Tag is later read by GetItem as a folder-level count when it is
        ' numeric.
        lvNewItem.Tag = e.Comment

        msg(0) = lvNewItem

        ' An item is queued only if the remote file is at least Interval minutes old. Created
        ' 10:00, Interval 30, now 10:45 gives 15 and it is queued. Now 10:20 gives -10 and it is
        ' skipped.
        If Not e.Interval = 0 Then
            Try
                '// Check if the item can be added to queue
                Dim strDt As String
                Dim dtTemp As New DateTime
                strDt = m_FtpSession.GetFileCreatedTime(strRemote, False)
                If Not strDt = "" Then
                    dtTemp = CFtpLog.ParseTimeStamp(strDt)
                    dtTemp = dtTemp.AddMinutes(e.Interval)
                    lngCmpTimeMinutes = DateDiff(DateInterval.Minute, dtTemp, Now)
                Else
                    ' A missing timestamp counts as old enough. A parse failure leaves the value
                    ' at 0, which also queues the item.
                    lngCmpTimeMinutes = 1
                End If
            Catch ex As Exception
                CFtpLog.LogMessage(lngCmpTimeMinutes.ToString & " | " & strRemote, "addfiletoqueue")
            End Try
        End If
        Try
            If lngCmpTimeMinutes >= 0 Then
                m_Parent.LVQueue.Invoke(New AddItemDelegate(AddressOf AddItemToLv), msg)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub m_FtpSession_ErrorOccured(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpErrorOccuredEventArgs) Handles m_FtpSession.ErrorOccured
        Dim Errmsg(1) As Object
        Dim vrt(0) As Object

        m_CancellingTransfer = False
        ' While connected, each error counts as one failed attempt. When disconnected with the
        ' login retries used up, the count jumps to m_MaxAttempts so ProcessItem stops.
        If m_FtpSession.IsConnected Then
            m_FailureRetry = m_FailureRetry + 1

        ElseIf m_ConnectionRetry >= m_TotalLoginRetries Then
            m_FailureRetry = m_MaxAttempts
        End If
        ' The progress colour cycles with the failure count: 1 is green, 2 is red, and 0 or 3 is
        ' blue.
        Select Case m_FailureRetry Mod 3
            Case 0
                vrt(0) = Brushes.Blue
            Case 1
                vrt(0) = Brushes.Green
            Case 2
                vrt(0) = Brushes.Red
        End Select
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf SetPanelProgressColor), vrt)
        Catch ex As Exception
        End Try

        Errmsg(0) = "!" & e.ErrorMessage
        If m_FailureRetry >= m_MaxAttempts Then
            Errmsg(1) = Color.Red
        Else
            Errmsg(1) = Color.SaddleBrown ' We could have retries left, so if it succeedes during ther retries then the red error messages look ugly
        End If
        Try
            m_Parent.RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), Errmsg)
        Catch
        End Try
        If m_FailureRetry >= m_MaxAttempts Then
            If Not m_ListItem Is Nothing Then
                ' Folder download and upload items (indexes 0 and 1) never go to the failures
                ' list.
                If m_ListItem.ImageIndex > 1 Then
                    Try
                        vrt(0) = m_ListItem
                        m_Parent.LvFailures.Invoke(New AddItemDelegate(AddressOf AddItemToFailures), vrt)
                    Catch
                    End Try
                End If
            End If
            ' Clearing the item here also stops a later success path in ProcessItem from handing
            ' the same item on.
            m_ListItem = Nothing
            m_TransferSpeed = 0
            m_TransferStarted = False
        End If
    End Sub

    ''' <summary>
    ''' This runs on the UI thread through Invoke, as do the other AddItemTo methods.
    ''' </summary>
    Private Sub AddItemToLv(ByVal Item As ListViewItem)
        ' Duplicates are not queued. Queuing an item again removes it from the failures list and
        ' wakes the queue thread.
        If m_LvFindItem.FindItem(Item, m_Parent.LVQueue) = False Then
            m_LvFindItem.RemoveItem(Item, m_Parent.LvFailures)
            m_Parent.LVQueue.Items.Add(Item)
            m_Parent.UpdateStatus()
            m_Parent.WakeUpQueueThread()
        End If
    End Sub

    Private Sub AddItemToDownloads(ByVal Item As ListViewItem)
        ' A download already in the list is not added twice.
        If m_LvFindItem.FindItem(Item, m_Parent.LVDownloads) = False Then
            m_Parent.LVDownloads.Items.Add(Item)
            m_Parent.UpdateStatus()
        End If
    End Sub

    Private Sub AddItemToFailures(ByVal Item As ListViewItem)
        If m_LvFindItem.FindItem(Item, m_Parent.LvFailures) = False Then
            m_Parent.LvFailures.Items.Add(Item)
            m_Parent.UpdateStatus()
        End If
    End Sub

    Private Sub AddItemToUploads(ByVal Item As ListViewItem)
        If m_LvFindItem.FindItem(Item, m_Parent.LvUploads) = False Then
            m_Parent.LvUploads.Items.Add(Item)
            m_Parent.UpdateStatus()
            ' The refresh check runs after the item is listed and reads the remote path from
            ' m_ListItem.
            CheckForRefreshNeeded(Item)
        End If
    End Sub

    Private Sub CheckForRefreshNeeded(ByVal item As ListViewItem)

        Dim strTemp As String
        Dim intCharIndex As Integer
        ' The path comes from m_ListItem, not from item, so this must run while m_ListItem is
        ' still set. Every caller here runs it synchronously through Invoke before the item is
        ' cleared.
        strTemp = m_ListItem.SubItems(2).Text
        '//If a new folder was created in the current directory or the directory was deleted then set remote to refresh
        If item.ImageIndex = 6 Or item.ImageIndex = 7 Then
            If strTemp.EndsWith("/") And Not strTemp = "/" Then
                strTemp = strTemp.Substring(0, strTemp.Length - 1)
            End If
            intCharIndex = strTemp.LastIndexOf("/")
            strTemp = strTemp.Substring(0, intCharIndex + 1)
        End If
        ' The comparison with the remote view's current directory is case-insensitive and expects
        ' a trailing slash.
        If Not strTemp.EndsWith("/") Then strTemp = strTemp + "/"
        If strTemp.ToLower = m_Parent.LvRemote.GetCurrentDirectory.ToLower Then
            m_Parent.SetRefreshText()
        Else
            m_Parent.LvRemote.AddItemToRefreshCollection(strTemp)
        End If

    End Sub

    Private Sub SetRtfText(ByVal txt As String, ByVal txtColor As Color)
        Dim ex As Exception
        Try
            With m_Parent.RFTSvrMsg
                ' The text is appended at the end in the given colour, one line per call.
                .SelectionStart = .TextLength
                .SelectionColor = txtColor
                .SelectedText = txt & vbCrLf
            End With
        Catch ex
        End Try 'If the bold chars are near the index then we may get an exception
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '% Name: SetPanelText
    '% Parent Function: PanelThread
    '% Functions: Invoke method delegate from PanelThread
    '% Parameters: txt to pass, the text to be passsed to the delegate as optional parameter
    '% Returns: Nothing
    '%     Purpose: To update text while downloading
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub setPanelText(ByVal txt As Object)
        m_Panel.Text = txt
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '% Name: setPanelImage
    '% Parent Function: PanelThread
    '% Functions: Invoke method delegate from PanelThread
    '% Parameters: img to pass, the image to be passsed to the delegate as optional parameter
    '% Returns: Nothing
    '%     Purpose: To Update the image while downloading
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub setPanelImage(ByVal img As Object)
        m_Panel.SetImage = img
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '% Name: SetPanelProgressValue
    '% Parent Function: PanelThread
    '% Functions: Invoke method delegate from PanelThread
    '% Parameters: Pval a integer to be passsed to the delegate as optional parameter
    '% Returns: Nothing
    '%     Purpose: To Update the progress value of the player while Uploading
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub SetPanelProgressValue(ByVal Pval As Object)
        m_Panel.ProgressValue = Pval
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '% Name: showpanel
    '% Parent Function: PanelThread
    '% Functions: Invoke method delegate from PanelThread
    '% Parameters: Show a Boolean to be passsed to the delegate as optional parameter
    '% Returns: Nothing
    '%     Purpose: To show the Panel or Not.
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub ShowPanel(ByVal Show As Object)
        m_Panel.Visible = Show
        ' Show arrives as Object and is compared to True, so the panel is brought to the front
        ' only when it is shown.
        If Show = True Then
            m_Panel.BringToFront()
        End If
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '% Name: ShowPanelProgress
    '% Parent Function: PanelThread
    '% Functions: Invoke method delegate from PanelThread
    '% Parameters: Show a Boolean to be passsed to the delegate as optional parameter
    '% Returns: Nothing
    '%     Purpose: To Show the player or Panel while downloading
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub ShowPanelProgress(ByVal show As Object)
        m_Panel.ShowProgress = show
    End Sub

    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    '% Name: SetPanelProgressColor
    '% Parent Function: PanelThread
    '% Functions: Invoke method delegate from PanelThread
    '% Parameters: PBrush, a brush used to set the color of the panel
    '% Returns: Nothing
    '%     Purpose: To change the property of the progress bar
    '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
    Private Sub SetPanelProgressColor(ByVal PBrush As Object)
        m_Panel.ProgressColor = PBrush
    End Sub

    ''' <summary>
    ''' Only the connection timeout is pushed to the session. The setters above change the fields
    ''' alone, so a ConnectionTimeOut set through the property does not reach the session.
    ''' </summary>
    Public Sub UpdateTimeoutValues()
        m_ConTimeOut = CConnectionSettings.ConnectionTimeOut
        m_IdlTimeOut = CConnectionSettings.IdleTimeOut
        m_DelayLoginRetry = CConnectionSettings.DelayLoginRetry
        m_TotalLoginRetries = CConnectionSettings.LoginAttempts
        m_FtpSession.ConnectionTimeOut = m_ConTimeOut
    End Sub

    Private Sub IdleProc()
        Dim bool(0) As Object
        Dim txt(0) As Object
        Dim i As Integer
        Try
            bool(0) = False
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanelProgress), bool)
        Catch ex As Exception
        End Try
        i = 0
        txt(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Thread Idle for " & i & " Of " & m_IdlTimeOut & " Sec(s)"
        Try
            m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), txt)
        Catch ex As Exception
        End Try
        ' The countdown ticks once per second up to m_IdlTimeOut. Zero or a negative value skips
        ' it and disconnects at once.
        Do While i < m_IdlTimeOut
            i = i + 1
            txt(0) = "Host:" & m_FtpSession.FtpDetails.Host & vbCrLf & "Thread Idle for " & i & " Of " & m_IdlTimeOut & " Sec(s)"
            Try
                m_Panel.Invoke(New PanelDelegate(AddressOf setPanelText), txt)
            Catch ex As Exception
            End Try
            System.Threading.Thread.Sleep(1000)
        Loop
        Try
            bool(0) = False
            m_Panel.Invoke(New PanelDelegate(AddressOf ShowPanel), bool)
        Catch ex As Exception
        End Try
        ' The connection is kept open during the countdown and dropped only when it ends.
        If m_FtpSession.IsConnected Then
            m_FtpSession.Disconnect()

        End If
    End Sub

    ''' <summary>
    ''' Cancels the running item: stops the worker and the session. With Requeue the item goes back
    ''' to the queue, otherwise it is dropped. Runs on the UI thread.
    ''' </summary>
    Public Sub CancelTransfer(ByVal Requeue As Boolean)
        Dim Item As ListViewItem = m_ListItem
        m_CancellingTransfer = True
        ' Abort waits on the session, whose events Invoke the panel: it runs off the UI thread. The worker
        ' is ended first, as its unwinding still reads replies on the session that Abort's ABOR would race.
        Dim Worker As Thread = m_Thread
        Dim Stopper As New Thread(Sub()
                                      If Not Worker Is Nothing AndAlso Worker.IsAlive Then Worker.Abort() : Worker.Join()
                                      Abort()
                                  End Sub)
        Stopper.IsBackground = True
        Stopper.Start()
        If Requeue And Not Item Is Nothing Then AddItemToLv(Item)
        m_Parent.UpdateStatus()
        m_Parent.WakeUpQueueThread()
    End Sub

    Private Sub CMIThrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMIThrd.Click

        CancelTransfer(False)

    End Sub

    Private Sub RemoveCache(ByVal path As String)
        m_Parent.LvRemote.RemoveCache(path)
    End Sub

    Dim m_IsManualDownload As Boolean
    Dim CMThrd As ContextMenu
    Friend WithEvents CMIThrd As MenuItem
    Event Refresh(ByVal RemoteDirectorypath As String)
End Class
