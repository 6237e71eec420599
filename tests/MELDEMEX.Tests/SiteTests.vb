Imports Xunit

''' <summary>
''' Issue 8: the Site Manager (J70-J78) and the firewall/proxy settings, through FrmSites as the program opens it.
''' Sites are named "i8site*"; global settings changed here are put back.
''' </summary>
Public Class SiteTests
    ''' <summary>
    ''' Path of the log written for mail sent to the local SMTP server on 127.0.0.1.
    ''' KeyIsConfirmedSavedAndMailed polls it for the mailed key text, and other test classes can
    ''' read it too because it is Friend.
    ''' </summary>
    Friend Const SmtpLog As String = "/tmp/meldemex-smtp.log"

    ''' <summary>When a message box with a button named Button opens, remembers its text and clicks that button.</summary>
    Friend Shared Sub OnBox(ByVal Button As String, Optional ByVal Seen As List(Of String) = Nothing)
        ' A WinForms timer ticks on the UI thread's message loop, which keeps running while a
        ' modal box is shown. That is why OnBox must be called before the click that opens the
        ' box, and why it returns at once. The timer stops only when a matching button is found,
        ' so a box that never appears leaves it ticking every 100 ms.
        Dim Tick As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tick.Tick, Sub()
                                  For Each F As Form In Application.OpenForms
                                      ' The box is recognised by its form class name and must be
                                      ' visible, so a box that is already closing is not clicked a
                                      ' second time.
                                      If F.GetType().Name = "MessageBoxForm" AndAlso F.Visible Then
                                          For Each C As Control In F.Controls
                                              If TypeOf C Is Button AndAlso C.Text = Button Then
                                                  ' The timer stops before the click, so each OnBox
                                                  ' call answers exactly one box. Several calls can be
                                                  ' armed at once, one per expected box; each matches
                                                  ' only the box that has its button caption, as with
                                                  ' the Yes confirmation followed by the OK report.
                                                  Tick.Stop()
                                                  ' The text is read before PerformClick, because the
                                                  ' click closes the box and returns control to the
                                                  ' code that opened it.
                                                  If Seen IsNot Nothing Then Seen.Add(CStr(Member(F, "msgbox_text")))
                                                  CType(C, Button).PerformClick()
                                                  Exit Sub
                                              End If
                                          Next
                                      End If
                                  Next
                              End Sub
        Tick.Start()
    End Sub

    ''' <summary>Opens the Site Manager with a site i8site (127.0.0.1:2121, meldetest) made through its own buttons and fields.</summary>
    Private Shared Sub WithSite(ByVal Body As Action(Of FrmSites))
        ' Every step runs inside RunSta, including the site setup and Body, so the form and its
        ' handlers are used from one thread.
        RunSta(Sub()
                   ' Sites left over from an earlier run are removed first, so the names this
                   ' class creates are free. These include the clone's generated i8site_1 and the
                   ' rename target i8site_2. A non-empty Type value is taken as proof that a site
                   ' exists.
                   For Each Name As String In New String() {"i8site", "i8site_1", "i8site_2", "my_i8site_1"}
                       If GetSetting("CFTP", Name, "Type", "") <> "" Then RemoveSite(Name)
                   Next
                   ' Show runs the form's Load, so the tree and fields exist before AddSite
                   ' selects and edits nodes.
                   Dim F As New FrmSites
                   F.Show()
                   Try
                       AddSite(F, "i8site")
                       F.SelectNode("i8site")
                       Member(F, "RbNormal").PerformClick()
                       ' Each pair holds a text box and its value. Pair is typed Object() so that
                       ' .Text is set through late binding.
                       For Each Pair As Object() In New Object()() {New Object() {Member(F, "TxtHost"), "127.0.0.1"}, New Object() {Member(F, "TxtPort"), "2121"},
                                                                     New Object() {Member(F, "TxtUsername"), "meldetest"}, New Object() {Member(F, "TxtPassword"), "meldepass"}}
                           Pair(0).Text = Pair(1)
                           ' Setting Text does not raise Leave, so the Leave handler is called
                           ' directly. The settings asserted right after WithSite (HOST, PORT,
                           ' PASSWORD) are only there because this handler stores them.
                           Invoke(F, "Txt_Leave", Pair(0), EventArgs.Empty)
                       Next
                       ' The form is closed in Finally, so a failed assertion in Body does not
                       ' leave it open for the next test.
                       Body(F)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub SiteDetailsSaveCloneRenameDeleteAndTest()
        WithSite(Sub(F)
                     ' These values are already saved because WithSite raised Txt_Leave for each
                     ' field; no OK or Apply was clicked.
                     Assert.Equal("127.0.0.1", GetSetting("CFTP", "i8site", "HOST"))
                     Assert.Equal("2121", GetSetting("CFTP", "i8site", "PORT"))
                     ' Bookmarks holds site names, each followed by vbCrLf, which is how
                     ' ExportedSitesAreImported appends to it as well.
                     Assert.Contains("i8site" & vbCrLf, GetSetting("CFTP", "Bookmarks", "Value"))
                     Dim Pwd As String = GetSetting("CFTP", "i8site", "PASSWORD")
                     Assert.NotEqual("meldepass", Pwd)
                     ' The second argument receives the plain text, so Pwd is replaced in place.
                     ' Equality with meldepass shows the stored value is the encrypted form of
                     ' what was typed.
                     CFtpLibrary2.Common.CCryptography.Decrypt(Pwd, Pwd)
                     Assert.Equal("meldepass", Pwd)
                     ' Test: the connection check against the local server.
                     Member(F, "BtnConnection").PerformClick()
                     ' The connection result is polled through WaitFor rather than read once after
                     ' the click.
                     WaitFor(Function() Member(F, "LblConnection").Text = "Connection successful")
                     ' Clone, then delete the clone (Yes in the confirmation); a site whose name ends with the
                     ' clone's stays listed.
                     AddSite(F, "my_i8site_1")
                     ' AddSite leaves the root selected, so i8site is selected again before
                     ' cloning.
                     F.SelectNode("i8site")
                     Member(F, "btnClone").PerformClick()
                     ' EndEdit(True) cancels the label edit the clone starts, so the clone keeps
                     ' its generated name i8site_1.
                     Member(F, "TvSites").SelectedNode.EndEdit(True)
                     Assert.Equal("meldetest", GetSetting("CFTP", "i8site_1", "USERNAME"))
                     ' The clone carries the stored password value unchanged, so both sites hold
                     ' the same encrypted text.
                     Assert.Equal(GetSetting("CFTP", "i8site", "PASSWORD"), GetSetting("CFTP", "i8site_1", "PASSWORD"))
                     ' The confirmation is modal, so its answer is armed before BtnDel is clicked.
                     OnBox("Yes")
                     Member(F, "BtnDel").PerformClick()
                     Assert.Equal("", GetSetting("CFTP", "i8site_1", "HOST", ""))
                     ' A vbCrLf is put before both the list and the name so that only whole
                     ' entries match. For example, the list entry my_i8site_1 followed by vbCrLf
                     ' contains "i8site_1" plus vbCrLf. Without the leading separator, this
                     ' DoesNotContain would fail because of the site kept on purpose.
                     Assert.DoesNotContain(vbCrLf & "i8site_1" & vbCrLf, vbCrLf & GetSetting("CFTP", "Bookmarks", "Value"))
                     Assert.Contains(vbCrLf & "my_i8site_1" & vbCrLf, vbCrLf & GetSetting("CFTP", "Bookmarks", "Value"))
                     ' Anonymous login, then back.
                     F.SelectNode("i8site")
                     ' Checked is set before the Click handler runs, so the handler finds the
                     ' anonymous option already selected when it stores ISANONYMOUS.
                     Member(F, "RbAnonymous").Checked = True
                     Member(F, "RbAnonymous").PerformClick()
                     ' The flag is stored as the upper-case string TRUE.
                     Assert.Equal("TRUE", GetSetting("CFTP", "i8site", "ISANONYMOUS"))
                     Assert.False(Member(F, "TxtUsername").Enabled)
                     Member(F, "RbNormal").Checked = True
                     Member(F, "RbNormal").PerformClick()
                     ' Going back to a normal login restores the saved username into the field,
                     ' which the anonymous state had disabled.
                     Assert.Equal("meldetest", Member(F, "TxtUsername").Text)
                     ' Connect with an empty host: refused with a message, the dialog stays open.
                     Member(F, "TxtHost").Text = ""
                     Dim Seen As New List(Of String)
                     OnBox("OK", Seen)
                     Member(F, "BtnOk").PerformClick()
                     ' Seen(0) is filled by the OnBox handler before it clicks OK, and that
                     ' happens before PerformClick on BtnOk returns.
                     Assert.Equal("Host cannot be empty.", Seen(0))
                     Assert.True(F.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ProtectionNeedsTheAdministratorPassword()
        ' The administrator password is replaced for this test and restored in Finally, so other
        ' tests and later runs keep the original.
        Dim OldPass As String = CAdministratorSettings.Password
        CAdministratorSettings.Password = "i8admin"
        Try
            WithSite(Sub(F)
                         Member(F, "MIProtect").PerformClick()
                         ' As the assertions here show, Type is 1 for a plain site, 2 for a
                         ' protected one and 3 for one whose logging is protected.
                         Assert.Equal("2", GetSetting("CFTP", "i8site", "Type"))
                         ' A protected site hides its details group and shows the password link in
                         ' its place.
                         Assert.True(Member(F, "LLblPass").Visible)
                         Assert.False(Member(F, "GroupBox1").Visible)
                         ' A wrong password keeps the details hidden; the right one shows them.
                         Dim Seen As New List(Of String)
                         ' Both answers are armed before the click: the handler asks for the
                         ' password, then reports a wrong one in a message box.
                         OnInput("wrong")
                         OnBox("OK", Seen)
                         Invoke(F, "LLblPass_Click", Member(F, "LLblPass"), EventArgs.Empty)
                         ' One Seen list is shared through the test, so indices 0, 1 and 2 are the
                         ' three failure messages in the order they occur.
                         Assert.Equal("Invalid password", Seen(0))
                         Assert.False(Member(F, "GroupBox1").Visible)
                         OnInput("i8admin")
                         Invoke(F, "LLblPass_Click", Member(F, "LLblPass"), EventArgs.Empty)
                         Assert.True(Member(F, "GroupBox1").Visible)
                         ' Unprotect, then protect logging: connecting then asks for the password.
                         OnInput("i8admin")
                         Member(F, "MIProtect").PerformClick()
                         Assert.Equal("1", GetSetting("CFTP", "i8site", "Type"))
                         Member(F, "MIProtectLogging").PerformClick()
                         Assert.Equal("3", GetSetting("CFTP", "i8site", "Type"))
                         OnInput("wrong")
                         OnBox("OK", Seen)
                         ' With Type 3, OK asks for the password before connecting. A wrong one is
                         ' reported, and the text begins with a full stop-ended sentence, hence
                         ' StartsWith. The dialog stays open.
                         Member(F, "BtnOk").PerformClick()
                         Assert.StartsWith("Invalid password.", Seen(1))
                         Assert.True(F.Visible)
                         ' Delete a protected site: the administrator password is asked for.
                         OnInput("i8admin")
                         ' Only one password answer is armed for these two clicks, which take the
                         ' site from Type 3 back to Type 2.
                         Member(F, "MIProtectLogging").PerformClick()
                         Member(F, "MIProtect").PerformClick()
                         Assert.Equal("2", GetSetting("CFTP", "i8site", "Type"))
                         ' Deleting shows the Yes confirmation first, then asks for the password.
                         ' The wrong-password text here has no full stop, unlike the one at
                         ' connect.
                         OnBox("Yes")
                         OnInput("wrong")
                         OnBox("OK", Seen)
                         Member(F, "BtnDel").PerformClick()
                         Assert.Equal("Invalid password", Seen(2))
                         ' The first delete failed, so the site is still there and the whole
                         ' sequence is armed again.
                         OnBox("Yes")
                         OnInput("i8admin")
                         Member(F, "BtnDel").PerformClick()
                         ' The "" default tells a deleted site apart from one whose Type is still
                         ' set.
                         Assert.Equal("", GetSetting("CFTP", "i8site", "Type", ""))
                     End Sub)
        Finally
            ' Restored whatever the outcome, so other tests keep the original administrator
            ' password.
            CAdministratorSettings.Password = OldPass
        End Try
    End Sub

    <Fact>
    Public Sub KeyIsConfirmedSavedAndMailed()
        ' Mail goes to a local address through the SMTP server on 127.0.0.1. Both settings are put
        ' back in Finally.
        Dim OldMail As String = CAdministratorSettings.EmailId, OldSmtp As String = CAdministratorSettings.SmtpServer
        CAdministratorSettings.EmailId = "i8admin@localhost"
        CAdministratorSettings.SmtpServer = "127.0.0.1"
        Try
            WithSite(Sub(F)
                         ' Typing is simulated: Text is set, then the KeyPress and KeyUp handlers
                         ' are raised by hand, because setting Text raises neither.
                         Member(F, "TxtPwd").Text = "i8secret"
                         Invoke(F, "TxtPwd_KeyPress", Member(F, "TxtPwd"), New KeyPressEventArgs("t"c))
                         Invoke(F, "TxtPwd_KeyUp", Member(F, "TxtPwd"), New KeyEventArgs(Keys.T))
                         Dim OkEnabled As New List(Of Boolean)
                         ' The Key dialog is answered before Apply opens it. A confirmation one
                         ' character short ("i8secre") must leave OK disabled, and the exact key
                         ' must enable it. The two states are collected and asserted after Apply
                         ' returns.
                         OnDialog(Of Key)(Sub(K)
                                              Member(K, "TxtResult").Text = "i8secre"
                                              OkEnabled.Add(Member(K, "BtnOk").Enabled)
                                              Member(K, "TxtResult").Text = "i8secret"
                                              OkEnabled.Add(Member(K, "BtnOk").Enabled)
                                              Member(K, "BtnOk").PerformClick()
                                          End Sub)
                         ' OkEnabled is only filled if Apply opened the Key dialog, so the
                         ' assertion below also proves the dialog appeared.
                         Member(F, "BtnApply").PerformClick()
                         Assert.Equal({False, True}, OkEnabled.ToArray())
                         ' ENCORDECPASS is stored encrypted with EncryptString, and DecryptString
                         ' with the same key argument gives the typed key back.
                         Assert.Equal("i8secret", CBookmarkSite.EncOrDecObj.DecryptString(GetSetting("CFTP", "i8site", "ENCORDECPASS"), "<encryption-key>"))
                         ' A renamed site keeps its key.
                         Dim Node As TreeNode = Member(F, "TvSites").SelectedNode
                         ' A rename is simulated the way AddSite does it: AfterLabelEdit runs
                         ' while the node still has its old text, then Text is committed. The
                         ' settings must follow the site to its new name.
                         Invoke(F, "TvSites_AfterLabelEdit", Member(F, "TvSites"), New NodeLabelEditEventArgs(Node, "i8site_2"))
                         Node.Text = "i8site_2"
                         Assert.Equal("i8secret", CBookmarkSite.EncOrDecObj.DecryptString(GetSetting("CFTP", "i8site_2", "ENCORDECPASS"), "<encryption-key>"))
                         ' Forgot Key mails it to the administrator.
                         Dim Seen As New List(Of String)
                         ' Forgot Key reports success in a message box; its text is captured
                         ' before OK is clicked.
                         OnBox("OK", Seen)
                         Member(F, "BtnEMail").PerformClick()
                         Assert.Equal("email sent successfully", Seen(0))
                         ' Delivery is polled in the SMTP log, where the mail body carries the key
                         ' in plain text.
                         WaitFor(Function() File.ReadAllText(SmtpLog).Contains("The Encryption/Decryption Password is i8secret"))
                     End Sub)
        Finally
            CAdministratorSettings.EmailId = OldMail
            CAdministratorSettings.SmtpServer = OldSmtp
        End Try
    End Sub

    <Fact>
    Public Sub FirewallProxyIsSavedAndUsed()
        ' The four firewall values are saved boxed in one array and restored by position 0 to 3 in
        ' Finally.
        Dim Old As Object() = {CFireWallSettings.PasvMode, CFireWallSettings.ProxyMode, CFireWallSettings.ProxyHost, CFireWallSettings.ProxyPort}
        Try
            WithSite(Sub(F)
                         OnDialog(Of FirewallSetting)(Sub(W)
                                                          Member(W, "ChkPasvMode").Checked = True
                                                          Member(W, "RBUseProxy").Checked = True
                                                          Member(W, "TxtProxyHost").Text = "127.0.0.1"
                                                          Member(W, "TxtProxyPort").Text = "2100"
                                                          Member(W, "BtnOk").PerformClick()
                                                      End Sub)
                         Member(F, "BtnFirewallSettings").PerformClick()
                         ' Both check options are stored as 1, and the port is kept as the string
                         ' "2100".
                         Assert.Equal(1, CFireWallSettings.PasvMode)
                         Assert.Equal(1, CFireWallSettings.ProxyMode)
                         Assert.Equal("127.0.0.1", CFireWallSettings.ProxyHost)
                         Assert.Equal("2100", CFireWallSettings.ProxyPort)
                         ' The Test goes through Debian's ftp-proxy on 2100 to the FTP server on 2121.
                         Dim Log As String = "/tmp/meldemex-ftpproxy/log"
                         ' Only log text written after this point is searched. A missing log
                         ' counts as length 0.
                         Dim Before As Integer = If(File.Exists(Log), File.ReadAllText(Log).Length, 0)
                         Member(F, "BtnConnection").PerformClick()
                         WaitFor(Function() Member(F, "LblConnection").Text = "Connection successful")
                         ' The proxy logs the USER command together with its destination. This
                         ' shows the login went through port 2100 to the site's own server on
                         ' 2121.
                         Assert.Contains("'USER meldetest' dest 127.0.0.1:2121", File.ReadAllText(Log).Substring(Before))
                     End Sub)
        Finally
            CFireWallSettings.PasvMode = Old(0)
            CFireWallSettings.ProxyMode = Old(1)
            CFireWallSettings.ProxyHost = Old(2)
            CFireWallSettings.ProxyPort = Old(3)
        End Try
    End Sub

    ''' <summary>Add Site at the root, named Name as the user types it over "New Item".</summary>
    Private Shared Sub AddSite(ByVal F As FrmSites, ByVal Name As String)
        ' The root is selected so that the new site is added at the top level and not inside
        ' another node.
        Member(F, "TvSites").SelectedNode = Member(F, "TvSites").Nodes(0)
        Member(F, "BtnAddSite").PerformClick()
        Dim Node As TreeNode = Member(F, "TvSites").SelectedNode
        ' The new node starts in label edit. EndEdit(True) cancels that edit so the test can
        ' supply the name itself.
        Node.EndEdit(True)
        ' The handler runs while the node still shows its default text, and only then is Text set,
        ' as a committed edit would leave it.
        Invoke(F, "TvSites_AfterLabelEdit", Member(F, "TvSites"), New NodeLabelEditEventArgs(Node, Name))
        Node.Text = Name
        ' The root is selected again, so later AddSite or SelectNode calls start from a known
        ' selection.
        Member(F, "TvSites").SelectedNode = Member(F, "TvSites").Nodes(0)
    End Sub

    ''' <summary>
    ''' When the file dialog Dlg opens (a Mono form), types FileName into it and clicks Open/Save. Title is the
    ''' form's title where Dlg sets none (Mono's "Save As").
    ''' </summary>
    Friend Shared Sub OnFileDialog(ByVal Dlg As FileDialog, ByVal FileName As String, Optional ByVal Title As String = Nothing)
        ' The dialog form is matched by title. Dlg.Title is used unless a Title is given, because
        ' a Save dialog with no title of its own shows a default one.
        OnDialog(Of Form)(Sub(D)
                              ' The file name box and the Open/Save button are private fields of
                              ' the dialog object, so they are fetched by reflection with Flags.
                              CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(Dlg), ComboBox).Text = FileName
                              CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(Dlg), Button).PerformClick()
                          End Sub, If(Title, Dlg.Title))
    End Sub

    <Fact>
    Public Sub ExportedSitesAreImported()
        ' A fixed file in the temp folder, deleted before the export and again in Finally.
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "i10bookmarks.dat")
        RunSta(Sub()
                   File.Delete(FileName)
                   ' The name is appended to Bookmarks only when the site has no Type yet, so
                   ' reruns do not list it twice.
                   If GetSetting("CFTP", "i10site", "Type", "") = "" Then SaveSetting("CFTP", "Bookmarks", "Value", GetSetting("CFTP", "Bookmarks", "Value", "") & "i10site" & vbCrLf)
                   For Each Pair As String() In New String()() {New String() {"Type", "1"}, New String() {"HOST", "127.0.0.1"}, New String() {"PORT", "2121"}, New String() {"USERNAME", "meldetest"},
                                                                 New String() {"ENCORDECPASS", CBookmarkSite.EncOrDecObj.EncryptString("sitekey", "<encryption-key>")}}
                       SaveSetting("CFTP", "i10site", Pair(0), Pair(1))
                   Next
                   ' The options form is never shown. Its export handler is called directly, and
                   ' the save dialog it opens is answered with FileName.
                   Dim O As New options
                   OnFileDialog(Member(O, "SaveFileDialog2"), FileName)
                   Invoke(O, "BtnExportBookmarks_Click", Nothing, EventArgs.Empty)
                   O.Close()
                   Assert.True(File.Exists(FileName))
                   ' The site is removed after the export, so only the import can bring it back.
                   RemoveSite("i10site")
                   Dim F As New FrmSites
                   F.Show()
                   Try
                       ' The root already holds a site that the file does not: the import keeps it.
                       AddSite(F, "i10keep")
                       OnFileDialog(Member(F, "OpenFileDialog1"), FileName)
                       ' The import ends with a message box, answered with OK.
                       OnBox("OK")
                       Member(F, "BtnImportBookmarks").PerformClick()
                       Assert.Equal({"127.0.0.1", "2121", "meldetest"}, {GetSetting("CFTP", "i10site", "HOST"), GetSetting("CFTP", "i10site", "PORT"), GetSetting("CFTP", "i10site", "USERNAME")})
                       ' The site created before the import comes first, and the imported one is
                       ' appended after it.
                       Assert.Contains("i10keep" & vbCrLf & "i10site" & vbCrLf, GetSetting("CFTP", "Bookmarks", "Value"))
                       ' The site's key comes back as CFtpThread decrypts it.
                       Assert.Equal("sitekey", CBookmarkSite.EncOrDecObj.DecryptString(GetSetting("CFTP", "i10site", "ENCORDECPASS"), "<encryption-key>"))
                       ' Both names must be findable in the tree, which shows the import refreshed
                       ' the tree and not only the settings.
                       For Each Name As String In {"i10keep", "i10site"}
                           F.SelectNode(Name)
                           Assert.Equal(Name, Member(F, "TvSites").SelectedNode.Text)
                       Next
                   Finally
                       ' Cleanup runs even if an assertion fails, so no i10 sites or export file
                       ' remain for the next run.
                       F.Close()
                       File.Delete(FileName)
                       RemoveSite("i10keep")
                       RemoveSite("i10site")
                   End Try
               End Sub)
    End Sub
End Class
