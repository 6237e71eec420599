Imports Xunit

''' <summary>
''' Issue 8: File > Options (J79-J81), the tray, exit, help and the automatic jobs (J05-J08, J85-J87), through the
''' main window as the program starts it. Global settings changed here are put back.
''' </summary>
Public Class OptionsTests
    ''' <summary>
    ''' Reads the menu item by reflection and calls PerformClick on the late-bound result, which
    ''' runs the item's Click handlers as a user's choice would.
    ''' </summary>
    Private Shared Sub Click(ByVal Frm As FrmScheduler, ByVal Item As String)
        Member(Frm, Item).PerformClick()
    End Sub

    ''' <summary>
    ''' Saves the connection, administrator and log settings first, drives the options dialog, then
    ''' checks that the saved values reach the remote pane and a worker, and that Cancel saves
    ''' nothing.
    ''' </summary>
    <Fact>
    Public Sub OptionsAreSavedAndReachTheConnections()
        ' The order here is fixed: Old(0) to Old(7) are put back one by one in the Finally block,
        ' and Old(4) is also compared at the keep-alive check.
        Dim Old As Object() = {CConnectionSettings.ConnectionTimeOut, CConnectionSettings.LoginAttempts, CConnectionSettings.DelayLoginRetry,
                               CConnectionSettings.TrasferAction, CConnectionSettings.IsKeepAlive, CAdministratorSettings.NotifyFailures,
                               CLogSettings.GetLog_Download(), CLogSettings.GetLog_Upload()}
        Dim DownLog As String = Path.Combine(Path.GetTempPath(), "down.log"), UpLog As String = Path.Combine(Path.GetTempPath(), "up.log")
        ' Starting from 5 means the 7 typed into the dialog is a real change that the later
        ' asserts can see.
        CConnectionSettings.LoginAttempts = 5
        Try
            WithMainWindow(Sub(Frm)
                               ' The handler is registered before MIOptions is clicked because the
                               ' options dialog is modal: the click blocks, and only the timer
                               ' from OnDialog, ticking in the dialog's message loop, can fill it
                               ' in.
                               OnDialog(Of options)(Sub(O)
                                                        Member(O, "UDConnectionTimeOut").Value = 77
                                                        Member(O, "UDLoginAttempts").Value = 7
                                                        Member(O, "UDDelayLoginretry").Value = 6
                                                        ' This radio button is what the TrasferAction assert
                                                        ' expects as 1.
                                                        Member(O, "RBRename").Checked = True
                                                        ' Flipping the current value makes the keep-alive
                                                        ' assert hold whatever the setting was before.
                                                        Member(O, "ChkKeepAlive").Checked = Not CConnectionSettings.IsKeepAlive
                                                        Member(O, "ChkSendMail").Checked = True
                                                        ' The log paths are set through their "..." buttons on the log settings page.
                                                        Member(O, "OptionTree").SelectedNode = Member(O, "OptionTree").Nodes(0).Nodes(3)
                                                        ' Each file-dialog handler is registered just before
                                                        ' the button that opens its dialog, since an
                                                        ' OnDialog handler acts once and then stops its
                                                        ' timer.
                                                        SiteTests.OnFileDialog(Member(O, "SaveFileDialog1"), DownLog, "Save As")
                                                        Member(O, "BtnDownloadPath").PerformClick()
                                                        SiteTests.OnFileDialog(Member(O, "SaveFileDialog1"), UpLog, "Save As")
                                                        Member(O, "BtnTMUpload").PerformClick()
                                                        ' OK stores all the fields set above; the asserts
                                                        ' after the Click below rely on this having run.
                                                        Member(O, "BtnOk").PerformClick()
                                                    End Sub)
                               ' Returns only once the dialog has closed, so the values checked
                               ' next are the stored ones.
                               Click(Frm, "MIOptions")
                               Assert.Equal(77, CConnectionSettings.ConnectionTimeOut)
                               Assert.Equal(7, CConnectionSettings.LoginAttempts)
                               Assert.Equal(6, CConnectionSettings.DelayLoginRetry)
                               Assert.Equal(1, CConnectionSettings.TrasferAction)
                               Assert.NotEqual(Old(4), CConnectionSettings.IsKeepAlive)
                               Assert.Equal(1, CAdministratorSettings.NotifyFailures)
                               Assert.Equal({DownLog, UpLog}, {CLogSettings.GetLog_Download(), CLogSettings.GetLog_Upload()})
                               ' The remote pane's own fields show that the new login retries and
                               ' timeout were passed on to it, not only saved.
                               Dim Lv As Object = Member(Frm, "LvRemote")
                               Assert.Equal(7, Member(Lv, "m_TotalLoginRetries"))
                               Assert.Equal(77, Member(Lv, "m_ConTimeOut"))
                               ' The same check for one entry of the worker array, which holds its
                               ' own copies of the retry settings.
                               Dim Worker As Object = Member(Frm, "m_FtpThreads")(14)
                               Assert.Equal(7, Member(Worker, "m_TotalLoginRetries"))
                               Assert.Equal(6, Member(Worker, "m_DelayLoginRetry"))
                               ' Cancel saves nothing.
                               OnDialog(Of options)(Sub(O)
                                                        ' When the dialog opens again it must show the log
                                                        ' paths that were just saved.
                                                        Assert.Equal({DownLog, UpLog}, {Member(O, "txtDownloadLog").Text, Member(O, "txtUploadLog").Text})
                                                        Member(O, "UDLoginAttempts").Value = 9
                                                        Member(O, "BtnCancel").PerformClick()
                                                    End Sub)
                               Click(Frm, "MIOptions")
                               ' Still 7, so the 9 typed before Cancel was dropped.
                               Assert.Equal(7, CConnectionSettings.LoginAttempts)
                           End Sub)
        Finally
            ' Runs even when an assert fails, so the next tests start from the old global
            ' settings.
            CConnectionSettings.ConnectionTimeOut = Old(0)
            CConnectionSettings.LoginAttempts = Old(1)
            CConnectionSettings.DelayLoginRetry = Old(2)
            CConnectionSettings.TrasferAction = Old(3)
            CConnectionSettings.IsKeepAlive = Old(4)
            CAdministratorSettings.NotifyFailures = Old(5)
            ' The no-log flags are passed back as they stand, so only the two log paths change.
            CLogSettings.SetLogs(Old(6), Old(7), CLogSettings.GetNoLog4Downlaod().ToString(), CLogSettings.GetNoLog4Upload().ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The options form is opened without ShowDialog here, so the test can drive it step by step on
    ''' its own STA thread; an empty password lets the admin panel show without a prompt.
    ''' </summary>
    <Fact>
    Public Sub AdministratorPasswordAndMails()
        Dim OldPass As String = CAdministratorSettings.Password, OldMail As String = CAdministratorSettings.EmailId
        Dim OldSmtp As String = CAdministratorSettings.SmtpServer, OldTla As Integer = CConnectionSettings.LoginAttempts
        CAdministratorSettings.Password = ""
        CConnectionSettings.LoginAttempts = 5
        Try
            RunSta(Sub()
                       Dim O As New options
                       O.Show()
                       Try
                           Dim Tree As TreeView = Member(O, "OptionTree")
                           ' This page shows the e-mail panel directly while no administrator
                           ' password is set.
                           Tree.SelectedNode = Tree.Nodes(0).Nodes(2)
                           Assert.True(Member(O, "PnlEmail").Visible)
                           Member(O, "Txtemail").Text = "i8admin@localhost"
                           Member(O, "TxtSmtp").Text = "127.0.0.1"
                           Member(O, "BtnOk").PerformClick()
                           Assert.Equal("i8admin@localhost", CAdministratorSettings.EmailId)
                           Assert.Equal("127.0.0.1", CAdministratorSettings.SmtpServer)
                           ' Change the password (typed twice).
                           OnInput("i8pass")
                           Member(O, "BtnChangeAdminPassword").PerformClick()
                           Assert.Equal("i8pass", CAdministratorSettings.Password)
                           ' With a password the panel asks for it: a wrong one keeps it closed.
                           Tree.SelectedNode = Tree.Nodes(0).Nodes(3)
                           Tree.SelectedNode = Tree.Nodes(0).Nodes(2)
                           Assert.False(Member(O, "PnlEmail").Visible)
                           OnInput("wrong")
                           ' The link handler is called directly, with Nothing as its event
                           ' arguments.
                           Invoke(O, "LnkAdmin_LinkClicked", Member(O, "LnkAdmin"), Nothing)
                           Assert.False(Member(O, "PnlEmail").Visible)
                           OnInput("i8pass")
                           Invoke(O, "LnkAdmin_LinkClicked", Member(O, "LnkAdmin"), Nothing)
                           Assert.True(Member(O, "PnlEmail").Visible)
                           ' Forgot password mails it; e-mail bookmarks mails them as an attachment.
                           Dim Seen As New List(Of String)
                           SiteTests.OnBox("OK")
                           ' BeginInvoke posts the forgot-password click to the input form's own
                           ' message loop, so it runs after the timer handler returns; the box it
                           ' brings up is answered by the handler registered inside.
                           OnDialog(Of FrmInput)(Sub(I) I.BeginInvoke(New MethodInvoker(Sub()
                                                                                            Member(I, "BtnForgotPassword").PerformClick()
                                                                                            SiteTests.OnBox("OK", Seen)
                                                                                        End Sub)))
                           Invoke(O, "LnkAdmin_LinkClicked", Member(O, "LnkAdmin"), Nothing)
                           SiteTests.OnBox("OK", Seen)
                           Member(O, "BtnEmailBookmarks").PerformClick()
                           ' Seen holds the texts of the boxes answered by the OnBox calls given
                           ' it: one from the forgotten password, one from the bookmarks mail.
                           Assert.Equal({"email sent successfully", "email sent successfully"}, Seen.ToArray())
                           Member(O, "BtnResetAdmPass").PerformClick()
                           Assert.Equal("", CAdministratorSettings.Password)
                           ' Polls the SMTP log instead of checking it once, since the mails may
                           ' be logged some time after the clicks return; the password mail was
                           ' sent before the reset, so it still holds i8pass.
                           WaitFor(Function() File.ReadAllText(SiteTests.SmtpLog).Contains("request from CoreFTP:i8pass"))
                           WaitFor(Function() File.ReadAllText(SiteTests.SmtpLog).Contains("Bookmarks.dat"))
                       Finally
                           O.Close()
                       End Try
                   End Sub)
        Finally
            CAdministratorSettings.Password = OldPass
            CAdministratorSettings.EmailId = OldMail
            CAdministratorSettings.SmtpServer = OldSmtp
            CConnectionSettings.LoginAttempts = OldTla
        End Try
    End Sub

    <Fact>
    Public Sub TrayHelpAboutPingAndOldLogs()
        ' The log file is dated three days back so the start-up check finds an old log and asks
        ' about it.
        Dim OldLog As String = Path.Combine(Application.StartupPath, "CSFTPuploads.dat")
        File.WriteAllText(OldLog, "old")
        File.SetLastWriteTime(OldLog, Now.AddDays(-3))
        ' Minimising needs a window manager on the Xvfb display (Debian's openbox).
        Dim Wm As Process = Process.Start(New ProcessStartInfo("sh", "-c 'exec openbox --sm-disable >/dev/null 2>&1'") With {.UseShellExecute = False})
        ' Gives the window manager a moment to start before the window is shown and later
        ' minimised.
        Threading.Thread.Sleep(1000)
        Try
            RunSta(Sub()
                       ' The old-log prompt may come while the window opens: Yes deletes the logs.
                       SiteTests.OnBox("Yes")
                       Dim Frm As New FrmScheduler
                       Try
                               Frm.Show()
                               WaitFor(Function() Not File.Exists(OldLog))
                               ' The Internet thread shows the panel and ends with the program.
                               WaitFor(Function() Member(Frm, "InternetStatus1").Width = 23 And Member(Frm, "InternetStatus2").Width = 0)
                               ' A background thread does not keep the process alive once the form
                               ' closes.
                               Assert.True(Member(Frm, "Internet").IsBackground)
                               ' Minimise to the tray; the tray menu counts; show again from the tray.
                               Frm.WindowState = FormWindowState.Minimized
                               ' Minimising hides the window and shows the tray icon; this waits
                               ' up to ten seconds for that.
                               WaitFor(Function() Member(Frm, "NIScheduler").Visible, 10)
                               Assert.False(Frm.Visible)
                               ' Called directly so the tray menu's queue count is refreshed; an
                               ' empty queue gives Queue:0.
                               Frm.UpdateStatus()
                               Assert.Equal("Queue:0", Member(Frm, "MIPendingPopUp").Text)
                               Click(Frm, "MIShowMe")
                               Assert.True(Frm.Visible)
                               WaitFor(Function() Frm.WindowState = FormWindowState.Normal, 10)
                               Assert.False(Member(Frm, "NIScheduler").Visible)
                               ' Help: no help files here, so the program says so.
                               Dim Seen As New List(Of String)
                               ' One handler for each of the two help actions, in the order they
                               ' run, so Seen lists the menu's message before the toolbar's.
                               SiteTests.OnBox("OK", Seen)
                               Click(Frm, "MIHelp")
                               SiteTests.OnBox("OK", Seen)
                               ClickToolbar(Frm, "TBScheduler", "TBBHelp")
                               Assert.Equal({"Help file does not exist. Contact Bluefield Labs for the help file.", "Help file is not installed"}, Seen.ToArray())
                               ' About shows the licence's user (the trial's).
                               Dim User As String = Nothing
                               ' About is modal: the handler keeps the label text in User, and it
                               ' is read only after the Click returns.
                               OnDialog(Of About)(Sub(A)
                                                      User = Member(A, "LblRegis").Text
                                                      Member(A, "BtnOk").PerformClick()
                                                  End Sub)
                               Click(Frm, "MIAbout")
                               Assert.Equal("Trail", User)
                       Finally
                           ' The same clean-up as WithMainWindow, because this test builds the
                           ' form itself to get the prompt handler in place before Show.
                           Invoke(Frm, "StopSchedule")
                           Frm.Close()
                           File.Delete(Path.Combine(Application.StartupPath, "MELDEMEX.lic"))
                       End Try
                   End Sub)
        Finally
            If Not Wm.HasExited Then Wm.Kill()
            File.Delete(OldLog)
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        ' The main menu's exit item and the tray menu's exit item are each tried with a fresh main
        ' window.
        For Each Item As String In New String() {"MIShutdown", "MiNIShutDown"}
            WithMainWindow(Sub(Frm)
                               Click(Frm, Item)
                               Assert.True(Frm.IsDisposed)
                               ' The flag shows that the click went through the program's shutdown
                               ' path and did not simply close the form.
                               Assert.True(Member(Frm, "m_ShutDown"))
                           End Sub)
        Next
    End Sub
End Class
