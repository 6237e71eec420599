Imports Xunit

''' <summary>
''' Issue 6 (second part): a site's automatic encryption, snapshots, saving and loading the queue,
''' the transfer logs and the Downloads/Uploads context menu, against the local FTP server
''' (folders /tmp/meldemex-ftp/issue6b-*).
''' </summary>
Public Class QueueTests
    Private Const FtpRoot As String = "/tmp/meldemex-ftp/"
    Private Shared ReadOnly Local As String = Path.Combine(Path.GetTempPath(), "issue6b-local")

    Public Sub New()
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local)
        ' The local pane opens on the folder that FCPrevDir.dat names.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "FCPrevDir.dat"), Local)
        File.Delete(Path.Combine(Path.GetTempPath(), "TransferStatus.dat"))
        SaveSetting("CFTP", "LogPaths", "Upload", Path.Combine(Local, "up.log"))
        SaveSetting("CFTP", "LogPaths", "Download", Path.Combine(Local, "down.log"))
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

    ''' <summary>Writes the bookmark i6bsite as the Site Manager does, opening on /issue6b-Name.</summary>
    Private Shared Sub Site(ByVal Name As String, Optional ByVal Key As String = "")
        Dim Pass As String = ""
        CFtpLibrary2.Common.CCryptography.Encrypt("meldepass", Pass)
        For Each P As String() In New String()() {New String() {"Type", "1"}, New String() {"HOST", "127.0.0.1"}, New String() {"PORT", "2121"},
                New String() {"USERNAME", "meldetest"}, New String() {"PASSWORD", Pass}, New String() {"STARTUP", "/issue6b-" & Name},
                New String() {"SERVERTYPE", "0"}, New String() {"ENCRYPT", CStr(Key <> "")}, New String() {"DECRYPT", CStr(Key <> "")},
                New String() {"ENCORDECPASS", If(Key = "", "", CBookmarkSite.EncOrDecObj.EncryptString(Key, "<encryption-key>"))}}
            SaveSetting("CFTP", "i6bsite", P(0), P(1))
        Next
    End Sub

    ''' <summary>A main window connected to i6bsite; the pane is enabled as its listing would.</summary>
    Private Shared Sub Connected(ByVal Body As Action(Of FrmScheduler))
        WithMainWindow(Sub(Frm)
                           Dim R As Object = Member(Frm, "LvRemote")
                           R.Connect("i6bsite")
                           WaitFor(Function() CBool(Member(R, "m_isConnected")) AndAlso Member(R, "m_State") = 1)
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

    ''' <summary>Uploads local files (refreshing the local pane first) and waits for their rows.</summary>
    Private Shared Sub Upload(ByVal Frm As FrmScheduler, ByVal ParamArray Names() As String)
        Member(Frm, "MILocalRefresh").PerformClick()
        SelectIn(Lv(Frm, "LvLocal"), Names)
        Member(Frm, "MILocalUpload").PerformClick()
        WaitRows(Frm, "LvUploads", Names.Length)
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

    Private Shared Sub Click(ByVal Frm As FrmScheduler, ByVal Bar As String, ByVal Button As String)
        Invoke(Frm, Bar & "_ButtonClick", Member(Frm, Bar), New ToolBarButtonClickEventArgs(Member(Frm, Button)))
    End Sub

    ''' <summary>A site with ENCRYPT/DECRYPT and a key uploads an encrypted .enc copy and decrypts it on download.</summary>
    <Fact>
    Public Sub SiteEncryptsUploadsAndDecryptsDownloads()
        Dim D As String = Remote("enc")
        Dim Data(20000) As Byte
        Call New Random(7).NextBytes(Data)
        File.WriteAllBytes(Path.Combine(Local, "plain.bin"), Data)
        Site("enc", "i6bkey")
        Connected(Sub(Frm) Upload(Frm, "plain.bin"))
        Dim Out As String = Path.Combine(Local, "check.bin")
        Assert.True(CFtpLibrary2.Common.CCryptography.DecryptFile(Path.Combine(D, "plain.bin.enc"), "i6bkey", Out, True))
        Assert.Equal(Data, File.ReadAllBytes(Out))
        File.Delete(Path.Combine(Local, "plain.bin"))
        Connected(Sub(Frm)
                      Dim R As ListView = Lv(Frm, "LvRemote")
                      Dim Item As ListViewItem = R.Items.Add("plain.bin.enc", 3)
                      Item.SubItems.Add(CStr(New FileInfo(Path.Combine(D, "plain.bin.enc")).Length))
                      SelectIn(R, "plain.bin.enc")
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
        Dim Sns As String = CFtpLibrary2.Common.CFtpSnapShot.GetSnapshotFilePath("i6bsite"), Seen As String = Path.Combine(Application.StartupPath, "i6bsite.sns")
        File.Delete(Sns)
        File.Delete(Seen)
        Connected(Sub(Frm)
                      Member(Frm, "MIRemoteSnapshot").PerformClick()
                      Until(Frm, Function() File.Exists(Sns) AndAlso Lv(Frm, "LVQueue").Items.Count = 0)
                  End Sub)
        If Sns <> Seen Then File.Copy(Sns, Seen)
        File.WriteAllText(Path.Combine(D, "new.txt"), "brand new")
        File.WriteAllText(Path.Combine(D, "old.txt"), "old, changed")
        Connected(Sub(Frm)
                      Member(Frm, "MIRemoteDownloadNew").PerformClick()
                      WaitRows(Frm, "LVDownloads", 2)
                  End Sub)
        Assert.Equal("brand new", File.ReadAllText(Path.Combine(Local, "new.txt")))
        Assert.Equal("old, changed", File.ReadAllText(Path.Combine(Local, "old.txt")))
        Assert.False(File.Exists(Path.Combine(Local, "same.txt")))
    End Sub
End Class
