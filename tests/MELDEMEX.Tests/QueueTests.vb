Imports Xunit
Imports System.Linq
Imports System.Drawing

''' <summary>
''' Issue 6 (second part): a site's automatic encryption, snapshots, saving and loading the queue,
''' the transfer logs and the Downloads/Uploads context menu, against the local FTP server
''' (folders /tmp/meldemex-ftp/issue6b-*).
''' </summary>
Public Class QueueTests
    Implements IDisposable
    Private Const FtpRoot As String = "/tmp/meldemex-ftp/"
    Private Shared ReadOnly Local As String = Path.Combine(Path.GetTempPath(), "issue6b-local")
    ' The log settings as they were: put back after each test.
    Private ReadOnly OldLogs() As String = {CLogSettings.GetLog_Download(), CLogSettings.GetLog_Upload(), CStr(CLogSettings.GetNoLog4Downlaod()), CStr(CLogSettings.GetNoLog4Upload())}

    Public Sub Dispose() Implements IDisposable.Dispose
        CLogSettings.SetLogs(OldLogs(0), OldLogs(1), OldLogs(2), OldLogs(3))
    End Sub

    Public Sub New()
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local)
        ' The local pane opens on the folder that FCPrevDir.dat names.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "FCPrevDir.dat"), Local)
        File.Delete(Path.Combine(Path.GetTempPath(), "TransferStatus.dat"))
        CLogSettings.SetLogs(Path.Combine(Local, "down.log"), Path.Combine(Local, "up.log"), "False", "False")
    End Sub

    ''' <summary>A new remote folder issue6b-Name holding Files (name, text pairs).</summary>
    Private Shared Function Remote(ByVal Name As String, ByVal ParamArray Files() As String) As String
        Dim D As String = FtpRoot & "issue6b-" & Name
        If Directory.Exists(D) Then Directory.Delete(D, True)
        Directory.CreateDirectory(D)
        For i As Integer = 0 To Files.Length - 1 Step 2
            File.WriteAllText(Path.Combine(D, Files(i)), Files(i + 1))
        Next
        Return D
    End Function

    ''' <summary>Writes the bookmark i6bName as the Site Manager does, opening on /issue6b-Name.</summary>
    Private Shared Sub Site(ByVal Name As String, Optional ByVal Key As String = "")
        Dim Pass As String = ""
        CFtpLibrary2.Common.CCryptography.Encrypt("meldepass", Pass)
        For Each P As String() In New String()() {New String() {"Type", "1"}, New String() {"HOST", "127.0.0.1"}, New String() {"PORT", "2121"},
                New String() {"USERNAME", "meldetest"}, New String() {"PASSWORD", Pass}, New String() {"STARTUP", "/issue6b-" & Name},
                New String() {"SERVERTYPE", "0"}, New String() {"ENCRYPT", CStr(Key <> "")}, New String() {"DECRYPT", CStr(Key <> "")},
                New String() {"ENCORDECPASS", If(Key = "", "", CBookmarkSite.EncOrDecObj.EncryptString(Key, "<encryption-key>"))}}
            SaveSetting("CFTP", "i6b" & Name, P(0), P(1))
        Next
    End Sub

    ''' <summary>A main window connected to the bookmark i6bName; the pane is enabled as its listing would.</summary>
    Private Shared Sub Connected(ByVal Name As String, ByVal Body As Action(Of FrmScheduler))
        WithMainWindow(Sub(Frm)
                           Dim R As Object = Member(Frm, "LvRemote")
                           R.Connect("i6b" & Name)
                           Until(Frm, Function() CBool(Member(R, "m_isConnected")) AndAlso Member(R, "m_State") = 1)
                           R.Enabled = True
                           Body(Frm)
                       End Sub)
    End Sub

    Private Shared Function Lv(ByVal Frm As FrmScheduler, ByVal Name As String) As ListView
        Return CType(Member(Frm, Name), ListView)
    End Function

    Private Shared Sub SelectIn(ByVal List As ListView, ByVal ParamArray Names() As String)
        For Each I As ListViewItem In List.Items
            I.Selected = Array.IndexOf(Names, I.Text) >= 0
        Next
    End Sub

    ''' <summary>Uploads local files (refreshing the local pane first) and waits for Rows rows (0: does not wait).</summary>
    Private Shared Sub Upload(ByVal Frm As FrmScheduler, ByVal Rows As Integer, ByVal ParamArray Names() As String)
        Member(Frm, "MILocalRefresh").PerformClick()
        SelectIn(Lv(Frm, "LvLocal"), Names)
        Member(Frm, "MILocalUpload").PerformClick()
        If Rows > 0 Then WaitRows(Frm, "LvUploads", Rows)
    End Sub

    Private Shared Sub WaitRows(ByVal Frm As FrmScheduler, ByVal List As String, ByVal N As Integer)
        Until(Frm, Function() Lv(Frm, List).Items.Count = N)
    End Sub

    ''' <summary>Waits for Condition; on a timeout tells what the queue and the message window hold.</summary>
    Private Shared Sub Until(ByVal Frm As FrmScheduler, ByVal Condition As Func(Of Boolean))
        Try
            WaitFor(Condition)
        Catch ex As Exception
            Dim Queue As String = ""
            For Each I As ListViewItem In Lv(Frm, "LVQueue").Items
                Queue &= I.Text & "|" & I.SubItems(1).Text & "|" & I.SubItems(2).Text & "|" & I.ImageIndex & vbLf
            Next
            Throw New Exception(Queue & CStr(Member(Frm, "RFTSvrMsg").Text), ex)
        End Try
    End Sub

    ''' <summary>Selects a remote file, listing it as the pane's listing would (image 3, its size) where it has not.</summary>
    Private Shared Sub SelectRemote(ByVal Frm As FrmScheduler, ByVal Folder As String, ByVal Name As String)
        Dim R As ListView = Lv(Frm, "LvRemote")
        If Not R.Items.Cast(Of ListViewItem).Any(Function(I) I.Text = Name) Then R.Items.Add(Name, 3).SubItems.Add(CStr(New FileInfo(Path.Combine(Folder, Name)).Length))
        SelectIn(R, Name)
    End Sub

    ''' <summary>A site with ENCRYPT/DECRYPT and a key uploads an encrypted .enc copy and decrypts it on download.</summary>
    <Fact>
    Public Sub SiteEncryptsUploadsAndDecryptsDownloads()
        Dim D As String = Remote("enc")
        Dim Data(20000) As Byte
        Call New Random(7).NextBytes(Data)
        File.WriteAllBytes(Path.Combine(Local, "plain.bin"), Data)
        Site("enc", "i6bkey")
        Connected("enc", Sub(Frm) Upload(Frm, 1, "plain.bin"))
        Dim Out As String = Path.Combine(Local, "check.bin")
        Assert.True(CFtpLibrary2.Common.CCryptography.DecryptFile(Path.Combine(D, "plain.bin.enc"), "i6bkey", Out, True))
        Assert.Equal(Data, File.ReadAllBytes(Out))
        File.Delete(Path.Combine(Local, "plain.bin"))
        Connected("enc", Sub(Frm)
                      SelectRemote(Frm, D, "plain.bin.enc")
                      Member(Frm, "MIRemoteDownload").PerformClick()
                      WaitRows(Frm, "LVDownloads", 1)
                  End Sub)
        Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Local, "plain.bin")))
    End Sub

    ''' <summary>Get Snapshot, then Download new files using snapshot fetches only what is new or changed.</summary>
    <Fact>
    Public Sub SnapshotDownloadsOnlyNewFiles()
        Dim D As String = Remote("snap", "old.txt", "old", "same.txt", "same")
        Site("snap")
        ' The library keeps it beside its DLL, the remote pane looks for it beside the program: here they differ.
        Dim Sns As String = CFtpLibrary2.Common.CFtpSnapShot.GetSnapshotFilePath("i6bsnap"), Seen As String = Path.Combine(Application.StartupPath, "i6bsnap.sns")
        For Each Ext As String In {"", ".tmp", ".cur", ".mov"}
            File.Delete(Sns & Ext)
        Next
        File.Delete(Seen)
        Connected("snap", Sub(Frm)
                      Member(Frm, "MIRemoteSnapshot").PerformClick()
                      Until(Frm, Function() File.Exists(Sns) AndAlso Lv(Frm, "LVQueue").Items.Count = 0)
                  End Sub)
        If Sns <> Seen Then File.Copy(Sns, Seen)
        File.WriteAllText(Path.Combine(D, "new.txt"), "brand new")
        File.WriteAllText(Path.Combine(D, "old.txt"), "old, changed")
        Connected("snap", Sub(Frm)
                      ' With no local folder listed nothing is queued (its worker ended the program).
                      Dim Pane As ListView = Lv(Frm, "LvLocal"), Folder As Object = Pane.Tag, Waited As Date = Now.AddSeconds(3)
                      Pane.Tag = Nothing
                      Member(Frm, "MIRemoteDownloadNew").PerformClick()
                      WaitFor(Function() Now > Waited)
                      Assert.Equal(0, Lv(Frm, "LVQueue").Items.Count)
                      Pane.Tag = Folder
                      Member(Frm, "MIRemoteDownloadNew").PerformClick()
                      WaitRows(Frm, "LVDownloads", 2)
                  End Sub)
        Assert.Equal("brand new", File.ReadAllText(Path.Combine(Local, "new.txt")))
        Assert.Equal("old, changed", File.ReadAllText(Path.Combine(Local, "old.txt")))
        Assert.False(File.Exists(Path.Combine(Local, "same.txt")))
    End Sub

    ''' <summary>When the file dialog Dlg opens (a Mono form), types FileName into it and clicks Save/Open.</summary>
    Private Shared Sub OnFileDialog(ByVal Dlg As FileDialog, ByVal FileName As String)
        OnDialog(Of Form)(Sub(D)
                              CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(Dlg), ComboBox).Text = FileName
                              CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(Dlg), Button).PerformClick()
                          End Sub, If(TypeOf Dlg Is SaveFileDialog, "Save As", "Open"))
    End Sub

    Private Shared Function Names(ByVal List As ListView) As String
        Return String.Join(",", List.Items.Cast(Of ListViewItem).Select(Function(I) Path.GetFileName(I.SubItems(1).Text.Replace("\", "/"))))
    End Function

    ''' <summary>A paused queue is reordered by drag, saved, cleared, loaded back in its order, then sent.</summary>
    <Fact>
    Public Sub QueueIsReorderedSavedAndLoaded()
        Dim D As String = Remote("queue")
        For Each N As String In {"a.txt", "b.txt", "c.txt"}
            File.WriteAllText(Path.Combine(Local, N), "queued " & N)
        Next
        Dim Saved As String = Path.Combine(Local, "saved.queue")
        Site("queue")
        Connected("queue", Sub(Frm)
                      Dim Queue As ListView = Lv(Frm, "LVQueue")
                      Member(Frm, "TBBIdle").Pushed = True
                      ClickToolbar(Frm, "TBQueue", "TBBIdle")
                      Member(Frm, "MILocalRefresh").PerformClick()
                      SelectIn(Lv(Frm, "LvLocal"), "a.txt", "b.txt", "c.txt")
                      Member(Frm, "MILocalUpload").PerformClick()
                      Assert.Equal("a.txt,b.txt,c.txt", Names(Queue))
                      ' Drag c.txt onto the first row.
                      SelectIn(Queue, "")
                      Queue.Items(2).Selected = True
                      Dim Drag As New DataObject(New CDragDropData With {.Item = Queue.Items(2), .ListviewName = Queue.Name})
                      Dim Target As Point = Queue.PointToScreen(Queue.Items(0).Bounds.Location + New Size(3, 3))
                      Invoke(Frm, "ListViewDragDrop", Queue, New DragEventArgs(Drag, 0, Target.X, Target.Y, DragDropEffects.Move, DragDropEffects.Move))
                      Assert.Equal("c.txt,a.txt,b.txt", Names(Queue))
                      ' Drop a.txt and b.txt onto b.txt itself: nothing moves.
                      SelectIn(Queue, "")
                      Queue.Items(1).Selected = True
                      Queue.Items(2).Selected = True
                      Target = Queue.PointToScreen(Queue.Items(2).Bounds.Location + New Size(3, 3))
                      Invoke(Frm, "ListViewDragDrop", Queue, New DragEventArgs(Drag, 0, Target.X, Target.Y, DragDropEffects.Move, DragDropEffects.Move))
                      Assert.Equal("c.txt,a.txt,b.txt", Names(Queue))
                      OnFileDialog(Member(Frm, "SaveQueueFileDialog"), Saved)
                      ClickToolbar(Frm, "TBQueue", "TBBSaveQueue")
                      ClickToolbar(Frm, "TBQueue", "TBBClear")
                      Assert.Equal(0, Queue.Items.Count)
                      OnFileDialog(Member(Frm, "OpenQueueFileDialog"), Saved)
                      ClickToolbar(Frm, "TBQueue", "TBBLoadQueue")
                      Assert.Equal("c.txt,a.txt,b.txt", Names(Queue))
                      Member(Frm, "TBBIdle").Pushed = False
                      ClickToolbar(Frm, "TBQueue", "TBBIdle")
                      WaitRows(Frm, "LvUploads", 3)
                  End Sub)
        For Each N As String In {"a.txt", "b.txt", "c.txt"}
            Assert.Equal("queued " & N, File.ReadAllText(Path.Combine(D, N)))
        Next
    End Sub

    ''' <summary>Upload logging on writes the upload's record to the options' upload log; download logging off writes none.</summary>
    <Fact>
    Public Sub TransfersAreLoggedUnlessSwitchedOff()
        Dim D As String = Remote("log", "down.txt", "from the server")
        File.WriteAllText(Path.Combine(Local, "up.txt"), "to the server")
        Site("log")
        Dim UpLog As String = Path.Combine(Local, "up.log"), DownLog As String = Path.Combine(Local, "down.log")
        CLogSettings.SetLogs(DownLog, UpLog, "True", "False")
        Connected("log", Sub(Frm)
                             Member(Frm, "TBBIdle").Pushed = True
                             Upload(Frm, 0, "up.txt")
                             SelectRemote(Frm, D, "down.txt")
                             Member(Frm, "MIRemoteDownload").PerformClick()
                             Member(Frm, "TBBIdle").Pushed = False
                             ClickToolbar(Frm, "TBQueue", "TBBIdle")
                             WaitRows(Frm, "LvUploads", 1)
                             WaitRows(Frm, "LVDownloads", 1)
                         End Sub)
        Assert.Equal("to the server", File.ReadAllText(Path.Combine(D, "up.txt")))
        Assert.Equal("from the server", File.ReadAllText(Path.Combine(Local, "down.txt")))
        Dim Rec() As String = File.ReadAllLines(UpLog).Single().Split(CChar(vbTab))
        Assert.Equal({"0", "up.txt", "i6blog", "", Local & "\up.txt"}, Rec.Skip(1).Take(5).ToArray())
        Assert.False(File.Exists(DownLog))
    End Sub

    ''' <summary>The Uploads list's context menu: Goto file location shows the file in the local pane; Clear list empties the list.</summary>
    <Fact>
    Public Sub TransferMenuGoesToLocationAndClears()
        Remote("menu")
        File.WriteAllText(Path.Combine(Local, "loc.txt"), "located")
        Site("menu")
        Connected("menu", Sub(Frm)
                      Upload(Frm, 1, "loc.txt")
                      Dim Uploads As ListView = Lv(Frm, "LvUploads"), Menu As ContextMenu = Member(Frm, "CMTransfer")
                      Dim Pane As ListView = Lv(Frm, "LvLocal")
                      Pane.Items.Clear()
                      Pane.Tag = ""
                      ' The user opens the Uploads tab first: a list off screen has no selection under Mono.
                      Dim Page As Control = Uploads
                      While Not TypeOf Page Is TabPage
                          Page = Page.Parent
                      End While
                      CType(Page.Parent, TabControl).SelectedTab = Page
                      Uploads.Select()
                      Uploads.Items(0).Selected = True
                      ' As ContextMenu.Show does before it tracks the menu: the source control, then Popup.
                      GetType(ContextMenu).GetFields(Flags).First(Function(F) F.FieldType Is GetType(Control)).SetValue(Menu, Uploads)
                      Invoke(Menu, "OnPopup", EventArgs.Empty)
                      Assert.True(Member(Frm, "MILocation").Enabled AndAlso Member(Frm, "MIClearList").Enabled)
                      Member(Frm, "MILocation").PerformClick()
                      Assert.Equal("loc.txt", Pane.SelectedItems.Cast(Of ListViewItem).Single().Text)
                      Assert.Equal(Path.GetFullPath(Local), Path.GetFullPath(CStr(Pane.Tag)).TrimEnd("/"c, "\"c))
                      Uploads.Select()
                      Member(Frm, "MIClearList").PerformClick()
                      Assert.Equal(0, Uploads.Items.Count)
                      Assert.Equal("Uploads: 0", CStr(Member(Frm, "SBPUploads").Text))
                  End Sub)
    End Sub
End Class
