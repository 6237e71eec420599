Imports Xunit

''' <summary>
''' Scheduled tasks (J57-J69) through FrmScheduler, its Schedule menu and toolbar, and FrmTaskSettings with
''' FrmRemotePath, against the FTP server on 127.0.0.1:2121 (bookmark "i7site").
''' </summary>
Public Class ScheduleTests
    Implements IDisposable
    ''' <summary>
    ''' Schedule file beside the program; setup and teardown both delete it, so each test's first
    ''' window opens with no tasks, while a second window in the same test reloads whatever the
    ''' first one saved there.
    ''' </summary>
    Private Shared ReadOnly Dat As String = Path.Combine(Application.StartupPath, "Schedule.dat")
    ''' <summary>
    ''' Remote paths under /issue7/ are matched against this folder: files written here are what
    ''' remote downloads return, and uploads are looked for here.
    ''' </summary>
    Private Const FtpRoot As String = "/tmp/meldemex-ftp/issue7"
    Private Const Local As String = "/tmp/meldemex-i7"

    ''' <summary>
    ''' xUnit builds a fresh instance for every test, so this runs before each one: it writes the
    ''' i7site bookmark settings, recreates both folder trees with new content and clears the saved
    ''' schedule.
    ''' </summary>
    Public Sub New()
        Dim Pwd As String = ""
        ' The encrypted form lands in Pwd, which is what gets stored as PASSWORD; the plain text
        ' is never saved.
        CFtpLibrary2.Common.CCryptography.Encrypt("meldepass", Pwd)
        ' Flat key, value pairs: the array must keep an even length, because the loop reads each
        ' key with the entry right after it.
        Dim KV() As String = {"Type", "1", "HOST", "127.0.0.1", "PORT", "2121", "USERNAME", "meldetest", "PASSWORD", Pwd, "SERVERTYPE", "0", "STARTUP", "", "ISANONYMOUS", "FALSE"}
        ' Step 2 visits only the keys; an odd-length array would read one past the end on the last
        ' pair.
        For i As Integer = 0 To KV.Length - 1 Step 2
            SaveSetting("CFTP", "i7site", KV(i), KV(i + 1))
        Next
        ' Wiping both trees removes files from earlier tests, such as a downloaded a.txt or an
        ' uploaded b.txt, that would otherwise satisfy the waits before any transfer ran.
        For Each D As String In {FtpRoot, Local}
            If Directory.Exists(D) Then Directory.Delete(D, True)
        Next
        ' CreateDirectory also makes the missing parents, so the whole tree returns after the
        ' delete above.
        Directory.CreateDirectory(FtpRoot & "/src")
        Directory.CreateDirectory(Local & "/up")
        ' Now.Ticks makes the content differ on every run, so comparing contents proves a fresh
        ' transfer and not a leftover file.
        File.WriteAllText(FtpRoot & "/src/a.txt", "scheduled download " & Now.Ticks)
        File.WriteAllText(Local & "/up/b.txt", "scheduled upload " & Now.Ticks)
        ' Deleting a file that is not there does not throw, so this is harmless when no earlier
        ' run left a schedule.
        File.Delete(Dat)
    End Sub

    ''' <summary>
    ''' Runs after each test, even a failing one, so the schedule file and the bookmark do not carry
    ''' over into the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Dat)
        RemoveSite("i7site")
    End Sub

    ''' <summary>When FrmTaskSettings opens: site, action, one remote row (through "Add" and FrmRemotePath), local path, start; OK.</summary>
    Private Shared Sub FillTask(ByVal Action As Integer, ByVal Remote As String, ByVal LocalPath As String, ByVal Start As Date,
                                Optional ByVal Schedule As Integer = 0, Optional ByVal DeleteWhenDone As Boolean = False,
                                Optional ByVal More As Action(Of FrmTaskSettings) = Nothing)
        ' Only registers a handler for the next FrmTaskSettings; the caller must then click New so
        ' the dialog opens and the handler fills it. Action 0 is a download and 2 an upload, and
        ' schedule index 0 is the one-time run these tests use.
        OnDialog(Of FrmTaskSettings)(Sub(D)
                                         Member(D, "TxtSite").Text = "i7site"
                                         Member(D, "CBDelete").Checked = DeleteWhenDone
                                         Member(D, "CMBSchedule").SelectedIndex = Schedule
                                         ' The date and the time of day sit on separate pickers;
                                         ' both get the whole Start, so the two parts come from
                                         ' the same moment.
                                         Member(D, "DTPStartDate").Value = Start
                                         Member(D, "DTPStartAt").Value = Start
                                         Member(D, "TCTaskSettings").SelectedIndex = 2
                                         Member(D, "CMBAction").SelectedIndex = Action
                                         ' The remote-path handler must be registered before Add
                                         ' is clicked, because Add opens FrmRemotePath modally and
                                         ' its OK adds the one remote row.
                                         OnDialog(Of FrmRemotePath)(Sub(R)
                                                                        Member(R, "TxtRemote").Text = Remote
                                                                        Member(R, "BtnOk").PerformClick()
                                                                    End Sub)
                                         Member(D, "BtnAdd").PerformClick()
                                         Member(D, "TxtLocal").Text = LocalPath
                                         ' Hook for extra settings, run after the standard fields
                                         ' and before OK, while the dialog is still open; the
                                         ' Advanced test opens FrmAdvanced from it.
                                         If More IsNot Nothing Then More(D)
                                         Member(D, "BtnOk").PerformClick()
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Columns the tests read: 2 is the action text, 3 the local path (shown with a trailing "\"),
    ''' 5 the log path of a log upload, 6 the last run (empty until a run), and 7 the next run ("-"
    ''' when none is left).
    ''' </summary>
    Private Shared Function Rows(ByVal Frm As FrmScheduler) As ListView
        Return Member(Frm, "LVScheduler")
    End Function

    ''' <summary>
    ''' A one-time download due four seconds ahead must run once, fill its last-run time and leave
    ''' no next run.
    ''' </summary>
    <Fact>
    Public Sub OneTimeTaskDownloadsAtItsTime()
        ' As under a debugger: a control used off its own thread throws (the schedule thread wrote the row's times).
        Control.CheckForIllegalCrossThreadCalls = True
        WithMainWindow(Sub(Frm)
                           FillTask(0, "/issue7/src/", Local & "/dl", Now.AddSeconds(4))
                           Member(Frm, "MINew").PerformClick()
                           Assert.Equal(1, Rows(Frm).Items.Count)
                           ' Before the run, the last-run column is empty and a next run is
                           ' listed.
                           Assert.Equal("", Rows(Frm).Items(0).SubItems(6).Text)
                           Assert.NotEqual("-", Rows(Frm).Items(0).SubItems(7).Text)
                           WaitFor(Function() File.Exists(Local & "/dl/a.txt") AndAlso New FileInfo(Local & "/dl/a.txt").Length > 0, 60)
                           Assert.Equal(File.ReadAllText(FtpRoot & "/src/a.txt"), File.ReadAllText(Local & "/dl/a.txt"))
                           ' After the run, the time has been written back to the row, and a
                           ' one-time task has nothing left, so the next run reads "-".
                           Assert.NotEqual("", Rows(Frm).Items(0).SubItems(6).Text)
                           Assert.Equal("-", Rows(Frm).Items(0).SubItems(7).Text)
                       End Sub)
        Control.CheckForIllegalCrossThreadCalls = False
    End Sub

    <Fact>
    Public Sub UploadTaskMarkedDeleteIsRemovedAfterItsRun()
        ' Eight seconds leave time to fill two dialogs before both tasks fall due together.
        WithMainWindow(Sub(Frm)
                           Dim Start As Date = Now.AddSeconds(8)
                           FillTask(2, "/issue7/", Local & "/up", Start, DeleteWhenDone:=True)
                           ClickToolbar(Frm, "TBScheduler1", "TBBNew")
                           ' The row below, due at the same time, moves up when the first is removed: it runs too.
                           FillTask(0, "/issue7/src/", Local & "/dl", Start, DeleteWhenDone:=True)
                           ClickToolbar(Frm, "TBScheduler1", "TBBNew")
                           ' Rows keep the order they were added in, so the upload is first.
                           Assert.Equal("Upload", Rows(Frm).Items(0).SubItems(2).Text)
                           ' Both tasks carry the delete-when-done flag, so the list empties only
                           ' after each of them has run.
                           WaitFor(Function() Rows(Frm).Items.Count = 0, 30)
                           ' Uploading the local folder up into remote /issue7/ keeps the folder's
                           ' name, so b.txt arrives under up.
                           WaitFor(Function() File.Exists(FtpRoot & "/up/b.txt") AndAlso New FileInfo(FtpRoot & "/up/b.txt").Length > 0, 60)
                           Assert.Equal(File.ReadAllText(Local & "/up/b.txt"), File.ReadAllText(FtpRoot & "/up/b.txt"))
                           WaitFor(Function() File.Exists(Local & "/dl/a.txt") AndAlso New FileInfo(Local & "/dl/a.txt").Length > 0, 60)
                           Assert.Equal(File.ReadAllText(FtpRoot & "/src/a.txt"), File.ReadAllText(Local & "/dl/a.txt"))
                       End Sub)
        ' The window has closed by now and the saved schedule is empty, since both tasks removed
        ' themselves.
        Assert.Equal(0L, New FileInfo(Dat).Length)
    End Sub

    ''' <summary>An upload of a file that is not there is refused, and no folder is made in its place.</summary>
    <Fact>
    Public Sub UploadOfAMissingFileIsRefused()
        ' The task's site is listed in the Site Manager, as the user's sites are.
        SaveSetting("CFTP", "Bookmarks", "Value", GetSetting("CFTP", "Bookmarks", "Value", "") & "i7site" & vbCrLf)
        ' The dialog is built but never shown; its fields are set directly and the private
        ' ValidateForm is called by reflection.
        WithMainWindow(Sub(Frm)
                           Dim D As New FrmTaskSettings
                           Member(D, "TxtSite").Text = "i7site"
                           Member(D, "CMBAction").SelectedIndex = 2
                           Member(D, "Lstremotes").Items.Add("/issue7/")
                           Member(D, "TxtLocal").Text = Local & "/up/missing.txt"
                           Member(D, "CBIsLocalFolder").Checked = False
                           ' A reflected call wraps the thrown exception in
                           ' TargetInvocationException, so the message is read from the inner
                           ' exception.
                           Dim Ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Invoke(D, "ValidateForm"))
                           Assert.Equal("Local file does not exist.", Ex.InnerException.Message)
                           ' Validation must not create a folder named after the missing file.
                           Assert.False(Directory.Exists(Local & "/up/missing.txt"))
                           ' Disposed by hand because it was never shown and closed.
                           D.Dispose()
                       End Sub)
    End Sub

    ''' <summary>
    ''' Each window runs one transfer: a CFtpThread worker does not run a second folder download on its
    ''' session (left to issue 6), and a new window has new workers.
    ''' </summary>
    <Fact>
    Public Sub EditCloneDisableEnableDeleteRestartStart()
        ' Target of the Start run in the second window.
        Dim Got As String = Local & "/dl/a.txt"
        WithMainWindow(Sub(Frm)
                           ' A daily task due tomorrow, so it never runs by itself during the
                           ' test; only the clone, edited below, falls due.
                           FillTask(0, "/issue7/src/", Local & "/dl", Now.AddDays(1), Schedule:=1)
                           Member(Frm, "MINew").PerformClick()
                           Rows(Frm).Items(0).Selected = True
                           Member(Frm, "MIClone").PerformClick()
                           Assert.Equal(2, Rows(Frm).Items.Count)
                           ' The clone copies the schedule, so both rows show the same next run.
                           Assert.Equal(Rows(Frm).Items(0).SubItems(7).Text, Rows(Frm).Items(1).SubItems(7).Text)
                           ' Edit the clone (double-click): a one-time run a few seconds ahead into another folder.
                           Rows(Frm).Items(0).Selected = False
                           Rows(Frm).Items(1).Selected = True
                           ' The handler is registered first; the double-click below opens the
                           ' editor on the selected clone.
                           OnDialog(Of FrmTaskSettings)(Sub(D)
                                                            Member(D, "CMBSchedule").SelectedIndex = 0
                                                            Member(D, "DTPStartDate").Value = Now.AddSeconds(3)
                                                            Member(D, "DTPStartAt").Value = Member(D, "DTPStartDate").Value
                                                            Member(D, "TxtLocal").Text = Local & "/dl2"
                                                            Member(D, "BtnOk").PerformClick()
                                                        End Sub)
                           ' MouseDown is raised before DoubleClick, as a real double-click would
                           ' raise them.
                           Invoke(Frm, "LVScheduler_MouseDown", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                           Invoke(Frm, "LVScheduler_DoubleClick", Nothing, EventArgs.Empty)
                           ' The edit changed the clone's local folder, now shown with a trailing
                           ' "\".
                           Assert.Equal(Local & "/dl2\", Rows(Frm).Items(1).SubItems(3).Text)
                           ' Disabled, the due task does not run; enabled again, it does.
                           ClickToolbar(Frm, "TBScheduler1", "TBBDisableAll")
                           ' Disable All changes the clone's image index; Enable All below changes
                           ' it again.
                           Assert.Equal(21, Rows(Frm).Items(1).ImageIndex)
                           ' The clone was due three seconds after the edit; waiting six seconds
                           ' shows that the disabled task stayed idle past its time.
                           Dim Until As Date = Now.AddSeconds(6)
                           WaitFor(Function() Now > Until)
                           Assert.False(File.Exists(Local & "/dl2/a.txt"))
                           ClickToolbar(Frm, "TBScheduler1", "TBBEnableAll")
                           Assert.Equal(2, Rows(Frm).Items(1).ImageIndex)
                           WaitFor(Function() File.Exists(Local & "/dl2/a.txt"), 60)
                           ' Once enabled it runs, and as a one-time task it has no next run left.
                           Assert.Equal("-", Rows(Frm).Items(1).SubItems(7).Text)
                           ' The Del key deletes the selected task.
                           Invoke(Frm, "LVScheduler_KeyUp", Nothing, New KeyEventArgs(Keys.Delete))
                           Assert.Equal(1, Rows(Frm).Items.Count)
                           Assert.Equal(Local & "/dl\", Rows(Frm).Items(0).SubItems(3).Text)
                       End Sub)
        ' Schedule.dat brings the task back at the next start; Start runs it now.
        WithMainWindow(Sub(Frm)
                           ' The constructor does not run between the two windows, so this window
                           ' loads the task the first one saved.
                           Assert.Equal(1, Rows(Frm).Items.Count)
                           Assert.NotEqual("-", Rows(Frm).Items(0).SubItems(7).Text)
                           Rows(Frm).Items(0).Selected = True
                           ' Start runs the selected task at once, although its schedule says
                           ' tomorrow.
                           ClickToolbar(Frm, "TBScheduler1", "TBBStart")
                           WaitFor(Function() File.Exists(Got) AndAlso New FileInfo(Got).Length > 0, 60)
                       End Sub)
    End Sub

    ''' <summary>Schedule > Export writes the tasks to a .csch; Import appends them (No) or replaces the schedule (Yes).</summary>
    <Fact>
    Public Sub ExportThenImportAppendsOrReplaces()
        ' Csch receives the second window's export; Soon receives the first window's one-time
        ' task.
        Dim Csch As String = Path.Combine(Local, "i7.csch"), Soon As String = Path.Combine(Local, "soon.csch")
        ' Soon holds a one-time download due in a few seconds, which the next window has not seen.
        WithMainWindow(Sub(Frm)
                           FillTask(0, "/issue7/src/", Local & "/dl", Now.AddSeconds(20))
                           Member(Frm, "MINew").PerformClick()
                           OnFile(Member(Frm, "SaveScheduleFileDialog"), Soon)
                           Member(Frm, "MIExportSch").PerformClick()
                           Rows(Frm).Items(0).Selected = True
                           Member(Frm, "MIDelete").PerformClick()
                       End Sub)
        WithMainWindow(Sub(Frm)
                           FillTask(0, "/issue7/src/", Local & "/dl", Now.AddDays(1), Schedule:=1)
                           Member(Frm, "MINew").PerformClick()
                           OnFile(Member(Frm, "SaveScheduleFileDialog"), Csch)
                           Member(Frm, "MIExportSch").PerformClick()
                           ' The export is a byte copy of the saved schedule file.
                           Assert.Equal(File.ReadAllBytes(Dat), File.ReadAllBytes(Csch))
                           OnFile(Member(Frm, "OpenSchdulesFileDialog"), Csch)
                           ' Answers the next message box in advance; No appends the imported
                           ' tasks to the list.
                           SiteTests.OnBox("No")
                           Member(Frm, "MIImportSch").PerformClick()
                           Assert.Equal(2, Rows(Frm).Items.Count)
                           ' After appending, the saved schedule holds both tasks, so it is larger
                           ' than the one-task export.
                           Assert.True(New FileInfo(Dat).Length > New FileInfo(Csch).Length)
                           ' Appended, it runs at its time.
                           OnFile(Member(Frm, "OpenSchdulesFileDialog"), Soon)
                           SiteTests.OnBox("No")
                           Member(Frm, "MIImportSch").PerformClick()
                           Assert.Equal(3, Rows(Frm).Items.Count)
                           WaitFor(Function() File.Exists(Local & "/dl/a.txt") AndAlso New FileInfo(Local & "/dl/a.txt").Length > 0, 60)
                           Assert.Equal(File.ReadAllText(FtpRoot & "/src/a.txt"), File.ReadAllText(Local & "/dl/a.txt"))
                           OnFile(Member(Frm, "OpenSchdulesFileDialog"), Csch)
                           ' Yes replaces the whole schedule with the file's tasks, leaving the
                           ' one exported task and a saved file identical to it.
                           SiteTests.OnBox("Yes")
                           Member(Frm, "MIImportSch").PerformClick()
                           Assert.Equal(1, Rows(Frm).Items.Count)
                           Assert.Equal(File.ReadAllBytes(Csch), File.ReadAllBytes(Dat))
                       End Sub)
    End Sub

    ''' <summary>Mono's file dialog is found by its title: the program's schedule dialogs have none.</summary>
    Private Shared Sub OnFile(ByVal Dlg As FileDialog, ByVal FileName As String)
        ' Any title works as long as it is set, so the helper can pick this dialog out from other
        ' windows.
        Dlg.Title = "i7 schedules"
        SiteTests.OnFileDialog(Dlg, FileName)
    End Sub

    ''' <summary>
    ''' The remote list's context menu "Schedule" with a remote file and a local folder selected: the dialog comes
    ''' filled from them; its site "..." (FrmSites) picks the site; the task downloads at its time.
    ''' </summary>
    <Fact>
    Public Sub ScheduleFromTheBrowserFillsTheDialogAndRuns()
        ' The local list must contain dl so it can be selected as the target folder.
        Directory.CreateDirectory(Local & "/dl")
        ' The connection then opens in /issue7/src, where a.txt is listed without any browsing.
        SaveSetting("CFTP", "i7site", "STARTUP", "/issue7/src")
        Dim Seen As String = ""
        BrowseTests.WithShortIdle(Sub(Frm)
                                      Dim Lv = Member(Frm, "LvRemote"), LvL = Member(Frm, "LvLocal"), Cmb = Member(Frm, "CmbLocal")
                                      BrowseTests.SiteManagerConnect(Frm, "i7site")
                                      BrowseTests.Listed(Lv, "a.txt")
                                      ' Starts the local browser at the root so the two
                                      ' double-clicks below step into /tmp/meldemex-i7.
                                      Cmb.SelectedIndex = Cmb.FindStringExact("/")
                                      For Each Name As String In {"tmp", "meldemex-i7"}
                                          BrowseTests.SelectOnly(LvL, Name)
                                          Invoke(Frm, "LvLocal_DoubleClick", LvL, EventArgs.Empty)
                                      Next
                                      BrowseTests.SelectOnly(LvL, "dl")
                                      BrowseTests.SelectOnly(Lv, "a.txt")
                                      ' With the remote list focused, Schedule takes the selected
                                      ' remote file as the task's source and the selected local
                                      ' folder as its target.
                                      Frm.ActiveControl = Lv
                                      OnDialog(Of FrmTaskSettings)(Sub(D)
                                                                       ' Records what the dialog came filled with, then
                                                                       ' clears the site so that the site "..." button and
                                                                       ' FrmSites have to fill it again.
                                                                       Seen = String.Join("|", Member(D, "TxtSite").Text, Member(D, "CMBAction").SelectedIndex, Member(D, "Lstremotes").Items(0).Text, Member(D, "TxtLocal").Text)
                                                                       Member(D, "TxtSite").Text = ""
                                                                       OnDialog(Of FrmSites)(Sub(F)
                                                                                                 F.SelectNode("i7site")
                                                                                                 Member(F, "BtnOk").PerformClick()
                                                                                             End Sub)
                                                                       ' Opens FrmSites; its handler, registered just
                                                                       ' above, selects i7site and confirms.
                                                                       Member(D, "BtnSites").PerformClick()
                                                                       Member(D, "DTPStartDate").Value = Now.AddSeconds(3)
                                                                       Member(D, "DTPStartAt").Value = Member(D, "DTPStartDate").Value
                                                                       Member(D, "BtnOk").PerformClick()
                                                                   End Sub)
                                      Member(Lv, "MIRemoteSchedule").PerformClick()
                                      ' Prefill: the connected site, action 0 (download), the full
                                      ' remote path of the file and the local folder ending in
                                      ' "\".
                                      Assert.Equal("i7site|0|/issue7/src/a.txt|" & Local & "/dl\", Seen)
                                      Assert.Equal("i7site", Rows(Frm).Items(0).Text)
                                      WaitFor(Function() File.Exists(Local & "/dl/a.txt") AndAlso New FileInfo(Local & "/dl/a.txt").Length > 0, 60)
                                      Assert.Equal(File.ReadAllText(FtpRoot & "/src/a.txt"), File.ReadAllText(Local & "/dl/a.txt"))
                                  End Sub)
    End Sub

    ''' <summary>
    ''' Advanced (FrmAdvanced): repeat every 5 seconds until 10 seconds after the start, end date tomorrow (its
    ''' midnight). The first run sets the next 5 seconds on; after the repeats, tomorrow's run is past the end date.
    ''' </summary>
    <Fact>
    Public Sub AdvancedRepeatsUntilATimeAndTheEndDateStops()
        Dim Start As Date = Now.AddSeconds(10) ' a start already past when the task is made would move its first run to tomorrow
        WithMainWindow(Sub(Frm)
                           FillTask(0, "/issue7/src/", Local & "/dl", Start, Schedule:=1,
                                    More:=Sub(D)
                                              OnDialog(Of FrmAdvanced)(Sub(A)
                                                                           Member(A, "CBRepeat").Checked = True
                                                                           ' Repeat every 5 units; interval index 0 is seconds,
                                                                           ' as the summary states.
                                                                           Member(A, "NUDEvery").Value = 5
                                                                           Member(A, "CMBIntervals").SelectedIndex = 0
                                                                           Member(A, "DTPUntilTime").Value = Start.AddSeconds(10)
                                                                           Member(A, "CBEndDate").Checked = True
                                                                           ' Midnight at the start of tomorrow, so tomorrow's
                                                                           ' daily run falls after the end date.
                                                                           Member(A, "DTPEndDate").Value = Now.Date.AddDays(1)
                                                                           Member(A, "BtnOk").PerformClick()
                                                                       End Sub)
                                              ' The Advanced button is pressed after switching to
                                              ' the second tab page.
                                              Member(D, "TCTaskSettings").SelectedIndex = 1
                                              Member(D, "BtnAdvanced").PerformClick()
                                          End Sub)
                           Member(Frm, "MINew").PerformClick()
                           Dim Row As ListViewItem = Rows(Frm).Items(0)
                           ' Waits for the first run, which fills the last-run column.
                           WaitFor(Function() Row.SubItems(6).Text <> "", 30)
                           Dim First As String = Row.SubItems(6).Text
                           ' The next run is the first run plus the 5-second repeat, in the
                           ' scheduler's display format.
                           Assert.Equal(CDate(First).AddSeconds(5).ToString("MMM-dd-yyyy hh:mm:ss tt"), Row.SubItems(7).Text)
                           ' Once a later run is recorded, no repeat fits before the until time
                           ' and tomorrow's run is past the end date, so nothing is left.
                           WaitFor(Function() Row.SubItems(6).Text <> First, 30)
                           Assert.Equal("-", Row.SubItems(7).Text)
                       End Sub)
    End Sub

    ''' <summary>
    ''' Upload using log: the log file named in the settings (LogPaths\TMUpload; no part of the program writes it)
    ''' holds type|site|destination|source[|time] lines: an upload (3) and a download-then-delete (2). Start queues
    ''' them and consumes the file. Local paths are written as on Windows: the library takes the file name after the last "\".
    ''' </summary>
    <Fact>
    Public Sub UploadUsingLogQueuesItsLinesAndConsumesTheFile()
        ' The current log path setting is kept so it can be restored after the test.
        Dim Log As String = Local & "/tm.log", Old As String = GetSetting("CFTP", "LogPaths", "TMUpload", "")
        Dim Want As String = File.ReadAllText(FtpRoot & "/src/a.txt")
        ' The upload line sends up\b.txt into remote /issue7/src/; the type 2 line downloads
        ' remote a.txt into dl3, deletes it on the server and carries 0 in the optional time
        ' field.
        File.WriteAllText(Log, "3|i7site|" & Local.Replace("/", "\") & "\up\b.txt|/issue7/src/" & vbCrLf & "2|i7site|" & Local & "/dl3|/issue7/src/a.txt|0" & vbCrLf)
        SaveSetting("CFTP", "LogPaths", "TMUpload", Log)
        Try
            WithMainWindow(Sub(Frm)
                               OnDialog(Of FrmTaskSettings)(Sub(D)
                                                                ' Only the action is set; the task's log path comes
                                                                ' from the setting saved above.
                                                                Member(D, "CMBAction").SelectedIndex = 3
                                                                Member(D, "BtnOk").PerformClick()
                                                            End Sub)
                               Member(Frm, "MINew").PerformClick()
                               Assert.Equal(Log, Rows(Frm).Items(0).SubItems(5).Text)
                               Rows(Frm).Items(0).Selected = True
                               Member(Frm, "MIStart").PerformClick()
                               ' Start consumes the log right away: neither the log nor a .Tmp
                               ' copy of it remains.
                               Assert.False(File.Exists(Log) OrElse File.Exists(Log & ".Tmp"))
                               WaitFor(Function() File.Exists(FtpRoot & "/src/b.txt") AndAlso New FileInfo(FtpRoot & "/src/b.txt").Length > 0, 60)
                               Assert.Equal(File.ReadAllText(Local & "/up/b.txt"), File.ReadAllText(FtpRoot & "/src/b.txt"))
                               ' The download-then-delete line removes a.txt from the server after
                               ' downloading it.
                               WaitFor(Function() Not File.Exists(FtpRoot & "/src/a.txt"), 60)
                               Assert.Equal(Want, File.ReadAllText(Local & "/dl3/a.txt"))
                           End Sub)
        Finally
            ' Runs even when an assertion fails, so other tests keep the earlier setting.
            SaveSetting("CFTP", "LogPaths", "TMUpload", Old)
        End Try
    End Sub

    ''' <summary>Start All with two tasks in one window: a download and an upload, each on a worker of its own.</summary>
    <Fact>
    Public Sub StartAllRunsEveryTask()
        ' Both tasks are daily and due tomorrow, so only Start All can make them run during the
        ' test.
        WithMainWindow(Sub(Frm)
                           FillTask(0, "/issue7/src/", Local & "/dl", Now.AddDays(1), Schedule:=1)
                           Member(Frm, "MINew").PerformClick()
                           FillTask(2, "/issue7/", Local & "/up", Now.AddDays(1), Schedule:=1)
                           Member(Frm, "MINew").PerformClick()
                           ClickToolbar(Frm, "TBScheduler1", "TBBStartAll")
                           WaitFor(Function() File.Exists(Local & "/dl/a.txt") AndAlso New FileInfo(Local & "/dl/a.txt").Length > 0, 60)
                           WaitFor(Function() File.Exists(FtpRoot & "/up/b.txt") AndAlso New FileInfo(FtpRoot & "/up/b.txt").Length > 0, 60)
                           Assert.Equal(File.ReadAllText(FtpRoot & "/src/a.txt"), File.ReadAllText(Local & "/dl/a.txt"))
                           Assert.Equal(File.ReadAllText(Local & "/up/b.txt"), File.ReadAllText(FtpRoot & "/up/b.txt"))
                       End Sub)
    End Sub
End Class

''' <summary>The branches of CalculateNextRuntime (FrmScheduler.Schedule.vb).</summary>
Public Class CalculateNextRuntimeTests
    ''' <summary>
    ''' Never shown; it only serves as the target of reflected calls to its private
    ''' CalculateNextRuntime, and all tests in this class share it.
    ''' </summary>
    Private Shared ReadOnly Frm As New FrmScheduler

    Private Shared Function NextRun(ByVal Task As CTasksettings) As String
        ' The result is a display string, either a time in Text's format or "-" when no run is
        ' left.
        Return CStr(Invoke(Frm, "CalculateNextRuntime", Task))
    End Function

    Private Shared Function Text(ByVal D As Date) As String
        ' Same format the scheduler uses, so results can be compared as strings.
        Return D.ToString("MMM-dd-yyyy hh:mm:ss tt")
    End Function

    ''' <summary>
    ''' Sets only the schedule type and start; the weekly, monthly and advanced settings keep their
    ''' defaults.
    ''' </summary>
    Private Shared Function NewTask(ByVal Type As Integer, ByVal Start As Date) As CTasksettings
        Dim T As New CTasksettings
        T.ScheduleSettings.ScheduleType = Type
        T.ScheduleSettings.StartDate = Start
        Return T
    End Function

    <Fact>
    Public Sub OnceRunsAtItsStartOnly()
        ' Tomorrow at 10:00, so the start is still ahead.
        Dim Start As Date = Now.Date.AddDays(1).AddHours(10)
        Dim T As CTasksettings = NewTask(0, Start)
        Assert.Equal(Text(Start), NextRun(T))
        T.LastRunTime = Text(Start)
        ' Once a one-time task has a last run, there is nothing after it.
        Assert.Equal("-", NextRun(T))
    End Sub

    <Fact>
    Public Sub DailyKeepsAFutureStartElseAddsFrequencyDays()
        Dim Start As Date = Now.Date.AddDays(1).AddHours(10)
        Assert.Equal(Text(Start), NextRun(NewTask(1, Start)))
        ' Start three days ago at 08:00, every 2 days, last run yesterday: yesterday plus two days
        ' gives tomorrow at 08:00 (e.g. start on the 7th, last run on the 9th, next run on the
        ' 11th).
        Dim T As CTasksettings = NewTask(1, Now.Date.AddDays(-3).AddHours(8))
        T.ScheduleSettings.Frequency = 2
        T.LastRunTime = Text(Now.Date.AddDays(-1).AddHours(8))
        Assert.Equal(Text(Now.Date.AddDays(1).AddHours(8)), NextRun(T))
    End Sub

    <Fact>
    Public Sub WeeklyFindsTheNextChosenDay()
        Dim Start As Date = Now.Date.AddDays(1).AddHours(10)
        Dim T As CTasksettings = NewTask(2, Start)
        T.WeeklyProperties = New Weekly
        ' Only the weekday three days after the start is chosen, so the next run is that date at
        ' the start time.
        Dim Want As Date = Start.AddDays(3)
        Select Case Want.DayOfWeek
            Case DayOfWeek.Monday : T.WeeklyProperties.Monday = True
            Case DayOfWeek.Tuesday : T.WeeklyProperties.TuesDay = True
            Case DayOfWeek.Wednesday : T.WeeklyProperties.Wednesday = True
            Case DayOfWeek.Thursday : T.WeeklyProperties.Thursday = True
            Case DayOfWeek.Friday : T.WeeklyProperties.Friday = True
            Case DayOfWeek.Saturday : T.WeeklyProperties.Saturday = True
            Case DayOfWeek.Sunday : T.WeeklyProperties.Sunday = True
        End Select
        Assert.Equal(Text(Want), NextRun(T))
        ' With no weekday chosen there is no run.
        T.WeeklyProperties = New Weekly
        Assert.Equal("-", NextRun(T))
        ' Every two weeks on Monday and Sunday: a run on a Sunday skips the next week.
        Dim Sunday As Date = Now.Date.AddDays(-7 - Now.DayOfWeek).AddHours(10)
        T.WeeklyProperties = New Weekly With {.Monday = True, .Sunday = True}
        T.ScheduleSettings.Frequency = 2
        T.LastRunTime = Text(Sunday)
        ' Every second week: the run on Sunday the 7th skips the week starting Sunday the 14th, so
        ' the next run is Monday the 15th, eight days later.
        Assert.Equal(Text(Sunday.AddDays(8)), NextRun(T))
    End Sub

    ''' <summary>Only the month after next is chosen: the 20th of it, or its second Monday.</summary>
    <Fact>
    Public Sub MonthlyByDayAndByWeekdayInAChosenMonth()
        Dim Start As Date = Now.Date.AddDays(1).AddHours(10)
        ' The first of the month after next, at 10:00; only that month is chosen below.
        Dim Month As Date = New Date(Start.Year, Start.Month, 1).AddMonths(2).AddHours(10)
        Dim T As CTasksettings = NewTask(3, Start)
        T.MonthlyProperties = New Monthly
        Dim M As Monthly = T.MonthlyProperties
        Select Case Month.Month
            Case 1 : M.January = True
            Case 2 : M.February = True
            Case 3 : M.March = True
            Case 4 : M.April = True
            Case 5 : M.May = True
            Case 6 : M.June = True
            Case 7 : M.July = True
            Case 8 : M.August = True
            Case 9 : M.September = True
            Case 10 : M.October = True
            Case 11 : M.November = True
            Case 12 : M.december = True
        End Select
        M.DayOfMonth = 20
        T.MonthlyProperties = M
        ' The 20th is 19 days after the first.
        Assert.Equal(Text(Month.AddDays(19)), NextRun(T))
        M.Type = 1
        M.WeekDay = DayOfWeek.Monday
        ' Type 1 counts by weekday; WeekNumber 1 with Monday gives the month's second Monday.
        M.WeekNumber = 1
        T.MonthlyProperties = M
        ' (8 - day of week) Mod 7 is the number of days to the first Monday, and 7 more gives the
        ' second: a month starting on Thursday (4) gives 4 + 7, the 12th.
        Dim Monday As Date = Month.AddDays((8 - Month.DayOfWeek) Mod 7 + 7)
        Assert.Equal(Text(Monday), NextRun(T))
    End Sub

    <Fact>
    Public Sub RepeatEveryMinutesUntilATimeThenTheNextDay()
        ' A daily task that last ran today at 10:00, repeating every 10 minutes (repeat type 1)
        ' until 12:00, runs next at 10:10.
        Dim T As CTasksettings = NewTask(1, Now.Date.AddDays(-1).AddHours(8))
        T.LastRunTime = Text(Now.Date.AddHours(10))
        T.AdvancedProperties.IsRepeatEnabled = True
        T.AdvancedProperties.RepeatType = 1
        T.AdvancedProperties.RepeatFrequency = 10
        T.AdvancedProperties.UntilTime = Now.Date.AddHours(12)
        Assert.Equal(Text(Now.Date.AddHours(10).AddMinutes(10)), NextRun(T))
        ' With the until time at 10:05, the 10:10 repeat is too late, so the next run falls on the
        ' next day at the start time, 08:00.
        T.AdvancedProperties.UntilTime = Now.Date.AddHours(10).AddMinutes(5)
        Assert.Equal(Text(Now.Date.AddDays(1).AddHours(8)), NextRun(T))
    End Sub

    <Fact>
    Public Sub EndDateStopsTheTask()
        Dim T As CTasksettings = NewTask(1, Now.Date.AddDays(-1).AddHours(8))
        ' Last run yesterday at 08:00, so the daily run is due today at 08:00.
        T.LastRunTime = Text(Now.Date.AddDays(-1).AddHours(8))
        T.AdvancedProperties.IsEndDateSpecified = True
        ' The end date is today's midnight, which today's 08:00 run already passes, so nothing is
        ' left; with the end date tomorrow the 08:00 run stands.
        T.AdvancedProperties.EndDate = Now.Date
        Assert.Equal("-", NextRun(T))
        T.AdvancedProperties.EndDate = Now.Date.AddDays(1)
        Assert.Equal(Text(Now.Date.AddHours(8)), NextRun(T))
    End Sub
End Class
