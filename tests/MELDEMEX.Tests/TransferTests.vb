Imports Xunit

''' <summary>
''' Transfers and the queue (J41-J56) through FrmScheduler as its Load starts it, against the local
''' FTP server (root /tmp/meldemex-ftp, this class uses its issue6 folder) and SFTP server.
''' </summary>
Public Class TransferTests
    Private Const FtpRoot As String = "/tmp/meldemex-ftp/issue6"
    Private Shared ReadOnly Local As String = Path.Combine(Path.GetTempPath(), "issue6-local")

    Public Sub New()
        For Each D As String In New String() {FtpRoot, Local}
            If Directory.Exists(D) Then Directory.Delete(D, True)
            Directory.CreateDirectory(D)
        Next
        ' The local pane opens on the folder that FCPrevDir.dat names.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "FCPrevDir.dat"), Local)
        File.Delete(Path.Combine(Path.GetTempPath(), "TransferStatus.dat"))
        SaveSetting("CFTP", "LogPaths", "Upload", Path.Combine(Local, "up.log"))
        SaveSetting("CFTP", "LogPaths", "Download", Path.Combine(Local, "down.log"))
    End Sub

    ''' <summary>Writes a bookmark as the Site Manager does; Startup is the remote folder it opens on.</summary>
    Private Shared Sub Site(ByVal Name As String, ByVal Startup As String, Optional ByVal Sftp As Boolean = False, Optional ByVal Key As String = "")
        Dim Pass As String = ""
        CFtpLibrary2.Common.CCryptography.Encrypt("meldepass", Pass)
        SaveSetting("CFTP", Name, "Type", "1")
        SaveSetting("CFTP", Name, "HOST", "127.0.0.1")
        SaveSetting("CFTP", Name, "PORT", If(Sftp, "2222", "2121"))
        SaveSetting("CFTP", Name, "USERNAME", "meldetest")
        SaveSetting("CFTP", Name, "PASSWORD", Pass)
        SaveSetting("CFTP", Name, "STARTUP", Startup)
        SaveSetting("CFTP", Name, "SERVERTYPE", If(Sftp, "1", "0"))
        SaveSetting("CFTP", Name, "ENCRYPT", CStr(Key <> ""))
        SaveSetting("CFTP", Name, "DECRYPT", CStr(Key <> ""))
        SaveSetting("CFTP", Name, "ENCORDECPASS", If(Key = "", "", CBookmarkSite.EncOrDecObj.EncryptString(Key, "CoreCrypto")))
    End Sub

    ''' <summary>Connects the remote pane and waits for its login.</summary>
    Private Shared Sub Connect(ByVal Frm As FrmScheduler, ByVal Name As String)
        Dim Remote As Object = Member(Frm, "LvRemote")
        Remote.Connect(Name)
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
        Remote.SelectedItems.Clear()
        For Each N As String In Names
            Dim Item As ListViewItem = Nothing
            For Each I As ListViewItem In Remote.Items
                If I.Text = N Then Item = I
            Next
            If Item Is Nothing Then
                Dim Full As String = Path.Combine(FtpRoot, N)
                Item = Remote.Items.Add(N, If(Directory.Exists(Full), 1, 3))
                Item.SubItems.Add(If(File.Exists(Full), CStr(New FileInfo(Full).Length), "0"))
            End If
            Item.Selected = True
        Next
    End Sub

    Private Shared Sub SelectLocal(ByVal Frm As FrmScheduler, ByVal ParamArray Names() As String)
        Dim Lv As ListView = Member(Frm, "LvLocal")
        Member(Frm, "MILocalRefresh").PerformClick()
        For Each I As ListViewItem In Lv.Items
            I.Selected = Array.IndexOf(Names, I.Text) >= 0
        Next
    End Sub

    Private Shared Function Rows(ByVal Frm As FrmScheduler, ByVal List As String) As Integer
        Return CType(Member(Frm, List), ListView).Items.Count
    End Function

    <Fact>
    Public Sub UploadFilesAndFoldersThroughQueue()
        Dim Data() As Byte = New Byte(70000) {}
        Call New Random(6).NextBytes(Data)
        File.WriteAllBytes(Path.Combine(Local, "up.bin"), Data)
        Directory.CreateDirectory(Path.Combine(Local, "updir", "sub"))
        File.WriteAllText(Path.Combine(Local, "updir", "sub", "deep.txt"), "deep")
        Site("i6ftp", "/issue6")
        WithMainWindow(Sub(Frm)
                           Connect(Frm, "i6ftp")
                           SelectLocal(Frm, "up.bin", "updir")
                           Member(Frm, "MILocalUpload").PerformClick()
                           WaitFor(Function() Rows(Frm, "LvUploads") = 2)
                           Assert.Equal(Data, File.ReadAllBytes(Path.Combine(FtpRoot, "up.bin")))
                           Assert.Equal("deep", File.ReadAllText(Path.Combine(FtpRoot, "updir", "sub", "deep.txt")))
                           Assert.Contains(vbTab & "up.bin" & vbTab, File.ReadAllText(Path.Combine(Local, "up.log")))
                       End Sub)
    End Sub
End Class
