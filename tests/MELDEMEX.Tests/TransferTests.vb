Imports Xunit
Imports System.Linq

''' <summary>
''' Transfers and the queue (J41-J56) through FrmScheduler as its Load starts it, against the local
''' FTP server (root /tmp/meldemex-ftp, this class uses its issue6 folder) and SFTP server.
''' </summary>
Public Class TransferTests
    ''' <summary>
    ''' The server folder that the sites' startup path /issue6 maps to. Uploads are checked by
    ''' reading files here.
    ''' </summary>
    Private Const FtpRoot As String = "/tmp/meldemex-ftp/issue6"
    Private Shared ReadOnly Local As String = Path.Combine(Path.GetTempPath(), "issue6-local")

    ''' <summary>
    ''' xUnit makes a new instance for every test, so this constructor empties both folders before
    ''' each one.
    ''' </summary>
    Public Sub New()
        For Each D As String In New String() {FtpRoot, Local}
            If Directory.Exists(D) Then Directory.Delete(D, True)
            Directory.CreateDirectory(D)
        Next
        ' The local pane opens on the folder that FCPrevDir.dat names.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "FCPrevDir.dat"), Local)
        ' Deleted so that no status file from an earlier test is read when the next window starts.
        File.Delete(Path.Combine(Path.GetTempPath(), "TransferStatus.dat"))
        ' The transfer logs are written into Local, where the tests read them and where the
        ' constructor wipes them.
        SaveSetting("CFTP", "LogPaths", "Upload", Path.Combine(Local, "up.log"))
        SaveSetting("CFTP", "LogPaths", "Download", Path.Combine(Local, "down.log"))
    End Sub

    ''' <summary>Writes a bookmark as the Site Manager does; Startup is the remote folder it opens on.</summary>
    Private Shared Sub Site(ByVal Name As String, ByVal Startup As String, Optional ByVal Sftp As Boolean = False, Optional ByVal Key As String = "")
        Dim Pass As String = ""
        ' Encrypt writes its result into Pass, giving the same stored form that
        ' SiteDetailsSaveCloneRenameDeleteAndTest decrypts.
        CFtpLibrary2.Common.CCryptography.Encrypt("meldepass", Pass)
        SaveSetting("CFTP", Name, "Type", "1")
        SaveSetting("CFTP", Name, "HOST", "127.0.0.1")
        ' An SFTP site uses port 2222 and SERVERTYPE 1; an FTP site uses port 2121 and SERVERTYPE
        ' 0.
        SaveSetting("CFTP", Name, "PORT", If(Sftp, "2222", "2121"))
        SaveSetting("CFTP", Name, "USERNAME", "meldetest")
        SaveSetting("CFTP", Name, "PASSWORD", Pass)
        SaveSetting("CFTP", Name, "STARTUP", Startup)
        SaveSetting("CFTP", Name, "SERVERTYPE", If(Sftp, "1", "0"))
        ' CStr of a Boolean gives "True" or "False", so encryption and decryption are switched on
        ' only when a key is given.
        SaveSetting("CFTP", Name, "ENCRYPT", CStr(Key <> ""))
        SaveSetting("CFTP", Name, "DECRYPT", CStr(Key <> ""))
        ' With no key, ENCORDECPASS is stored as an empty value rather than as an encrypted empty
        ' string.
        SaveSetting("CFTP", Name, "ENCORDECPASS", If(Key = "", "", CBookmarkSite.EncOrDecObj.EncryptString(Key, "<encryption-key>")))
    End Sub

    ''' <summary>Connects the remote pane and waits for its login.</summary>
    Private Shared Sub Connect(ByVal Frm As FrmScheduler, ByVal Name As String)
        Dim Remote As Object = Member(Frm, "LvRemote")
        Remote.Connect(Name)
        ' Both the connected flag and m_State = 1 are required. SelectRemote waits for that same
        ' state before it changes the list.
        WaitFor(Function() CBool(Member(Remote, "m_isConnected")) AndAlso Member(Remote, "m_State") = 1)
        ' The pane's listing (issue 5) enables it; where it has not, it is enabled as the listing would.
        Remote.Enabled = True
    End Sub

    ''' <summary>
    ''' Selects remote entries by name. The pane's listing fills it (remote pane, issue 5); entries it
    ''' has not shown yet are listed here as a listing row would be (name, size; image 1 folder, 3 file).
    ''' </summary>
    Private Shared Sub SelectRemote(ByVal Frm As FrmScheduler, ByVal ParamArray Names() As String)
        Dim Remote As ListView = Member(Frm, "LvRemote")
        WaitFor(Function() Member(Remote, "m_State") = 1) ' a listing under way (the refresh after an upload) is done
        ' The old selection is cleared, so only the named entries are selected.
        Remote.SelectedItems.Clear()
        For Each N As String In Names
            Dim Item As ListViewItem = Nothing
            For Each I As ListViewItem In Remote.Items
                ' Names are compared exactly. If two rows match, the last one wins.
                If I.Text = N Then Item = I
            Next
            If Item Is Nothing Then
                ' The row is built from the server folder on disk. Image 1 is used for a folder, 3
                ' otherwise, and the size is "0" unless a file exists. For example, late.txt,
                ' which is absent, gets image 3 and size "0"; this lets the failure tests select
                ' files that are missing.
                Dim Full As String = Path.Combine(FtpRoot, N)
                Item = Remote.Items.Add(N, If(Directory.Exists(Full), 1, 3))
                Item.SubItems.Add(If(File.Exists(Full), CStr(New FileInfo(Full).Length), "0"))
            End If
            Item.Selected = True
        Next
    End Sub

    Private Shared Sub SelectLocal(ByVal Frm As FrmScheduler, ByVal ParamArray Names() As String)
        Dim Lv As ListView = Member(Frm, "LvLocal")
        ' The pane is refreshed first, so files the test has just written are listed.
        Member(Frm, "MILocalRefresh").PerformClick()
        For Each I As ListViewItem In Lv.Items
            ' Each item is selected exactly when its name is in Names, so anything selected
            ' earlier is cleared.
            I.Selected = Array.IndexOf(Names, I.Text) >= 0
        Next
    End Sub

    Private Shared Function Rows(ByVal Frm As FrmScheduler, ByVal List As String) As Integer
        Return CType(Member(Frm, List), ListView).Items.Count
    End Function

    '''<summary>Waits until List has N rows; on a timeout tells what the lists and messages hold.</summary>
    Private Shared Sub WaitRows(ByVal Frm As FrmScheduler, ByVal List As String, ByVal N As Integer)
        Try
            WaitFor(Function() Rows(Frm, List) = N)
        Catch ex As Exception
            Dim Text As String = ""
            For Each L As String In New String() {"LVQueue", "LvFailures", "LVDownloads", "LvUploads"}
                For Each I As ListViewItem In CType(Member(Frm, L), ListView).Items
                    Text &= L & ": " & I.Text & "|" & I.SubItems(1).Text & "|" & I.SubItems(2).Text & "|" & I.ImageIndex & vbLf
                Next
            Next
            Throw New Exception(Text & Member(Frm, "RFTSvrMsg").Text, ex)
        End Try
    End Sub

    <Fact>
    Public Sub UploadFilesAndFoldersThroughQueue()
        ' A VB array bound of 70000 gives 70001 bytes. The fixed seed 6 makes the content the same
        ' on every run.
        Dim Data() As Byte = New Byte(70000) {}
        Call New Random(6).NextBytes(Data)
        File.WriteAllBytes(Path.Combine(Local, "up.bin"), Data)
        ' A file nested two folders deep checks that an upload recurses into subfolders.
        Directory.CreateDirectory(Path.Combine(Local, "updir", "sub"))
        File.WriteAllText(Path.Combine(Local, "updir", "sub", "deep.txt"), "deep")
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           SelectLocal(Frm, "up.bin", "updir")
                           Member(Frm, "MILocalUpload").PerformClick()
                           ' Two rows are expected: one for up.bin and one for the only file
                           ' inside updir.
                           WaitRows(Frm, "LvUploads", 2)
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(FtpRoot, "up.bin")))
                           Assert.Equal("deep", File.ReadAllText(Path.Combine(FtpRoot, "updir", "sub", "deep.txt")))
                           ' The upload log line has the file name between tabs.
                           Assert.Contains(vbTab & "up.bin" & vbTab, File.ReadAllText(Path.Combine(Local, "up.log")))
                       End Sub)
    End Sub
    ''' <summary>Runs Body with a setting changed, then puts the old value back.</summary>
    Private Shared Sub WithSetting(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal Body As System.Action)
        ' A Nothing default means a missing key comes back as Nothing rather than raising an
        ' error.
        Dim Old As String = GetSetting("CFTP", Section, Key, Nothing)
        SaveSetting("CFTP", Section, Key, Value)
        Try
            Body()
        Finally
            ' An empty or missing old value deletes the key instead of saving "". A key that held
            ' "" before therefore ends up absent.
            If String.IsNullOrEmpty(Old) Then DeleteSetting("CFTP", Section, Key) Else SaveSetting("CFTP", Section, Key, Old)
        End Try
    End Sub

    Private Shared Function Bytes(ByVal Size As Integer, ByVal Seed As Integer) As Byte()
        ' A bound of Size - 1 gives exactly Size bytes. The same seed always gives the same bytes.
        Dim Data(Size - 1) As Byte
        Call New Random(Seed).NextBytes(Data)
        Return Data
    End Function

    ''' <summary>Remote > Download honours the existing-file action Resume: the local part is kept.</summary>
    <Fact>
    Public Sub DownloadResumesPartialFile()
        ' The server holds 90000 bytes, and the local file is its first 30000 bytes replaced by
        ' zeros.
        Dim Data() As Byte = Bytes(90000, 1)
        File.WriteAllBytes(Path.Combine(FtpRoot, "down.bin"), Data)
        File.WriteAllBytes(Path.Combine(Local, "down.bin"), New Byte(29999) {})
        Site("i6ftp", "/issue6")
        ' TRANSFERACTION 0 is Resume and is set only for this test.
        WithSetting("TRANSFERACTION", "VALUE", "0", Sub()
            WithMainWindow(Sub(Frm)
                               Connect(Frm, "i6ftp")
                               SelectRemote(Frm, "down.bin")
                               Member(Frm, "MIRemoteDownload").PerformClick()
                               WaitRows(Frm, "LVDownloads", 1)
                               ' Resume keeps the 30000 local bytes and appends the server bytes
                               ' from offset 30000 on, giving 30000 zeros followed by Data(30000)
                               ' through Data(89999), 90000 bytes in all. The zeros prove that the
                               ' local part was kept and not fetched again.
                               Assert.Equal(New Byte(29999) {}.Concat(Data.Skip(30000)).ToArray(), File.ReadAllBytes(Path.Combine(Local, "down.bin")))
                               Assert.Contains(vbTab & "down.bin" & vbTab, File.ReadAllText(Path.Combine(Local, "down.log")))
                               Assert.Equal("Downloads: 1", CStr(Member(Frm, "SBPDownloads").Text))
                           End Sub)
        End Sub)
    End Sub

    ''' <summary>
    ''' A paused queue holds its rows, refuses a duplicate, is written on close and restored (still
    ''' paused) by the next start; releasing the pause sends them.
    ''' </summary>
    <Fact>
    Public Sub PausedQueueIsKeptAcrossRestart()
        File.WriteAllText(Path.Combine(Local, "q1.txt"), "queued one")
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Dim Idle As ToolBarButton = Member(Frm, "TBBIdle")
                           ' Pushed is set before the toolbar click, so the handler finds Idle on
                           ' and pauses the queue.
                           Idle.Pushed = True
                           ClickToolbar(Frm, "TBQueue", "TBBIdle")
                           Connect(Frm, "i6ftp")
                           SelectLocal(Frm, "q1.txt")
                           Member(Frm, "MILocalUpload").PerformClick()
                           ' Adding the same file to the same folder again must be refused, so
                           ' AddListItem returns False.
                           Assert.False(Invoke(Frm, "AddListItem", "i6ftp", Local & "\q1.txt", "/issue6/", "10", 3, Nothing, 0L, False))
                           ' 2.5 seconds gives a running queue time to send. A single remaining
                           ' row shows that it is paused.
                           Threading.Thread.Sleep(2500)
                           Assert.Equal(1, Rows(Frm, "LVQueue"))
                       End Sub)
        ' The window has been closed, and the file must not have reached the server.
        Assert.False(File.Exists(Path.Combine(FtpRoot, "q1.txt")))
        WithMainWindow(Sub(Frm)
                           Dim Idle As ToolBarButton = Member(Frm, "TBBIdle")
                           ' The second window restores both the pause and the queued row from
                           ' what the first window wrote on close.
                           Assert.True(Idle.Pushed)
                           Assert.Equal(1, Rows(Frm, "LVQueue"))
                           ' Releasing Idle through the toolbar sends the restored row.
                           Idle.Pushed = False
                           ClickToolbar(Frm, "TBQueue", "TBBIdle")
                           WaitRows(Frm, "LvUploads", 1)
                           Assert.Equal("queued one", File.ReadAllText(Path.Combine(FtpRoot, "q1.txt")))
                       End Sub)
    End Sub

    ''' <summary>
    ''' A missing file is tried Max Attempts times, then listed in Failures and mailed to the
    ''' administrator; Resubmit queues it again and Clear queue empties the queue.
    ''' </summary>
    <Fact>
    Public Sub FailureIsRetriedMailedAndResubmitted()
        Site("i6ftp", "/issue6")
        Dim Log As String = "/tmp/meldemex-smtp.log"
        ' Only mail logged after this length counts. A missing log counts as 0.
        Dim Before As Long = If(File.Exists(Log), New FileInfo(Log).Length, 0)
        ' Failure mails are switched on and go to the local SMTP server. Each setting is restored
        ' as its WithSetting exits, innermost first.
        WithSetting("NotifyFailures", "VALUE", "1", Sub() WithSetting("EmailId", "VALUE", "admin@issue6.test", Sub() WithSetting("SMTP", "VALUE", "127.0.0.1", Sub()
            WithMainWindow(Sub(Frm)
                               Member(Frm, "UPAttempts").Value = 2
                               ' Changing UPAttempts writes FtpMaxAttempts.dat, whose first byte
                               ' is the count, here 2.
                               Assert.Equal(2, File.ReadAllBytes(Path.Combine(Path.GetTempPath(), "FtpMaxAttempts.dat"))(0))
                               Connect(Frm, "i6ftp")
                               ' late.txt does not exist on the server, so the download must fail.
                               SelectRemote(Frm, "late.txt")
                               Member(Frm, "MIRemoteDownload").PerformClick()
                               WaitRows(Frm, "LvFailures", 1)
                               Dim Msg As String = Member(Frm, "RFTSvrMsg").Text
                               ' Each failed attempt writes one message line starting with "!"
                               ' that names the file, so two attempts give two lines.
                               Assert.Equal(2, Msg.Split(CChar(vbLf)).Count(Function(L) L.StartsWith("!") AndAlso L.Contains("late.txt")))
                               ' Checkforfailures is called directly, so the mail is sent now and
                               ' the test does not wait for the program to run it.
                               Invoke(Frm, "Checkforfailures")
                               WaitFor(Function() File.Exists(Log) AndAlso New FileInfo(Log).Length > Before AndAlso File.ReadAllText(Log).Contains("/issue6/late.txt"))
                               Dim Idle As ToolBarButton = Member(Frm, "TBBIdle")
                               ' The queue is paused before Resubmit, so the row stays queued to
                               ' be counted and cleared instead of being tried again.
                               Idle.Pushed = True
                               ClickToolbar(Frm, "TBFailures", "TBBResubmit")
                               Assert.Equal(0, Rows(Frm, "LvFailures"))
                               Assert.Equal(1, Rows(Frm, "LVQueue"))
                               ClickToolbar(Frm, "TBQueue", "TBBClear")
                               Assert.Equal(0, Rows(Frm, "LVQueue"))
                               Idle.Pushed = False
                               ' Setting the value back to 1 also rewrites the attempts file, so
                               ' later windows start with one attempt.
                               Member(Frm, "UPAttempts").Value = 1
                           End Sub)
        End Sub)))
    End Sub

    ''' <summary>Local Encrypt and Decrypt; a wrong password is reported in the message window.</summary>
    <Fact>
    Public Sub LocalEncryptAndDecrypt()
        Dim Data() As Byte = Bytes(5000, 2)
        File.WriteAllBytes(Path.Combine(Local, "sec.bin"), Data)
        WithMainWindow(Sub(Frm)
                           SelectLocal(Frm, "sec.bin")
                           ' The password prompt is answered before the menu click that opens it.
                           OnInput("right")
                           Member(Frm, "MILocalEncrypt").PerformClick()
                           ' The plain file is deleted, so the file found after decryption can
                           ' only come from decrypting sec.bin.enc.
                           File.Delete(Path.Combine(Local, "sec.bin"))
                           Assert.NotEqual(Data, File.ReadAllBytes(Path.Combine(Local, "sec.bin.enc")))
                           SelectLocal(Frm, "sec.bin.enc")
                           OnInput("wrong")
                           Member(Frm, "MILocalDecrypt").PerformClick()
                           ' The exact message the program writes, including its double space.
                           Assert.Contains("sec.bin.enc  does not Encrypted due wrong password", CStr(Member(Frm, "RFTSvrMsg").Text))
                           OnInput("right")
                           Member(Frm, "MILocalDecrypt").PerformClick()
                           ' The right password gives back the original 5000 bytes.
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Local, "sec.bin")))
                       End Sub)
    End Sub

    ''' <summary>
    ''' Transfers each way over SFTP, in one window: the upload, then two downloads of a few MB at once
    ''' in the Downloads tab (a stalled read fails it).
    ''' </summary>
    <Fact>
    Public Sub SftpUploadAndDownload()
        Dim Remote As String = "/home/meldetest/issue6"
        ' The remote folder lives in the SFTP user's home. chown gives it to meldetest so the
        ' upload can write there.
        If Directory.Exists(Remote) Then Directory.Delete(Remote, True)
        Directory.CreateDirectory(Remote)
        Process.Start("chown", "meldetest " & Remote).WaitForExit()
        ' The two 3,000,000-byte files are downloaded together, so a read that stalls would fail
        ' the test.
        Dim Data() As Byte = Bytes(40000, 4), Back() As Byte = Bytes(3000000, 8), Back2() As Byte = Bytes(3000000, 9)
        File.WriteAllBytes(Path.Combine(Local, "s.bin"), Data)
        File.WriteAllBytes(Path.Combine(Remote, "sd.bin"), Back)
        File.WriteAllBytes(Path.Combine(Remote, "sd2.bin"), Back2)
        ' The startup path of an SFTP site is an absolute folder, not one under the FTP root.
        Site("i6sftp", Remote, Sftp:=True)
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6sftp")
                           SelectLocal(Frm, "s.bin")
                           Member(Frm, "MILocalUpload").PerformClick()
                           WaitRows(Frm, "LvUploads", 1)
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Remote, "s.bin")))
                           SelectRemote(Frm, "sd.bin", "sd2.bin")
                           Member(Frm, "MIRemoteDownload").PerformClick()
                           WaitRows(Frm, "LVDownloads", 2)
                           Assert.Equal(Back, File.ReadAllBytes(Path.Combine(Local, "sd.bin")))
                           Assert.Equal(Back2, File.ReadAllBytes(Path.Combine(Local, "sd2.bin")))
                       End Sub)
    End Sub

    ''' <summary>Two transfers in one window: a folder goes up, then comes back down by Remote > Download.</summary>
    <Fact>
    Public Sub FolderUploadThenDownloadInOneWindow()
        Dim Data() As Byte = Bytes(50000, 3)
        Directory.CreateDirectory(Path.Combine(Local, "fold", "sub"))
        File.WriteAllBytes(Path.Combine(Local, "fold", "a.bin"), Data)
        File.WriteAllText(Path.Combine(Local, "fold", "sub", "b.txt"), "bee")
        Site("i6ftp", "/issue6")
        ' In passive mode: a pyftpdlib 1.5.7 started otherwise than by tests/servers.sh loses sessions in
        ' active mode (see there) when several connections transfer at once.
        WithSetting("PASV", "VALUE", "1", Sub() WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           SelectLocal(Frm, "fold")
                           Member(Frm, "MILocalUpload").PerformClick()
                           ' The folder holds two files, so two upload rows are expected.
                           WaitRows(Frm, "LvUploads", 2)
                           ' The local copy is deleted, so the download has to create the folder
                           ' tree again.
                           Directory.Delete(Path.Combine(Local, "fold"), True)
                           SelectRemote(Frm, "fold")
                           Member(Frm, "MIRemoteDownload").PerformClick()
                           WaitRows(Frm, "LVDownloads", 2)
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Local, "fold", "a.bin")))
                           Assert.Equal("bee", File.ReadAllText(Path.Combine(Local, "fold", "sub", "b.txt")))
                       End Sub))
    End Sub

    ''' <summary>The toolbar's Download on a remote folder queues its files, which come down; the threads label then shows none running.</summary>
    <Fact>
    Public Sub ToolbarDownloadsRemoteFolder()
        Directory.CreateDirectory(Path.Combine(FtpRoot, "rdir", "s"))
        Dim Data() As Byte = Bytes(30000, 7)
        File.WriteAllBytes(Path.Combine(FtpRoot, "rdir", "s", "y.bin"), Data)
        File.WriteAllText(Path.Combine(FtpRoot, "rdir", "x.txt"), "ex")
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           SelectRemote(Frm, "rdir")
                           ' The toolbar's Download acts on the remote selection made just above.
                           ClickToolbar(Frm, "TBScheduler", "TBBDownload")
                           WaitRows(Frm, "LVDownloads", 2)
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Local, "rdir", "s", "y.bin")))
                           Assert.Equal("ex", File.ReadAllText(Path.Combine(Local, "rdir", "x.txt")))
                           ' The threads label is polled until it reports no running worker.
                           WaitFor(Function() CStr(Member(Frm, "LblThreadsStatus").Text).StartsWith("0 Threads running"))
                       End Sub)
    End Sub

    ''' <summary>The toolbar's Upload, and dragging between the panes: local onto remote uploads, remote onto local downloads.</summary>
    <Fact>
    Public Sub ToolbarUploadAndDragsBetweenPanes()
        File.WriteAllText(Path.Combine(Local, "tb.txt"), "toolbar")
        File.WriteAllText(Path.Combine(Local, "dr.txt"), "dragged up")
        File.WriteAllText(Path.Combine(FtpRoot, "dd.txt"), "dragged down")
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           SelectLocal(Frm, "tb.txt")
                           ClickToolbar(Frm, "TBScheduler", "TBBUpload")
                           WaitRows(Frm, "LvUploads", 1)
                           SelectLocal(Frm, "dr.txt")
                           ' Drop calls the pane's drop handler directly. The DataObject carries a
                           ' CDragDropData naming the source list, the sender is the target list,
                           ' and the drop point is (5, 5) inside the target, given in screen
                           ' coordinates as DragEventArgs takes them.
                           Dim Drop = Sub(Target As String, From As String)
                                          Dim Lv As ListView = Member(Frm, Target), At As Drawing.Point = Lv.PointToScreen(New Drawing.Point(5, 5))
                                          Dim Data As New DataObject(New CDragDropData With {.ListviewName = CType(Member(Frm, From), ListView).Name})
                                          Invoke(Frm, "ListViewDragDrop", Lv, New DragEventArgs(Data, 0, At.X, At.Y, DragDropEffects.Copy, DragDropEffects.Copy))
                                      End Sub
                           Drop("LvRemote", "LvLocal")
                           ' Dropping local onto remote uploads dr.txt, which adds a second upload
                           ' row.
                           WaitRows(Frm, "LvUploads", 2)
                           SelectRemote(Frm, "dd.txt")
                           Drop("LvLocal", "LvRemote")
                           WaitRows(Frm, "LVDownloads", 1)
                       End Sub)
        ' These checks run after the window has closed, on files already written by the transfers.
        Assert.Equal("toolbar", File.ReadAllText(Path.Combine(FtpRoot, "tb.txt")))
        Assert.Equal("dragged up", File.ReadAllText(Path.Combine(FtpRoot, "dr.txt")))
        Assert.Equal("dragged down", File.ReadAllText(Path.Combine(Local, "dd.txt")))
    End Sub

    ''' <summary>Failed downloads, resubmitted once their files are there, come down: every failed row.</summary>
    <Fact>
    Public Sub ResubmittedFailureIsDownloaded()
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           ' Neither file exists yet, so both downloads fail and appear as two
                           ' failure rows.
                           SelectRemote(Frm, "later.txt", "later2.txt")
                           Member(Frm, "MIRemoteDownload").PerformClick()
                           WaitRows(Frm, "LvFailures", 2)
                           ' The files are created only after both have failed, so Resubmit must
                           ' fetch them again.
                           File.WriteAllText(Path.Combine(FtpRoot, "later.txt"), "now here")
                           File.WriteAllText(Path.Combine(FtpRoot, "later2.txt"), "here too")
                           ClickToolbar(Frm, "TBFailures", "TBBResubmit")
                           WaitRows(Frm, "LVDownloads", 2)
                           Assert.Equal("now here", File.ReadAllText(Path.Combine(Local, "later.txt")))
                           Assert.Equal("here too", File.ReadAllText(Path.Combine(Local, "later2.txt")))
                       End Sub)
    End Sub

    ''' <summary>
    ''' The Threads tab shows "(Main)" and the busy worker's panel; a right-click on that panel (xdotool, where the
    ''' screen shows it) > "Cancel thread" stops its download: no row, the file stays partial. The test FTP server is
    ''' held (SIGSTOP) until the click is taken, so that the download is still under way.
    ''' </summary>
    <Fact>
    Public Sub CancelThreadStopsDownload()
        ' 64,000,000 bytes keep the download going long enough to be cancelled while it is under
        ' way.
        File.WriteAllBytes(Path.Combine(FtpRoot, "big.bin"), Bytes(64000000, 9))
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           Dim Threads As Control = Member(Frm, "PnlThread")
                           Dim Shown As Drawing.Rectangle = Threads.RectangleToScreen(Threads.ClientRectangle)
                           ' The main thread panel's corner must lie inside the visible area of
                           ' the thread panel.
                           Assert.True(Shown.Contains(CType(Member(Frm, "m_FtpThreadMainPanel"), Control).PointToScreen(New Drawing.Point(1, 1))))
                           SelectRemote(Frm, "big.bin")
                           Member(Frm, "MIRemoteDownload").PerformClick()
                           Dim Target As String = Path.Combine(Local, "big.bin")
                           ' The stall starts only after the download has begun writing the local
                           ' file.
                           WaitFor(Function() File.Exists(Target) AndAlso New FileInfo(Target).Length > 0)
                           ' pkill -STOP freezes every process whose command line contains "-p
                           ' 2121 -w", holding the FTP server. The -- ends pkill's own options.
                           Process.Start("pkill", "-STOP -f -- ""-p 2121 -w""").WaitForExit()
                           Dim Worker As Object = CType(Member(Frm, "m_FtpThreads"), Object())(0)
                           Dim Panel As Control = Member(Worker, "m_Panel")
                           Try
                               Assert.True(Panel.Visible)
                               ' The click goes to the middle of the busy worker's panel, in
                               ' screen coordinates.
                               Dim At As Drawing.Point = Panel.PointToScreen(New Drawing.Point(Panel.Width \ 2, Panel.Height \ 2))
                               ' xdotool right-clicks the panel, waits half a second for the menu,
                               ' then left-clicks 40 px right and 10 px down. The process is not
                               ' waited on; the cancel flag below is polled instead.
                               Process.Start("xdotool", String.Format("mousemove {0} {1} click 3 sleep 0.5 mousemove {2} {3} click 1", At.X, At.Y, At.X + 40, At.Y + 10))
                               WaitFor(Function() Member(Worker, "m_CancellingTransfer"))
                           Finally
                               ' The server is resumed in Finally, so a failed assertion does not
                               ' leave it stopped for later tests.
                               Process.Start("pkill", "-CONT -f -- ""-p 2121 -w""").WaitForExit()
                           End Try
                           ' The worker must go back to IDLE with its panel hidden.
                           WaitFor(Function() Not Panel.Visible AndAlso Worker.State = CFtpThread.StateConstants.IDLE)
                           ' The three-second wait and DoEvents let any late list updates arrive
                           ' before the rows are counted.
                           Threading.Thread.Sleep(3000)
                           Application.DoEvents()
                           Assert.True(New FileInfo(Target).Length < 64000000)
                           ' A cancelled download must leave no row in downloads, failures or the
                           ' queue.
                           Assert.Equal(0, Rows(Frm, "LVDownloads") + Rows(Frm, "LvFailures") + Rows(Frm, "LVQueue"))
                       End Sub)
    End Sub

    ''' <summary>The existing-file actions Overwrite (2) and Rename (1) on download.</summary>
    <Fact>
    Public Sub DownloadOverwritesOrRenames()
        ' The server file (20000 bytes) and the local file (30000 other bytes) differ in both size
        ' and content, so an overwrite can be told apart.
        Dim Data() As Byte = Bytes(20000, 10)
        File.WriteAllBytes(Path.Combine(FtpRoot, "ow.bin"), Data)
        File.WriteAllBytes(Path.Combine(Local, "ow.bin"), Bytes(30000, 11))
        Site("i6ftp", "/issue6")
        WithSetting("PASV", "VALUE", "1", Sub() WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           ' TRANSFERACTION 2 is Overwrite and is set only around this one
                           ' download.
                           WithSetting("TRANSFERACTION", "VALUE", "2", Sub()
                               SelectRemote(Frm, "ow.bin")
                               Member(Frm, "MIRemoteDownload").PerformClick()
                               WaitRows(Frm, "LVDownloads", 1)
                           End Sub)
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Local, "ow.bin")))
                           ' The local file becomes 10 zero bytes, so the rename case can show
                           ' that it was left alone.
                           File.WriteAllBytes(Path.Combine(Local, "ow.bin"), New Byte(9) {})
                           WithSetting("TRANSFERACTION", "VALUE", "1", Sub()
                               ' The download list is cleared, so the next WaitRows counts only
                               ' the new download.
                               Member(Frm, "MIClearList").PerformClick()
                               SelectRemote(Frm, "ow.bin")
                               Member(Frm, "MIRemoteDownload").PerformClick()
                               WaitRows(Frm, "LVDownloads", 1)
                           End Sub)
                           ' Rename saves the server file as ow(1).bin and leaves the existing
                           ' ow.bin unchanged.
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Local, "ow(1).bin")))
                           Assert.Equal(New Byte(9) {}, File.ReadAllBytes(Path.Combine(Local, "ow.bin")))
                       End Sub))
    End Sub
End Class
