Imports Xunit

''' <summary>
''' Connect and browse (issue 5): Site Manager, bookmarks, quick connect, the remote pane against the
''' local FTP and SFTP servers, through FrmScheduler as the program joins it.
''' </summary>
Public Class BrowseTests
    ''' <summary>
    ''' The bookmarks' startup folder "/i5" lists what is written here: a remote folder made through
    ''' the program is checked by looking for it under this path.
    ''' </summary>
    Private Const Ftp As String = "/tmp/meldemex-ftp/i5"

    ''' <summary>Writes a site as the Site Manager stores it.</summary>
    Friend Shared Sub Bookmark(ByVal Name As String, ByVal Port As Integer, ByVal Startup As String, Optional ByVal Password As String = "meldepass")
        ' Encrypt is given the plain password and Cipher. Whatever Cipher holds afterwards is
        ' stored as PASSWORD, so the Site Manager reads a site as if it had saved it itself.
        Dim Cipher As String = ""
        CFtpLibrary2.Common.CCryptography.Encrypt(Password, Cipher)
        ' Each pair becomes one value under section Name of the CFTP settings. SERVERTYPE is "1"
        ' only for port 2222, the SFTP server, and "0" for every other port. For example,
        ' Bookmark("i5ftp", 2121, "/i5") stores SERVERTYPE "0" and STARTUP "/i5".
        For Each KV As String() In New String()() {New String() {"Type", "1"}, New String() {"HOST", "127.0.0.1"}, New String() {"PORT", CStr(Port)},
                New String() {"USERNAME", "meldetest"}, New String() {"PASSWORD", Cipher}, New String() {"STARTUP", Startup},
                New String() {"SERVERTYPE", IIf(Port = 2222, "1", "0")}, New String() {"ENCRYPT", "False"}, New String() {"DECRYPT", "False"}}
            SaveSetting("CFTP", Name, KV(0), KV(1))
        Next
    End Sub

    ''' <summary>A fresh remote folder: a.txt ("hello") and folder d holding b.txt.</summary>
    Friend Shared Sub FtpFolder()
        ' Deleting the whole tree first matters because earlier tests rename, move, create and
        ' delete entries there. Every caller expects exactly a.txt and d at the start, and a.txt's
        ' 5 bytes of "hello" are the size the listing tests check.
        If Directory.Exists(Ftp) Then Directory.Delete(Ftp, True)
        Directory.CreateDirectory(Ftp & "/d")
        File.WriteAllText(Ftp & "/a.txt", "hello")
        File.WriteAllText(Ftp & "/d/b.txt", "bb")
    End Sub

    ''' <summary>Clicks a button of the next message box (Mono's MessageBoxForm) with this title.</summary>
    Friend Shared Sub Answer(ByVal Title As String, ByVal Button As String)
        ' A message box is modal and blocks the click that opens it. So the answer is armed first,
        ' as a timer polling every 100 ms. Its ticks still run while the box's own message loop is
        ' pumping.
        Dim Tick As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tick.Tick, Sub()
                                  For Each F As Form In Application.OpenForms
                                      ' Only a visible MessageBoxForm with exactly this title
                                      ' counts. The timer stops at the first match, so one call
                                      ' answers one box. Until a match appears it keeps polling.
                                      If F.GetType.Name = "MessageBoxForm" AndAlso F.Visible AndAlso F.Text = Title Then
                                          Tick.Stop()
                                          For Each C As Control In F.Controls
                                              ' Button texts can carry "&" mnemonic markers, such
                                              ' as "&Yes", so these are removed before comparing
                                              ' with the wanted caption.
                                              If TypeOf C Is Button AndAlso C.Text.Replace("&", "") = Button Then CType(C, Button).PerformClick()
                                          Next
                                          ' The loop is left at once because clicking the button
                                          ' closes the box, which changes Application.OpenForms
                                          ' while it is being enumerated.
                                          Exit For
                                      End If
                                  Next
                              End Sub
        Tick.Start()
    End Sub

    ''' <summary>Selects only the named rows.</summary>
    Friend Shared Sub SelectOnly(ByVal Lv As ListView, ByVal ParamArray Name() As String)
        ' Every row is set, so rows not named are deselected. Called with no names, it clears the
        ' selection, as Copy Path does for the current folder.
        For Each I As ListViewItem In Lv.Items
            I.Selected = Array.IndexOf(Name, I.Text) >= 0
        Next
    End Sub

    ''' <summary>
    ''' Row texts are sorted and joined with commas, so a comparison does not depend on the list's
    ''' display order. For example, rows "d" then "a.txt" give "a.txt,d", and an empty list gives
    ''' "".
    ''' </summary>
    Friend Shared Function Names(ByVal Lv As ListView) As String
        Dim L As New List(Of String)
        For Each I As ListViewItem In Lv.Items
            L.Add(I.Text)
        Next
        L.Sort()
        Return String.Join(",", L)
    End Function

    ''' <summary>
    ''' Gives the first row with exactly this text, or Nothing. Wait conditions test for Nothing to
    ''' tell that a row has not appeared yet.
    ''' </summary>
    Friend Shared Function Row(ByVal Lv As ListView, ByVal Name As String) As ListViewItem
        For Each I As ListViewItem In Lv.Items
            If I.Text = Name Then Return I
        Next
        Return Nothing
    End Function

    ''' <summary>Waits until the remote list is idle and shows these names.</summary>
    Friend Shared Sub Listed(ByVal Lv As Object, ByVal Expected As String, Optional ByVal Seconds As Integer = 30)
        Try
            ' Lv is an Object, so State and Enabled are bound late. State 1 is taken as idle. All
            ' three conditions must hold together within Seconds, otherwise the wait fails.
            WaitFor(Function() CInt(Lv.State) = 1 AndAlso Lv.Enabled AndAlso Names(Lv) = Expected, Seconds)
        Catch ex As Exception
            ' On a timeout the error shows the list's state, its enabled flag, the names actually
            ' listed and the text of RFTSvrMsg, reached through the list's m_Parent. The original
            ' failure is kept as the inner exception.
            Throw New Exception("state=" & CInt(Lv.State) & " enabled=" & Lv.Enabled & " names=" & Names(Lv) & " log=" & CStr(Member(Member(Lv, "m_Parent"), "RFTSvrMsg").Text), ex)
        End Try
    End Sub

    ''' <summary>File > Site Manager, select the site, Connect.</summary>
    Friend Shared Sub SiteManagerConnect(ByVal Frm As FrmScheduler, ByVal Site As String)
        ' The handler is armed before MIConnect is clicked, because FrmSites is modal. It selects
        ' the site and presses BtnOk in place of a user.
        OnDialog(Of FrmSites)(Sub(F)
                                  F.SelectNode(Site)
                                  Member(F, "BtnOk").PerformClick()
                              End Sub)
        ' The tree is shared with other tests: the site is put in it just before the dialog reads it.
        Dim List As String = GetSetting("CFTP", "Bookmarks", "Value", "")
        ' A vbCrLf is put in front so that the check matches whole lines, the first line included.
        ' For the list "x\r\ni5ftp\r\n", the check looks for "\r\ni5ftp\r\n" in
        ' "\r\nx\r\ni5ftp\r\n" and finds it. A site named "i5" would not match that line. A site
        ' that is missing is appended with its own trailing vbCrLf.
        If Not (vbCrLf & List).Contains(vbCrLf & Site & vbCrLf) Then SaveSetting("CFTP", "Bookmarks", "Value", List & Site & vbCrLf)
        Member(Frm, "MIConnect").PerformClick()
    End Sub

    ''' <summary>
    ''' Runs the main window with a short idle time (CTO, seconds) for the browsing connection, so
    ''' that it ends by itself before the window closes; the setting is put back.
    ''' </summary>
    Friend Shared Sub WithShortIdle(ByVal Body As Action(Of FrmScheduler))
        ' An empty result means CTO was not set before. The Finally block then deletes the key
        ' rather than leaving "8" or an empty value, even when Body fails.
        Dim Cto As String = GetSetting("CFTP", "CTO", "VALUE", "")
        SaveSetting("CFTP", "CTO", "VALUE", "8")
        Try
            WithMainWindow(Body)
        Finally
            If Cto = "" Then DeleteSetting("CFTP", "CTO") Else SaveSetting("CFTP", "CTO", "VALUE", Cto)
        End Try
    End Sub

    ''' <summary>Site Manager connect, the listing, then the idle timeout ends the connection.</summary>
    <Fact>
    Public Sub SiteManagerConnectsListsAndIdlesOut()
        FtpFolder()
        Bookmark("i5ftp", 2121, "/i5")
        WithShortIdle(Sub(Frm)
                           Dim Lv = Member(Frm, "LvRemote")
                           ' Before any connection, remote Create Directory is disabled. After the
                           ' listing it must be enabled.
                           Assert.False(Member(Frm, "MIRemoteCreateDirectory").Enabled)
                           SiteManagerConnect(Frm, "i5ftp")
                           Listed(Lv, "a.txt,d")
                           Dim A As ListViewItem = Row(Lv, "a.txt"), D As ListViewItem = Row(Lv, "d")
                           ' SubItems(1) holds the size, 5 for "hello", and SubItems(3) holds the
                           ' permission string.
                           Assert.Equal("5", A.SubItems(1).Text)
                           Assert.StartsWith("-rw", A.SubItems(3).Text)
                           ' Tags hold full remote paths. A folder's path ends with "/", for
                           ' example "/i5/d/", while a file's does not.
                           Assert.Equal("/i5/a.txt", A.Tag)
                           ' Folders use image 1, and files get an image above 1.
                           Assert.True(A.ImageIndex > 1)
                           Assert.Equal(1, D.ImageIndex)
                           Assert.Equal("/i5/d/", D.Tag)
                           Assert.Contains("i5", CStr(Member(Frm, "CmbRemote").Text))
                           ' The status bar counts the listed folders and files and adds up the
                           ' file sizes: folder d, file a.txt, and its 5 bytes.
                           Assert.Equal("Total: 1 Folder(s) and 1 File(s) with 5 bytes", Member(Frm, "sbRemote").Panels(0).Text)
                           Assert.True(Member(Frm, "MIRemoteCreateDirectory").Enabled)
                           WaitFor(Function() Member(Frm, "TBBServerInfo").Enabled)
                           ' With CTO at 8 seconds the connection must drop by itself. This shows
                           ' as a disabled Disconnect button and m_isConnected false within 30
                           ' seconds.
                           WaitFor(Function() Not Member(Frm, "TBBDisconnect").Enabled AndAlso Not Member(Lv, "m_isConnected"), 30)
                           ' Refresh reconnects; a folder opened after it ends idle as well.
                           Member(Frm, "MIRemoteRefreshDirectory").PerformClick()
                           Listed(Lv, "a.txt,d")
                           SelectOnly(Lv, "d")
                           ' Calling the protected OnDoubleClick directly stands in for a real
                           ' double-click on the selected row d.
                           Invoke(Lv, "OnDoubleClick", EventArgs.Empty)
                           Listed(Lv, "b.txt")
                           ' The connection made by the folder change must idle out as well.
                           WaitFor(Function() Not Member(Lv, "m_isConnected"), 30)
                       End Sub)
    End Sub

    <Fact>
    Public Sub WrongPasswordLeavesTheListEmptyAndLogsTheError()
        ' The bookmark points at "/" with the password "wrong", so the login must fail.
        Bookmark("i5bad", 2121, "/", "wrong")
        Dim Tla As String = GetSetting("CFTP", "TLA", "VALUE", "")
        ' TLA is set to "1" only for this test. The Finally block restores the old value, or
        ' deletes the key when there was none.
        SaveSetting("CFTP", "TLA", "VALUE", "1")
        Try
            WithMainWindow(Sub(Frm)
                               Dim Lv = Member(Frm, "LvRemote")
                               ' The toolbar's Connect drop-down: its menu of bookmarks, then the site's item.
                               Dim List As String = GetSetting("CFTP", "Bookmarks", "Value", "")
                               ' This is the same whole-line check as in SiteManagerConnect, so
                               ' i5bad is added to the bookmark list only once.
                               If Not (vbCrLf & List).Contains(vbCrLf & "i5bad" & vbCrLf) Then SaveSetting("CFTP", "Bookmarks", "Value", List & "i5bad" & vbCrLf)
                               ' The site menus are rebuilt from the bookmarks, so CMSites
                               ' contains an item for i5bad that can be clicked.
                               Invoke(Frm, "CreateSiteMenus", CBookmarks.GetBookmarks())
                               For Each Mi As MenuItem In Member(Frm, "CMSites").MenuItems
                                   If Mi.Text = "i5bad" Then Mi.PerformClick()
                               Next
                               ' 530 is the FTP reply code for a login that was not accepted. The
                               ' test waits until it appears in the server message log.
                               WaitFor(Function() CStr(Member(Frm, "RFTSvrMsg").Text).Contains("530"))
                               WaitFor(Function() CInt(Lv.State) = 1 AndAlso Not Member(Frm, "TBBDisconnect").Enabled)
                               ' After the refused login the list is idle and empty, not
                               ' connected, and Create Directory stays disabled.
                               Assert.Equal(0, Lv.Items.Count)
                               Assert.False(Member(Lv, "m_isConnected"))
                               Assert.False(Member(Frm, "MIRemoteCreateDirectory").Enabled)
                           End Sub)
        Finally
            If Tla = "" Then DeleteSetting("CFTP", "TLA") Else SaveSetting("CFTP", "TLA", "VALUE", Tla)
        End Try
    End Sub
    ''' <summary>Quick Connect bar on port 2222: an SFTP site, connected and listed (the home folder).</summary>
    <Fact>
    Public Sub QuickConnectListsAnSftpSite()
        ' The folder is made in the SFTP user's home folder. A quick connect has no startup
        ' folder, so the home listing should show i5.
        Directory.CreateDirectory("/home/meldetest/i5")
        WithShortIdle(Sub(Frm)
                          Dim Lv = Member(Frm, "LvRemote")
                          Member(Frm, "TxtAddress").Text = "127.0.0.1"
                          Member(Frm, "TxtUsername").Text = "meldetest"
                          Member(Frm, "TxtPassword").Text = "meldepass"
                          Member(Frm, "TxtPort").Text = "2222"
                          Member(Frm, "BtnQC").PerformClick()
                          ' GetBookMark gives the settings section that the quick connect wrote,
                          ' named with the "~QUICKCONNECT" prefix. Port 2222 gives SERVERTYPE "1",
                          ' matching the rule Bookmark uses.
                          Dim Qc As String = Lv.GetBookMark()
                          Assert.StartsWith("~QUICKCONNECT", Qc)
                          Assert.Equal("1", GetSetting("CFTP", Qc, "SERVERTYPE"))
                          ' The home folder may hold other entries, so the wait checks only for
                          ' row i5. It allows 40 seconds for the SFTP login.
                          WaitFor(Function() CInt(Lv.State) = 1 AndAlso Lv.Enabled AndAlso Not Row(Lv, "i5") Is Nothing, 40)
                          Assert.Equal(1, Row(Lv, "i5").ImageIndex)
                          ' SFTP tags carry the absolute home path, not a path relative to a
                          ' startup folder.
                          Assert.StartsWith("/home/meldetest/i5", CStr(Row(Lv, "i5").Tag))
                          ' Connected: the bar is cleared for the next site.
                          WaitFor(Function() Member(Frm, "TxtAddress").Text = "")
                          WaitFor(Function() Not Member(Lv, "m_isConnected"), 30)
                      End Sub)
    End Sub
    ''' <summary>Quick Connect without a port is FTP on port 21.</summary>
    <Fact>
    Public Sub QuickConnectWithoutPortIsFtp()
        ' FtpFolder ensures that folder i5 exists for the root listing this test expects.
        FtpFolder()
        WithMainWindow(Sub(Frm)
                           Dim Lv = Member(Frm, "LvRemote")
                           Member(Frm, "TxtUsername").Text = "meldetest"
                           Member(Frm, "TxtAddress").Text = "127.0.0.1"
                           Member(Frm, "TxtPassword").Text = "meldepass"
                           Member(Frm, "BtnQC").PerformClick()
                           Dim Qc As String = Lv.GetBookMark()
                           ' With TxtPort empty, the stored section gets port 21 and FTP
                           ' (SERVERTYPE "0").
                           Assert.Equal("21", GetSetting("CFTP", Qc, "PORT"))
                           Assert.Equal("0", GetSetting("CFTP", Qc, "SERVERTYPE"))
                           WaitFor(Function() CInt(Lv.State) = 1 AndAlso Lv.Enabled AndAlso Not Row(Lv, "i5") Is Nothing, 40)
                           ' Without a startup folder the root is listed, so i5's tag is "/i5/".
                           Assert.Equal("/i5/", Row(Lv, "i5").Tag)
                       End Sub)
    End Sub
    ''' <summary>Remote menu: Create Directory, Refresh, Rename (an empty name is refused), Delete; Disconnect.</summary>
    <Fact>
    Public Sub RemoteMenuCreatesRenamesDeletesAndDisconnects()
        FtpFolder()
        Bookmark("i5ftp", 2121, "/i5")
        WithMainWindow(Sub(Frm)
                           Dim Lv = Member(Frm, "LvRemote")
                           SiteManagerConnect(Frm, "i5ftp")
                           Listed(Lv, "a.txt,d")
                           ' The FrmInput handler is armed before Create Directory is clicked. It
                           ' types "nd" and presses OK.
                           OnDialog(Of FrmInput)(Sub(F)
                                                     Member(F, "TxtResult").Text = "nd"
                                                     Member(F, "BtnOK").PerformClick()
                                                 End Sub)
                           Member(Frm, "MIRemoteCreateDirectory").PerformClick()
                           Listed(Lv, "a.txt,d,nd")
                           Assert.True(Directory.Exists(Ftp & "/nd"))
                           SelectOnly(Lv, "a.txt")
                           Member(Frm, "MIRemoteRename").PerformClick()
                           ' An empty new name must be refused by setting CancelEdit. The same
                           ' args object is kept so CancelEdit can be read afterwards.
                           Dim Edit As New LabelEditEventArgs(Row(Lv, "a.txt").Index, "")
                           Invoke(Lv, "OnAfterLabelEdit", Edit)
                           Assert.True(Edit.CancelEdit)
                           Invoke(Lv, "OnAfterLabelEdit", New LabelEditEventArgs(Row(Lv, "a.txt").Index, "r.txt"))
                           ' The rename goes through the server. The test waits for the file under
                           ' its new name on disk and for the list to be idle again.
                           WaitFor(Function() File.Exists(Ftp & "/r.txt") AndAlso CInt(Lv.State) = 1)
                           Assert.False(File.Exists(Ftp & "/a.txt"))
                           ' The listing is refreshed explicitly before checking it, because the
                           ' test does not rely on the rename itself updating the list.
                           Member(Frm, "MIRemoteRefreshDirectory").PerformClick()
                           Listed(Lv, "d,nd,r.txt")
                           SelectOnly(Lv, "r.txt")
                           ' The delete confirmation is titled "Delete". It is answered Yes, armed
                           ' before the menu click that shows it.
                           Answer("Delete", "Yes")
                           Member(Frm, "MIRemoteDelete").PerformClick()
                           Listed(Lv, "d,nd")
                           Assert.False(File.Exists(Ftp & "/r.txt"))
                           ' Disconnect asks for confirmation in a box titled "MELDEMEX".
                           Answer("MELDEMEX", "Yes")
                           Member(Frm, "MIDisconnect").PerformClick()
                           WaitFor(Function() Not Member(Frm, "TBBDisconnect").Enabled AndAlso Not Member(Lv, "m_isConnected"))
                       End Sub)
    End Sub
    ''' <summary>Remote navigation: double-click, Backspace, Enter, the up button, the path combo; CMIThrd ends it.</summary>
    <Fact>
    Public Sub RemoteNavigation()
        FtpFolder()
        Bookmark("i5ftp", 2121, "/i5")
        WithMainWindow(Sub(Frm)
                           Dim Lv = Member(Frm, "LvRemote"), Cmb = Member(Frm, "CmbRemote")
                           SiteManagerConnect(Frm, "i5ftp")
                           Listed(Lv, "a.txt,d")
                           SelectOnly(Lv, "d")
                           Invoke(Lv, "OnDoubleClick", EventArgs.Empty)
                           Listed(Lv, "b.txt")
                           ' Backspace is handled on key-up and goes to the parent folder. Enter
                           ' is handled on key-down and opens the selected folder.
                           Invoke(Lv, "OnKeyUp", New KeyEventArgs(Keys.Back))
                           Listed(Lv, "a.txt,d")
                           SelectOnly(Lv, "d")
                           Invoke(Lv, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                           Listed(Lv, "b.txt")
                           ' BtnRemote goes up one folder, from /i5/d back to /i5.
                           Member(Frm, "BtnRemote").PerformClick()
                           Listed(Lv, "a.txt,d")
                           ' The path combo may hold "/i5/d" or "/i5/d/". The form without the
                           ' trailing slash is tried first, and if FindStringExact gives -1, the
                           ' tag itself is tried. Selecting the entry lists that folder.
                           Cmb.SelectedIndex = Cmb.FindStringExact(CStr(Row(Lv, "d").Tag).TrimEnd("/"c))
                           If Cmb.SelectedIndex < 0 Then Cmb.SelectedIndex = Cmb.FindStringExact(CStr(Row(Lv, "d").Tag))
                           Listed(Lv, "b.txt")
                           ' CMIThrd, the list's own menu item, must end the connection just as an
                           ' idle timeout does.
                           Member(Lv, "CMIThrd").PerformClick()
                           WaitFor(Function() Not Member(Frm, "TBBDisconnect").Enabled AndAlso Not Member(Lv, "m_isConnected"))
                       End Sub)
    End Sub
    ''' <summary>Local pane: the menus fill, folder navigation (up with no folder listed too), Copy and Paste of a file, the directory information.</summary>
    <Fact>
    Public Sub LocalPane()
        Dim Local As String = "/tmp/i5local"
        ' A fresh local tree holds f.txt with 4 bytes ("ffff") and an empty folder s.
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local & "/s")
        File.WriteAllText(Local & "/f.txt", "ffff")
        WithMainWindow(Sub(Frm)
                           Dim LvL = Member(Frm, "LvLocal")
                           ' A fresh start lists no local folder here (its "c:\" is no drive): folder up does nothing.
                           Assert.Null(LvL.Tag)
                           Member(Frm, "BtnLocalFolderup").PerformClick()
                           Assert.Null(LvL.Tag)
                           ' The Local menu is filled from the start, lent to the context menu while it is open, and given back.
                           Assert.Equal(17, Member(Frm, "MILocal").MenuItems.Count)
                           Invoke(Member(Frm, "CMLocal"), "OnPopup", EventArgs.Empty)
                           Assert.Equal(17, Member(Frm, "CMLocal").MenuItems.Count)
                           Invoke(Member(Frm, "CMLocal"), "OnCollapse", EventArgs.Empty)
                           Assert.Equal(17, Member(Frm, "MILocal").MenuItems.Count)
                           Dim Cmb = Member(Frm, "CmbLocal")
                           ' The local list's Tag holds the folder being listed. Picking "/" in
                           ' CmbLocal lists the root and sets Tag to "/".
                           Cmb.SelectedIndex = Cmb.FindStringExact("/")
                           Assert.Equal("/", CStr(LvL.Tag))
                           SelectOnly(LvL, "tmp")
                           ' The form's handler is called with the list as sender, as a real
                           ' double-click would call it. The test goes down through tmp and then
                           ' i5local.
                           Invoke(Frm, "LvLocal_DoubleClick", LvL, EventArgs.Empty)
                           SelectOnly(LvL, "i5local")
                           Invoke(Frm, "LvLocal_DoubleClick", LvL, EventArgs.Empty)
                           Assert.Equal("f.txt,s", Names(LvL))
                           SelectOnly(LvL, "f.txt")
                           ' Copy remembers f.txt. Enter then opens s, and Paste writes the copy
                           ' into the folder now listed, which shows only f.txt afterwards.
                           Member(Frm, "MICopyFile").PerformClick()
                           SelectOnly(LvL, "s")
                           Invoke(Frm, "LvLocal_KeyDown", LvL, New KeyEventArgs(Keys.Enter))
                           Assert.Equal(Local & "/s", CStr(LvL.Tag))
                           Member(Frm, "MIPasteFile").PerformClick()
                           Assert.Equal("ffff", File.ReadAllText(Local & "/s/f.txt"))
                           Assert.Equal("f.txt", Names(LvL))
                           ' Backspace on key-up goes back to Local, and the path box is expected
                           ' to show it.
                           Invoke(Frm, "LvLocal_KeyUp", LvL, New KeyEventArgs(Keys.Back))
                           Assert.Equal(Local, CStr(LvL.Tag))
                           Assert.Equal(Local, Cmb.Text) ' the path box shows the folder gone up to, found in its history
                           ' Picking a folder from the path history lists it again.
                           Cmb.SelectedIndex = Cmb.FindStringExact("/tmp")
                           Assert.Equal("/tmp", CStr(LvL.Tag))
                       End Sub)
    End Sub
    ''' <summary>Runs a program on this machine and gives its output (the server's view of a file).</summary>
    Friend Shared Function Shell(ByVal Cmd As String, ByVal Args As String) As String
        ' Output can be redirected only with UseShellExecute off. The output is read to its end
        ' before WaitForExit, so a full pipe cannot hold the child process. Trimming drops the
        ' trailing newline; for example, "stat -c %a" gives "640".
        Dim P As Process = Process.Start(New ProcessStartInfo(Cmd, Args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Out As String = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return Out.Trim()
    End Function

    ''' <summary>Remote: Move to parent directory, drag onto a folder, File Attributes (chmod), Copy Path.</summary>
    <Fact>
    Public Sub RemoteMovesChmodsAndCopiesPath()
        FtpFolder()
        Bookmark("i5ftp", 2121, "/i5")
        WithMainWindow(Sub(Frm)
                           Dim Lv = Member(Frm, "LvRemote")
                           SiteManagerConnect(Frm, "i5ftp")
                           Listed(Lv, "a.txt,d")
                           SelectOnly(Lv, "d")
                           Invoke(Lv, "OnDoubleClick", EventArgs.Empty)
                           Listed(Lv, "b.txt")
                           SelectOnly(Lv, "b.txt")
                           ' The move's confirmation is titled "ZALVETIA FTP". MIMove moves b.txt
                           ' from d up to /i5, so d lists empty and the file appears at Ftp/b.txt.
                           Answer("ZALVETIA FTP", "Yes")
                           Member(Frm, "MIMove").PerformClick()
                           Listed(Lv, "")
                           Assert.True(File.Exists(Ftp & "/b.txt"))
                           Member(Frm, "BtnRemote").PerformClick()
                           Listed(Lv, "a.txt,b.txt,d")
                           ' Dragging a.txt onto folder d moves it there.
                           SelectOnly(Lv, "a.txt")
                           ' CDragDropData carries the dragged row and the name of its source
                           ' list. The drop point is the top-left of row d plus (8, 4), in screen
                           ' coordinates, so it falls inside that row.
                           Dim Data As New CDragDropData With {.Item = Row(Lv, "a.txt"), .ListviewName = Lv.Name}
                           Dim At As System.Drawing.Point = Lv.PointToScreen(Row(Lv, "d").Bounds.Location + New System.Drawing.Size(8, 4))
                           Answer("ZALVETIA FTP", "Yes")
                           ' The DragEventArgs give no key state, the drop point, and Move as both
                           ' the allowed effect and the effect.
                           Invoke(Frm, "ListViewDragDrop", Lv, New DragEventArgs(New DataObject(Data), 0, At.X, At.Y, DragDropEffects.Move, DragDropEffects.Move))
                           Listed(Lv, "b.txt,d")
                           Assert.Equal("hello", File.ReadAllText(Ftp & "/d/a.txt"))
                           ' File Attributes: 640 typed in the dialog is applied on the server.
                           SelectOnly(Lv, "b.txt")
                           Dim Emptied As String = ""
                           ' The handler runs while FrmFileAttr is open. It checks the digits the
                           ' boxes produce and then applies 640.
                           OnDialog(Of FrmFileAttr)(Sub(F)
                                                        ' A box toggled while the value is emptied fills the digits in.
                                                        Member(F, "TxtAttr").Text = "700"
                                                        ' After "700" all three owner boxes are set. With
                                                        ' the text emptied, clearing owner read leaves write
                                                        ' (2) plus execute (1), so the text becomes "300",
                                                        ' as asserted below.
                                                        Member(F, "TxtAttr").Text = ""
                                                        Member(F, "ChORead").Checked = False
                                                        Emptied = Member(F, "TxtAttr").Text
                                                        Member(F, "TxtAttr").Text = "640"
                                                        Member(F, "BtnOk").PerformClick()
                                                    End Sub)
                           Member(Lv, "MIFileAttributes").PerformClick()
                           ' 640 is read/write for the owner, read for the group and nothing for
                           ' others. The row must show "-rw-r-----", and stat must see the same
                           ' mode on disk.
                           WaitFor(Function() CInt(Lv.State) = 1 AndAlso Row(Lv, "b.txt").SubItems(3).Text = "-rw-r-----")
                           Assert.Equal("640", Shell("stat", "-c %a " & Ftp & "/b.txt"))
                           Assert.Equal("300", Emptied)
                           ' Copy Path: the selected row's full path, then the current folder.
                           SelectOnly(Lv, "b.txt")
                           ' With a row selected, Copy Path gives that row's full path. With
                           ' nothing selected, it gives the current folder, whose trailing "/" is
                           ' trimmed before comparing.
                           Member(Frm, "MIRemoteCopyPath").PerformClick()
                           Assert.Equal("/i5/b.txt", Clipboard.GetText())
                           SelectOnly(Lv)
                           Member(Frm, "MIRemoteCopyPath").PerformClick()
                           Assert.Equal("/i5", Clipboard.GetText().TrimEnd("/"c))
                       End Sub)
    End Sub
    ''' <summary>
    ''' Gives the selected rows' texts in list order, unsorted, joined with commas. It gives "" when
    ''' nothing is selected.
    ''' </summary>
    Friend Shared Function Picked(ByVal Lv As ListView) As String
        Dim L As New List(Of String)
        For Each I As ListViewItem In Lv.SelectedItems
            L.Add(I.Text)
        Next
        Return String.Join(",", L)
    End Function

    ''' <summary>Toolbar Server and Directory Information, Compare Directories on the pane marked active; a remote folder deleted through the queue.</summary>
    <Fact>
    Public Sub ToolbarInfoCompareAndFolderDelete()
        FtpFolder()
        Bookmark("i5ftp", 2121, "/i5")
        ' The local folder shares a.txt, with the same name and contents, with the remote one.
        ' x.txt exists only here, as d exists only on the remote side.
        Dim Local As String = "/tmp/i5cmp"
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local)
        File.WriteAllText(Local & "/a.txt", "hello")
        File.WriteAllText(Local & "/x.txt", "x")
        WithMainWindow(Sub(Frm)
                           Dim Lv = Member(Frm, "LvRemote"), LvL = Member(Frm, "LvLocal"), Cmb = Member(Frm, "CmbLocal"), Text As String = ""
                           ' DirInfo arms the Directory Information dialog. The handler joins its
                           ' folder, folder count, file count and size labels with "|" into Text.
                           ' It must be called before each toolbar click that opens the dialog.
                           Dim DirInfo = Sub() OnDialog(Of MELDEMEX.DirectoryInfo)(Sub(F)
                                                                                       Text = Member(F, "LblDirValue").Text & "|" & Member(F, "LblTDirsValue").Text & "|" & Member(F, "LblTFilesValue").Text & "|" & Member(F, "LblTSizeValue").Text
                                                                                       Member(F, "BtnOk").PerformClick()
                                                                                   End Sub)
                           SiteManagerConnect(Frm, "i5ftp")
                           Listed(Lv, "a.txt,d")
                           ' Items.Add returns the new item's index, so selecting it lists Local
                           ' at once.
                           Cmb.SelectedIndex = Cmb.Items.Add(Local)
                           Assert.Equal("a.txt,x.txt", Names(LvL))
                           OnDialog(Of ServerInfo)(Sub(F)
                                                       Text = Member(F, "TxtServer").Text & "|" & Member(F, "TxtResume").Text
                                                       F.Close()
                                                   End Sub)
                           ClickToolbar(Frm, "TBScheduler", "TBBServerInfo")
                           ' Text holds the server type line and the resume flag, joined with "|".
                           Assert.Equal("UNIX Type: L8|Yes", Text)
                           ' Entering a panel marks that pane as active. The toolbar's Directory
                           ' Information and Compare act on the pane marked last.
                           Invoke(Member(Frm, "PnlRemote"), "OnEnter", EventArgs.Empty)
                           DirInfo()
                           ClickToolbar(Frm, "TBScheduler", "TBBDirectoryInfo")
                           ' The 5 bytes of a.txt show as "0 MB".
                           Assert.Equal("/i5/|1|1|0 MB", Text)
                           ClickToolbar(Frm, "TBScheduler", "TBBCompareDirs")
                           ' Here compare selects, on the active side, the entry with no
                           ' same-named counterpart on the other side: d on the remote side and
                           ' x.txt on the local side.
                           Assert.Equal("d", Picked(Lv))
                           Invoke(Member(Frm, "PnlLocal"), "OnEnter", EventArgs.Empty)
                           DirInfo()
                           ClickToolbar(Frm, "TBScheduler", "TBBDirectoryInfo")
                           Assert.Equal(Local & "|0|2|0 MB", Text)
                           ClickToolbar(Frm, "TBScheduler", "TBBCompareDirs")
                           Assert.Equal("x.txt", Picked(LvL))
                           ' Deleting folder d queues its recursive delete.
                           SelectOnly(Lv, "d")
                           Answer("Delete", "Yes")
                           Member(Frm, "MIRemoteDelete").PerformClick()
                           ' A folder delete goes through the queue, so up to 60 seconds are
                           ' allowed. The test waits for the folder to vanish on disk, then for
                           ' the list to be idle, and then refreshes.
                           WaitFor(Function() Not Directory.Exists(Ftp & "/d"), 60)
                           WaitFor(Function() CInt(Lv.State) = 1)
                           Member(Frm, "MIRemoteRefreshDirectory").PerformClick()
                           Listed(Lv, "a.txt")
                       End Sub)
    End Sub

    ''' <summary>The task dialog's Set Remote Path: the remote folder picker lists the site, refreshes after a disconnect; a picked folder is confirmed.</summary>
    <Fact>
    Public Sub RemoteFolderPickerFromTheTaskDialog()
        FtpFolder()
        Bookmark("i5ftp", 2121, "/i5")
        WithMainWindow(Sub(Frm)
                           Dim Chosen As String = Nothing
                           ' The handlers are nested from the outside in, and each is armed before
                           ' the click that opens its modal dialog. MINew opens FrmTaskSettings.
                           ' Inside it BtnAdd opens FrmRemotePath, and inside that BtnRemoteSelect
                           ' opens the FormScheduler picker.
                           OnDialog(Of FrmTaskSettings)(Sub(D)
                                                            Member(D, "TxtSite").Text = "i5ftp"
                                                            Member(D, "TCTaskSettings").SelectedIndex = 2
                                                            Member(D, "CMBAction").SelectedIndex = 0
                                                            OnDialog(Of FrmRemotePath)(Sub(R)
                                                                                           OnDialog(Of FormScheduler)(Sub(P)
                                                                                                                          Dim Lv = Member(P, "LvRemote")
                                                                                                                          ' Ok only becomes usable once the listing is there,
                                                                                                                          ' so the test waits for both.
                                                                                                                          WaitFor(Function() Names(Lv) = "a.txt,d" AndAlso Member(P, "BtnOk").Enabled)
                                                                                                                          ' F5 after a disconnect reconnects; a folder opened after it, and the way back up, are taken.
                                                                                                                          Lv.Disconnect()
                                                                                                                          WaitFor(Function() Not Member(Lv, "m_isConnected"))
                                                                                                                          Invoke(Lv, "OnKeyUp", New KeyEventArgs(Keys.F5))
                                                                                                                          WaitFor(Function() Names(Lv) = "a.txt,d" AndAlso CInt(Lv.State) = 1)
                                                                                                                          SelectOnly(Lv, "d")
                                                                                                                          Invoke(Lv, "OnDoubleClick", EventArgs.Empty)
                                                                                                                          WaitFor(Function() Names(Lv) = "b.txt")
                                                                                                                          Member(P, "BtnRemote").PerformClick()
                                                                                                                          WaitFor(Function() Names(Lv) = "a.txt,d" AndAlso Member(P, "BtnOk").Enabled)
                                                                                                                          SelectOnly(Lv, "d")
                                                                                                                          ' The picked folder d is returned without a trailing
                                                                                                                          ' slash, "/i5/d", although its row tag is "/i5/d/".
                                                                                                                          Member(P, "BtnOk").PerformClick()
                                                                                                                      End Sub)
                                                                                           Member(R, "BtnRemoteSelect").PerformClick()
                                                                                           ' TxtRemote is read before Cancel closes the dialog.
                                                                                           ' BtnCancel on the task dialog then leaves without
                                                                                           ' adding a task.
                                                                                           Chosen = Member(R, "TxtRemote").Text
                                                                                           Member(R, "BtnCancel").PerformClick()
                                                                                       End Sub)
                                                            Member(D, "BtnAdd").PerformClick()
                                                            Member(D, "BtnCancel").PerformClick()
                                                        End Sub)
                           Member(Frm, "MINew").PerformClick()
                           Assert.Equal("/i5/d", Chosen)
                       End Sub)
    End Sub

    ''' <summary>Local: Create directory, Rename (an empty name is refused), Copy Path, Delete, the watcher, Refresh.</summary>
    <Fact>
    Public Sub LocalFileOperations()
        Dim Local As String = "/tmp/i5ops"
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local)
        File.WriteAllText(Local & "/f.txt", "f")
        WithMainWindow(Sub(Frm)
                           Dim LvL = Member(Frm, "LvLocal"), Cmb = Member(Frm, "CmbLocal")
                           Cmb.SelectedIndex = Cmb.Items.Add(Local)
                           Assert.Equal("f.txt", Names(LvL))
                           ' The answer "nd" is armed for the input dialog that Create Directory
                           ' opens.
                           OnInput("nd")
                           Member(Frm, "MILocalCreateDirectory").PerformClick()
                           Assert.True(Directory.Exists(Local & "/nd"))
                           ' The folder exists on disk at once, but the list is waited for because
                           ' it may update later.
                           WaitFor(Function() Names(LvL) = "f.txt,nd")
                           SelectOnly(LvL, "f.txt")
                           Member(Frm, "MILocalRename").PerformClick()
                           Dim Edit As New LabelEditEventArgs(Row(LvL, "f.txt").Index, "")
                           Invoke(LvL, "OnAfterLabelEdit", Edit)
                           Assert.True(Edit.CancelEdit)
                           Invoke(LvL, "OnAfterLabelEdit", New LabelEditEventArgs(Row(LvL, "f.txt").Index, "g.txt"))
                           Assert.Equal("f", File.ReadAllText(Local & "/g.txt"))
                           WaitFor(Function() Names(LvL) = "g.txt,nd")
                           SelectOnly(LvL, "g.txt")
                           Member(Frm, "MILocalCopyPath").PerformClick()
                           ' Copy Path joins the folder and the name with a backslash, even though
                           ' the folder itself uses "/".
                           Assert.Equal(Local & "\g.txt", Clipboard.GetText())
                           SelectOnly(LvL, "nd")
                           Answer("Delete", "Yes")
                           Member(Frm, "MILocalDelete").PerformClick()
                           ' A local delete is checked right away, without waiting, both on disk
                           ' and in the list.
                           Assert.False(Directory.Exists(Local & "/nd"))
                           Assert.Equal("g.txt", Names(LvL))
                           ' FSWatch adds and removes rows for files changed outside the program.
                           ' Once its events are off, r.txt shows up only after Refresh.
                           File.WriteAllText(Local & "/w.txt", "w")
                           WaitFor(Function() Names(LvL) = "g.txt,w.txt")
                           File.Delete(Local & "/w.txt")
                           WaitFor(Function() Names(LvL) = "g.txt")
                           Member(Frm, "FSWatch").EnableRaisingEvents = False
                           File.WriteAllText(Local & "/r.txt", "r")
                           Member(Frm, "MILocalRefresh").PerformClick()
                           Assert.Equal("g.txt,r.txt", Names(LvL))
                           ' A renamed folder opens under its new name.
                           Directory.CreateDirectory(Local & "/nd")
                           Member(Frm, "MILocalRefresh").PerformClick()
                           ' Calling the handler directly renames the folder on disk but does not
                           ' change the row as a real edit would, so the test sets the text
                           ' itself.
                           Invoke(LvL, "OnAfterLabelEdit", New LabelEditEventArgs(Row(LvL, "nd").Index, "ne"))
                           Row(LvL, "nd").Text = "ne"
                           SelectOnly(LvL, "ne")
                           ' A box titled "MELDEMEX" is armed to be answered OK before the
                           ' double-click.
                           Answer("MELDEMEX", "OK")
                           Invoke(Frm, "LvLocal_DoubleClick", LvL, EventArgs.Empty)
                           ' Opening the renamed row must list the folder under its new name,
                           ' Local/ne.
                           Assert.Equal(Local & "/ne", CStr(LvL.Tag))
                       End Sub)
    End Sub
End Class
