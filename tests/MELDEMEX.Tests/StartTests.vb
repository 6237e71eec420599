Imports System.Reflection
Imports Xunit

''' <summary>
''' The program's start (J01, J03), through FrmScheduler's own Load. The tests share the licence
''' file and markers, so they run one after the other (one class).
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' The folder of the assembly that holds FrmScheduler; the second test starts MELDEMEX.exe from
    ''' there.
    ''' </summary>
    Private Shared ReadOnly ExeDir As String = Path.GetDirectoryName(GetType(FrmScheduler).Assembly.Location)
    ''' <summary>
    ''' Deleted after the trial start, so the next start finds no licence file from this test.
    ''' </summary>
    Private Shared ReadOnly LicFile As String = Path.Combine(Application.StartupPath, "MELDEMEX.lic")

    <Fact>
    Public Sub TrialStartOpensMainWindow()
        ' Schedule.dat holds one task serialized with BinaryFormatter; its site name must appear
        ' as the first scheduler row.
        Dim Dat As String = Path.Combine(Application.StartupPath, "Schedule.dat")
        Dim PrevDir As String = Path.Combine(Path.GetTempPath(), "FCPrevDir.dat")
        Dim Local As String = Path.Combine(Path.GetTempPath(), "meldemex-local")
        Directory.CreateDirectory(Local)
        File.WriteAllText(Path.Combine(Local, "a.txt"), "a")
        ' FCPrevDir.dat names the folder the local pane opens on, so a.txt must be its first item.
        File.WriteAllText(PrevDir, Local)
        Dim Task As New CTasksettings
        Task.TaskSettings.Site = "TestSite"
        Task.ActionSettings.UseTMLog = True
        Task.NextRunTime = "-"
        Using S As New FileStream(Dat, FileMode.Create)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(S, Task)
        End Using
        ' An empty max attempts file (no byte to read) keeps the default.
        Dim Attempts As String = Path.Combine(Path.GetTempPath(), "FtpMaxAttempts.dat")
        File.WriteAllBytes(Attempts, New Byte() {})
        Try
            RunSta(Sub()
                       Dim Frm As New FrmScheduler
                       Frm.Show()
                       Application.DoEvents()
                       Assert.True(Frm.Visible)
                       ' 1 is the default Max Attempts value kept when the attempts file is empty.
                       Assert.Equal(1D, Member(Frm, "UPAttempts").Value)
                       Assert.Equal("a.txt", Member(Frm, "LvLocal").Items(0).Text)
                       Assert.Equal("TestSite", Member(Frm, "LVScheduler").Items(0).Text)
                       ' The thread panel is expected to hold exactly 16 controls once Load has
                       ' run.
                       Assert.Equal(16, Member(Frm, "PnlThread").Controls.Count)
                       Assert.True(Member(Frm, "m_ScheduleThread").IsAlive)
                       Assert.True(Member(Frm, "m_QueueThread").IsAlive)
                       ' StopSchedule is private, so it is called by reflection. This happens
                       ' before Close so that the schedule and queue threads do not outlive the
                       ' form.
                       Frm.GetType().GetMethod("StopSchedule", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Frm, Nothing)
                       Frm.Close()
                   End Sub)
        Finally
            File.Delete(Dat)
            File.Delete(Attempts)
            File.Delete(PrevDir)
            File.Delete(LicFile)
            Directory.Delete(Local, True)
        End Try
    End Sub

    <Fact>
    Public Sub EndedTrialEndsWithLicenceMessage()
        ' The marker file written into the system directory with the text "ended" makes this start
        ' an ended trial.
        Dim Marker As String = Environment.SystemDirectory & "\MELDEMEXCoreSystem.dll"
        File.WriteAllText(Marker, "ended")
        ' The program runs in its own mono process, because the test expects it to exit.
        Dim Proc As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(ExeDir, "MELDEMEX.exe") & """") With {.UseShellExecute = False})
        Try
            ' The licence's message box, then Enter: the program must end instead of opening.
            Dim Find As Process = Process.Start(New ProcessStartInfo("timeout", "60 xdotool search --sync --name ""^MELDEMEX Licence$"" windowfocus --sync key Return") With {.UseShellExecute = False})
            Find.WaitForExit()
            ' A zero exit code means the licence window was found and answered within the time
            ' limit.
            Assert.Equal(0, Find.ExitCode)
            Assert.True(Proc.WaitForExit(30000), "the program did not end")
        Finally
            ' A program that is still running is killed, and the marker is removed, so later
            ' starts are unaffected.
            If Not Proc.HasExited Then Proc.Kill()
            File.Delete(Marker)
        End Try
    End Sub
End Class
