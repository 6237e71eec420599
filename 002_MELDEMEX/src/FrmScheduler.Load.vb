Imports CFtpLibrary2
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports MELDEMEX.Options.CBoolOption
Imports MELDEMEX.Options.CStringOption
Imports MELDEMEX.Options.COptions
Imports MELDEMEX.Events.CScheduleEvent
Imports MELDEMEX.Utility
Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Start: splash, licence check (a result of 0 or less ends the program after the licence's
    ''' message), then Init. The licence file lies beside the program.
    ''' </summary>
    Private Sub FrmScheduler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Spl = New SplashScreen
        Spl.Show()
        Spl.Refresh()
        Lic = New LicencingFile.Licence(IO.Path.Combine(Application.StartupPath, "MELDEMEX.lic"))
        ' Every licence event goes to Lic_Message, which closes the splash and then shows the text
        ' as a critical message box.
        AddHandler Lic.StartTrailPeriod, AddressOf Lic_Message
        AddHandler Lic.LicenceExpired, AddressOf Lic_Message
        AddHandler Lic.SystemDateChanged, AddressOf Lic_Message
        AddHandler Lic.FileCorruptedError, AddressOf Lic_Message
        ' End stops the program at once, so Init never runs and the splash is never closed here.
        If Lic.CheckLicence("MELDEMEX") <= 0 Then End
        Init()
        Spl.Close()
    End Sub

    Private Sub Lic_Message(ByVal Message As String)
        Spl.Close()
        MsgBox(Message, MsgBoxStyle.Critical, "MELDEMEX Licence")
    End Sub

    Public Sub Download()
        ' LvLocal.Tag holds the current local folder path, and the download is saved into it.
        LvRemote.Download(CStr(LvLocal.Tag))
    End Sub

    Public Sub DownloadUsingSnapShot()
        If LvLocal.Tag Is Nothing Then Exit Sub ' no local folder to download into
        LvRemote.DownloadUsingSnapShot(CStr(LvLocal.Tag))
    End Sub

    Public Sub CreateDirectory()
        Dim Frm As New FrmInput
        Frm.Text = "Create Directory"
        Frm.TxtMessage.Text = "Enter the name of the directory."
        ' The name goes to the remote list, so the folder is made on the server. Cancel does
        ' nothing.
        If Frm.ShowDialog = DialogResult.OK Then LvRemote.CreateDirectory(Frm.TxtResult.Text)
    End Sub

    ''' <summary>
    ''' The Internet thread: pings the host of the setting CFTP\PINGHOST (this machine by default)
    ''' every 5 seconds and shows the result in the remote status bar. It ends once the form is gone.
    ''' </summary>
    Private Sub OurPing()
        Dim Host As String = GetSetting("CFTP", "PINGHOST", "VALUE", "localhost")
        ' One echo request per pass: "-c 1" on Unix and "-n 1" elsewhere, so on Windows the
        ' command is "ping -n 1 localhost".
        PingProcess.StartInfo = New ProcessStartInfo("ping", IIf(Environment.OSVersion.Platform = PlatformID.Unix, "-c 1 ", "-n 1 ") & Host)
        PingProcess.StartInfo.UseShellExecute = False
        PingProcess.StartInfo.CreateNoWindow = True
        PingProcess.StartInfo.RedirectStandardOutput = True
        Do
            Try
                PingProcess.Start()
                ' The output is read to the end before waiting, so a full output pipe cannot leave
                ' ping blocked while this thread waits.
                PingProcess.StandardOutput.ReadToEnd()
                PingProcess.WaitForExit()
                ' isPingWorking records only that ping could be run. Connected is True only when
                ' ping exits with code 0.
                isPingWorking = True
                Connected = (PingProcess.ExitCode = 0)
            Catch ex As Exception
                isPingWorking = False
                Connected = False
            End Try
            Try
                ' BeginInvoke queues the change on the form's thread. Width 23 shows one status
                ' image and 0 hides the other, so one of the two is visible. Once the form's
                ' handle is gone, the call throws and the loop ends.
                Me.BeginInvoke(New TimeDelegate(Sub()
                    InternetStatus1.Width = IIf(Connected, 23, 0)
                    InternetStatus2.Width = IIf(Connected, 0, 23)
                End Sub))
            Catch ex As Exception
                Exit Do
            End Try
            Threading.Thread.Sleep(5000)
        Loop Until IsDisposed
    End Sub

    Private Sub LvLocal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvLocal.DoubleClick
        If LvLocal.SelectedItems.Count = 0 Then Exit Sub
        ' Image index 1 marks a folder, which is listed in place. Any other item is opened with
        ' its program.
        If LvLocal.SelectedItems(0).ImageIndex = 1 Then
            CCommonMethods.ListFiles(CStr(LvLocal.SelectedItems(0).Tag), LvLocal, Me)
            LblLocalTop.Text = CStr(LvLocal.Tag)
        Else
            MIOpenSelected_click(sender, e)
        End If
    End Sub

    Private Sub BtnLocalFolderup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnLocalFolderup.Click
        If LvLocal.Tag Is Nothing Then Exit Sub
        ' GetFullPath resolves "..", so "C:\Data\Sub" becomes "C:\Data", while a drive root such
        ' as "C:\" stays "C:\".
        Dim Up As String = IO.Path.GetFullPath(IO.Path.Combine(CStr(LvLocal.Tag), ".."))
        CCommonMethods.ListFiles(Up, LvLocal, Me)
        LblLocalTop.Text = Up
    End Sub

End Class
