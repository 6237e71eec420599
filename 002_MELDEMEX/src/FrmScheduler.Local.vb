' Drives the scheduler form's local-file pane, its toolbar and its tray behaviour. Menu, key and
' toolbar events act on LvLocal, whose Tag holds the current local folder and whose items' Tags
' hold full paths. They queue uploads, delete, rename, create folders, encrypt or decrypt, and
' copy paths. Toolbar buttons mostly reuse menu handlers through PerformClick, so both entry
' points share one code path. Upload rows are added to LVQueue before WakeUpQueueThread is called.
' ScheduleTask pauses scheduling, prefills a task dialog from both panes, and on OK stores, lists
' and saves the task before restarting the schedule.
Imports CFtpLibrary2.Common
Imports CFtpLibrary2.ftp

Imports CFtpLibrary2
Partial Public Class FrmScheduler

    Inherits System.Windows.Forms.Form

#Region " Local Event"

    ''' <summary>
    ''' Queues one row per selected local item and transfers nothing itself. Each row's text is the
    ''' remote bookmark, followed by subitems in this order: full local path, remote current
    ''' directory as the target, and the size text.
    ''' </summary>
    Private Sub MILocalUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalUpload.Click

        Dim LocalPath As String
        Dim Item As ListViewItem
        Dim CurrentDir As String

        Dim Size As String

        Dim SelItem As ListViewItem
        Try


            ' A disabled remote list is treated as not connected, so nothing is queued.
            If Not LvRemote.Enabled Then
                MsgBox("Not Connected to server.", MsgBoxStyle.Information)
                Exit Sub
            End If


            For Each SelItem In LvLocal.SelectedItems


                ' The bookmark and remote directory are read per item, so every row records the
                ' remote location current at the time of the click.
                Item = New ListViewItem(LvRemote.GetBookMark())

                CurrentDir = LvRemote.GetCurrentDirectory()

                LocalPath = CStr(LvLocal.Tag)

                ' The separator is added only if it is missing, so a root such as C:\ does not
                ' become C:\\.
                If Not LocalPath.EndsWith("\") Then LocalPath = LocalPath & "\"
                LocalPath = LocalPath & SelItem.Text
                Size = SelItem.SubItems(1).Text

                ' Items with ImageIndex above 1 are queued as UPLOADFILE and all others as UPLOAD.
                ' The encrypt and decrypt handlers use the same threshold to choose which items to
                ' process.
                If SelItem.ImageIndex > 1 Then
                    Item.ImageIndex = TransferType.UPLOADFILE
                Else
                    Item.ImageIndex = TransferType.UPLOAD
                End If
                Item.SubItems.Add(LocalPath)

                Item.SubItems.Add(CurrentDir)
                Item.SubItems.Add(Size)
                LVQueue.Items.Add(Item)

            Next

            ' The status update and the wake-up come once, after every row is in place.
            UpdateStatus()


            WakeUpQueueThread()
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' The wait cursor covers both the delete and the relist, and Finally restores the cursor even
    ''' when an exception escapes.
    ''' </summary>
    Private Sub MILocalDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalDelete.Click
        Try
            Cursor = Cursors.WaitCursor

            DeleteLocalFiles()
        Catch
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' A delete failure is shown in a message box, but the listing is rebuilt from LvLocal.Tag
    ''' either way, so the view reflects what is actually on disk.
    ''' </summary>
    Private Sub DeleteLocalFiles()
        Try
            CCommonMethods.DeleteFiles(LvLocal.SelectedItems, Me)


        Catch ex As Exception

            MessageBox.Show(ex.Message)
        End Try
        CCommonMethods.ListFiles(CStr(LvLocal.Tag), LvLocal, Me)
    End Sub

    ''' <summary>
    ''' Prompts for a folder name and creates it under the current local folder. Any error text goes
    ''' to the message box through ErrorOccured.
    ''' </summary>
    Private Sub LocalCreateDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalCreateDirectory.Click
        Dim frm As FrmInput
        Dim Dir As String
        Dim opt As DialogResult
        Try

            frm = New FrmInput
            frm.Text = "Create Directory"
            frm.TxtMessage.Text = "Enter the name of the directory."
            opt = frm.ShowDialog


            If opt = DialogResult.OK Then
                Dir = CStr(LvLocal.Tag)

                If Not Dir.EndsWith("\") Then
                    Dir = Dir & "\"
                End If
                ' For example, Tag C:\Data and input New give C:\Data\New.
                ' Directory.CreateDirectory also creates intermediate levels, so a\b makes two
                ' folders, and it does nothing if the folder already exists.
                System.IO.Directory.CreateDirectory(Dir + frm.TxtResult.Text)

            End If
        Catch ex As Exception
            ErrorOccured(ex.Message)
        End Try
    End Sub

    Private Sub MILocalRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalRename.Click

        Try
            ' Only a single selection can be renamed. The rename itself is applied in
            ' LvLocal_AfterLabelEdit once the label edit ends.
            If LvLocal.SelectedItems.Count = 1 Then

                LvLocal.SelectedItems(0).BeginEdit()

            End If
        Catch
        End Try

    End Sub

    Private Sub LocalRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalRefresh.Click
        Try
            CCommonMethods.ListFiles(CStr(LvLocal.Tag), LvLocal, Me)
        Catch
        End Try
    End Sub

    Private Sub MILocalSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalSchedule.Click
        ScheduleTask()
    End Sub

    ''' <summary>
    ''' The base path comes from LblLocalTop's text rather than LvLocal.Tag. For example, C:\Temp
    ''' with a.txt selected copies C:\Temp\a.txt, and with nothing selected it copies C:\Temp.
    ''' </summary>
    Private Sub MILocalCopyPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalCopyPath.Click
        Try

            Dim value As String
            If LvLocal.SelectedItems.Count = 0 Then
                value = LblLocalTop.Text

            Else
                value = LblLocalTop.Text
                If Not value.EndsWith("\") Then value = value & "\"
                value = value & LvLocal.SelectedItems(0).Text
            End If
            Clipboard.SetDataObject(value)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Encrypts each selected file into a sibling file named with .enc appended, for example
    ''' C:\x\report.doc to C:\x\report.doc.enc. An empty password stops the handler before any file
    ''' is touched.
    ''' </summary>
    Private Sub MILocalEncrypt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalEncrypt.Click
        Try

            Dim frmInput As New FrmInput
            Dim OPT As DialogResult
            Dim Item As ListViewItem
            frmInput.TxtMessage.Text = "Enter Encryption Password"
            frmInput.BtnForgotPassword.Visible = False
            frmInput.TxtResult1.Visible = True
            frmInput.TxtResult.PasswordChar = "*"c
            frmInput.TxtResult1.PasswordChar = "*"c
            frmInput.lConfirmPassword.Visible = True

            OPT = frmInput.ShowDialog

            If OPT = DialogResult.OK Then
                If frmInput.TxtResult.Text = "" Then
                    MessageBox.Show("Encryption password not set")
                    Exit Sub

                End If
                For Each Item In LvLocal.SelectedItems

                    If Item.ImageIndex > 1 Then
                        ' The extension check is case-sensitive, so a file ending in .ENC is still
                        ' encrypted again.
                        If IO.Path.GetExtension(CStr(Item.Tag)) <> ".enc" Then
                            CCryptography.EncryptFile(Item.Tag, frmInput.TxtResult.Text, Item.Tag + ".enc", False)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Failures go to the FTP log rather than to the screen.
            CFtpLog.LogMessage(ex.Message, "MILocalEncrypt")

        End Try
    End Sub

    ''' <summary>
    ''' Decrypts each selected .enc file next to itself under the name without that extension. Each
    ''' file that fails is reported in the message box, and the loop moves on to the rest.
    ''' </summary>
    Private Sub MILocalDecrypt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocalDecrypt.Click
        Try
            Dim frmInput As New FrmInput
            Dim Item As ListViewItem
            Dim FName As String
            Dim opt As DialogResult
            frmInput.TxtMessage.Text = "Enter Decryption Password"
            frmInput.BtnForgotPassword.Visible = False
            frmInput.TxtResult.PasswordChar = "*"c

            opt = frmInput.ShowDialog
            If opt = DialogResult.OK Then

                Dim bRes As Boolean
                For Each Item In LvLocal.SelectedItems

                    If Item.ImageIndex > 1 Then
                        If IO.Path.GetExtension(CStr(Item.Tag)) = ".enc" Then
                            FName = CStr(Item.Tag)


                            ' Removes the four characters of .enc, so C:\x\a.txt.enc is written
                            ' out as C:\x\a.txt.
                            FName = FName.Substring(0, FName.Length - 4)

                            bRes = CCryptography.DecryptFile(Item.Tag, frmInput.TxtResult.Text, FName, False)
                            ' A False result from DecryptFile is reported as a wrong password, and
                            ' the loop continues with the next item.
                            If bRes = False Then
                                ErrorOccured(Item.Tag + "  does not Encrypted due wrong password")
                            End If


                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            CFtpLog.LogMessage(ex.Message, "MILocalEncrypt")
        End Try
    End Sub
    ''' <summary>
    ''' Appends a line in blue to RFTSvrMsg. Invoke runs SetRtfText on the control's thread, so any
    ''' thread may call this. The args order must match SetRtfText's parameters: text first, then
    ''' colour.
    ''' </summary>
    Private Sub ErrorOccured(ByVal FileName As String)
        Dim args(1) As Object
        args(0) = FileName
        args(1) = Color.Blue
        Try
            RFTSvrMsg.Invoke(New RtfDelegate(AddressOf SetRtfText), args)
        Catch Ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The caret moves to the end before the colour is set, so only the inserted line takes
    ''' txtColor and the earlier text is left as it is.
    ''' </summary>
    Private Sub SetRtfText(ByVal txt As String, ByVal txtColor As System.Drawing.Color)
        With RFTSvrMsg
            .SelectionStart = .TextLength
            .SelectionColor = txtColor
            .SelectedText = txt & vbCrLf
        End With
    End Sub

    ''' <summary>
    ''' Uses the shell's Open verb on the first selected item's full path, so the item opens in its
    ''' associated program.
    ''' </summary>
    Private Sub MIOpenSelected_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIOpenSelected.Click
        Try
            If LvLocal.SelectedItems.Count = 0 Then Exit Sub
            Dim Item As ListViewItem = LvLocal.SelectedItems(0)
            Dim FullName As String = Item.Tag.ToString
            ShellExecute(0, "Open", FullName, "", "", 1)
        Catch
        End Try

    End Sub

    Private Sub MIExploreCurDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIExploreCurDir.Click

        Dim FullName As String = CStr(LvLocal.Tag)


        ShellExecute(0, "Explore", FullName, "", "", 1)

    End Sub

    Private Sub MIExploreCurDrv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIExploreCurDrv.Click
        Dim FullName As String = CStr(LvLocal.Tag)
        ' Mid with start 1 and length 3 keeps the drive root of a drive-letter path, so
        ' C:\Data\Sub becomes C:\.
        FullName = Mid(FullName, 1, 3)

        ShellExecute(0, "Explore", FullName, "", "", 1)

    End Sub

    ''' <summary>
    ''' Enter reuses the double-click handler and passes the key args as its EventArgs.
    ''' </summary>
    Private Sub LvLocal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LvLocal.KeyDown
        If e.KeyCode = Keys.Enter Then
            LvLocal_DoubleClick(sender, e)
        End If
    End Sub


    ''' <summary>
    ''' Delete calls its handler directly, F5 goes through the menu item, Backspace calls the
    ''' folder-up handler with Nothing arguments, and F2 edits the first selected label.
    ''' </summary>
    Private Sub LvLocal_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LvLocal.KeyUp
        If e.KeyCode = Keys.Delete Then
            MILocalDelete_Click(sender, e)

        End If
        If e.KeyCode = Keys.F5 Then
            MILocalRefresh.PerformClick()

        End If
        ' Modifiers must equal Control exactly, so Ctrl+Shift+A does not select all items.
        If e.KeyCode = Keys.A And e.Modifiers = Keys.Control Then

            Dim Item As ListViewItem
            For Each Item In LvLocal.Items
                Item.Selected = True
            Next
        End If
        If e.KeyCode = Keys.Back Then
            BtnLocalFolderup_Click(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.F2 And LvLocal.SelectedItems.Count > 0 Then
            LvLocal.SelectedItems(0).BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Reports counts and sizes for the highlighted pane, meaning the one whose top label's
    ''' BackColor differs from SystemColors.Control. The local pane is checked first. In this count,
    ''' ImageIndex 1 or 2 is counted as a folder and anything else as a file.
    ''' </summary>
    Public Sub ShowDirectoryInfo()
        Dim Item As ListViewItem
        Dim FrmInfo As New DirectoryInfo
        Dim LvInfo As System.Windows.Forms.ListView
        Dim TSize As Double
        Dim SSize As Double
        Dim SDir As Long
        Dim SFiles As Long
        Dim TDir As Long
        Dim TFiles As Long

        If Not LblLocalTop.BackColor.Equals(SystemColors.Control) Then
            FrmInfo.LblDirValue.Text = CStr(LvLocal.Tag)
            LvInfo = LvLocal

        ElseIf Not LblRemotetop.BackColor.Equals(SystemColors.Control) Then
            FrmInfo.LblDirValue.Text = LvRemote.GetCurrentDirectory
            LvInfo = LvRemote
        End If

        For Each Item In LvInfo.Items

            If Item.ImageIndex = 1 Or Item.ImageIndex = 2 Then
                TDir = TDir + 1
                If Item.Selected Then SDir = SDir + 1
            Else
                TFiles = TFiles + 1
                If Item.Selected Then SFiles = SFiles + 1
            End If
            ' Every item's second column must hold numeric text for CDbl. Folder rows are included
            ' in the size totals.
            TSize = TSize + CDbl(Item.SubItems(1).Text)
            If Item.Selected Then SSize = SSize + CDbl(Item.SubItems(1).Text)

        Next

        ' Converts bytes to MB: 5,242,880 / 1,048,576 = 5, which is shown as "5 MB". Round then
        ' keeps two decimals, so 1.23456 is shown as 1.23.
        TSize = TSize / (1024 * 1024)
        SSize = SSize / (1024 * 1024)

        FrmInfo.LblTSizeValue.Text = CStr(System.Math.Round(TSize, 2)) & " MB"
        FrmInfo.LblTDirsValue.Text = CStr(TDir)
        FrmInfo.LblTFilesValue.Text = CStr(TFiles)
        FrmInfo.LblSSizeValue.Text = CStr(System.Math.Round(SSize, 2)) & " MB"
        FrmInfo.LblSelDirsValue.Text = CStr(SDir)
        FrmInfo.LblSelFilesvalue.Text = CStr(SFiles)

        ' The dialog is modal, so the form is closed only after the user dismisses it.
        FrmInfo.ShowDialog()
        FrmInfo.Close()
        FrmInfo = Nothing

    End Sub
    ''' <summary>
    ''' Selects every item in one pane that has no same-named item of equal or smaller size in the
    ''' other pane. When the local label has the form's BackColor, remote items are checked against
    ''' the local list; otherwise local items are checked against the remote list.
    ''' </summary>
    Private Sub CompareDirs()
        If Not LvRemote.Enabled Then
            MsgBox("Not Connected to server.", MsgBoxStyle.Information)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor

        Dim Item As ListViewItem
        Dim LvTo As System.Windows.Forms.ListView
        Dim LvFrom As System.Windows.Forms.ListView
        If LblLocalTop.BackColor.Equals(BackColor) Then
            LvTo = LvRemote
            LvFrom = LvLocal
        Else
            LvTo = LvLocal
            LvFrom = LvRemote
        End If

        ' The selection is cleared first so that only mismatched items end up selected.
        LvTo.SelectedItems.Clear()

        For Each Item In LvTo.Items
            If Not SearchNode(Item, LvFrom) Then

                Item.Selected = True
            End If
        Next
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True only if LvSearch holds an item with the same name, compared case-insensitively
    ''' through UCase, and Item's size is at least that item's size. For example, a.txt at 100
    ''' against A.TXT at 80 gives True, while 100 against 120 gives False, so that item gets
    ''' selected.
    ''' </summary>
    Private Function SearchNode(ByVal Item As ListViewItem, ByVal LvSearch As System.Windows.Forms.ListView) As Boolean
        SearchNode = False
        Dim TItem As ListViewItem
        Dim ItemSize As Long
        Dim TItemSize As Long

        For Each TItem In LvSearch.Items

            ' Sought items with ImageIndex 0 or 1 stop the scan at the first item above 1, which
            ' relies on those items being listed before the rest.
            If TItem.ImageIndex > 1 And Item.ImageIndex <= 1 Then Exit For


            If UCase(TItem.SubItems(0).Text) = UCase(Item.SubItems(0).Text) Then
                ' Non-numeric size text on either side leaves the result False. Either way, the
                ' first name match ends the scan.
                If IsNumeric(TItem.SubItems(1).Text) And IsNumeric(Item.SubItems(1).Text) Then
                    ' If a size is too large for CLng, the exception is caught and the result
                    ' stays False.
                    Try
                        ItemSize = CLng(Item.SubItems(1).Text)
                        TItemSize = CLng(TItem.SubItems(1).Text)
                        If ItemSize >= TItemSize Then
                            SearchNode = True
                        End If
                    Catch ex As Exception

                    End Try

                End If

                Exit For
            End If
        Next
    End Function

    Private Sub ServerInfo()
        Dim SInfo As ServerInfo
        If Not LvRemote.Enabled Then
            MsgBox("Not connected to server.", MsgBoxStyle.Information)
            Exit Sub
        End If
        SInfo = New ServerInfo
        ' The dialog receives this form through m_Parent.
        SInfo.m_Parent = Me
        SInfo.ShowDialog()
        SInfo = Nothing


    End Sub


    Private Sub TBScheduler_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBScheduler.ButtonClick
        If e.Button Is TBBConnect Then
            MIConnect.PerformClick()
        ElseIf e.Button Is TBBDisconnect Then
            MIDisconnect.PerformClick()
        ElseIf e.Button Is TBBUpload Then
            MILocalUpload.PerformClick()
        ElseIf e.Button Is TBBDownload Then
            MIRemoteDownload.PerformClick()
        ElseIf e.Button Is TBBDirectoryInfo Then
            ShowDirectoryInfo()
        ElseIf e.Button Is TBBCompareDirs Then
            CompareDirs()
        ElseIf e.Button Is TBBServerInfo Then
            ServerInfo()
        ElseIf e.Button Is TBBRefresh Then
            ' Refresh applies to whichever list has focus, matched by control Name. With any other
            ' control active, the button does nothing.
            If Not Me.ActiveControl Is Nothing Then


                If Me.ActiveControl.Name = LvLocal.Name Then
                    MILocalRefresh.PerformClick()
                ElseIf Me.ActiveControl.Name = LvRemote.Name Then
                    MIRemoteRefreshDirectory.PerformClick()
                End If
            End If
        ElseIf e.Button Is TBBHelp Then
            If IO.File.Exists(IO.Path.Combine(Application.StartupPath, "MELDEMEX Help.chm")) Then

                ' When an hh process is already running, it is brought forward instead of starting
                ' another. GetProcessesByName returns an empty array when none is found, and
                ' UBound of that array is -1.
                If UBound(Process.GetProcessesByName("hh")) >= 0 Then
                    ActivatePrevHelpInstance()
                Else
                    StartProcess(IO.Path.Combine(Application.StartupPath, "MELDEMEX Help.chm"))
                End If

            Else
                MessageBox.Show("Help file is not installed", "MELDEMEX HELP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If

    End Sub
    Private Sub StartProcess(ByVal Path As String)

        Dim P As New Process
        ' Exited is raised only when EnableRaisingEvents is set, and on the form's thread. Its
        ' handler disposes the process and re-enables the help button.
        P.EnableRaisingEvents = True
        P.SynchronizingObject = Me
        AddHandler P.Exited, AddressOf OnProcessExit
        P.StartInfo.FileName = Path
        P.StartInfo.ErrorDialog = True
        P.Start()

    End Sub
    Private Sub OnProcessExit(ByVal sender As Object, ByVal e As EventArgs)

        Dim proc As Process

        proc = CType(sender, Process)

        proc.Dispose()
        proc = Nothing
        TBBHelp.Enabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds the sites menu from the saved bookmarks every time the drop-down opens. It is shown
    ''' at x equal to the button's width minus 15 and y 22, in the toolbar's coordinates.
    ''' </summary>
    Private Sub TBScheduler_ButtonDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBScheduler.ButtonDropDown
        Dim Marks As CBookmarkDirectory
        Marks = CBookmarks.GetBookmarks
        CMSites.MenuItems.Clear()
        CreateSiteMenus(Marks)
        CMSites.Show(sender, New System.Drawing.Point(e.Button.Rectangle.Width - 15, 22))
    End Sub

    Private Sub MIDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIDisconnect.Click
        Dim OPT As DialogResult
        Try
            ' Answering No leaves the connection open.
            OPT = MessageBox.Show("Are you sure you want to disconnect from server?", "MELDEMEX", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If OPT = DialogResult.Yes Then

                LvRemote.Disconnect()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub LvLocal_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles LvLocal.AfterLabelEdit
        ' Nothing means the edit was cancelled. A label that is empty or unchanged also cancels,
        ' so the old text stays.
        If Not e.Label Is Nothing Then
            If e.Label <> LvLocal.Items(e.Item).Text And e.Label <> "" Then

                ' Tag holds the full path of the item being renamed. The watcher follows a renamed
                ' file; a renamed folder takes its new path here. An item still found at the old
                ' path was not renamed, so the label reverts.
                CCommonMethods.Rename(CStr(LvLocal.Items(e.Item).Tag), e.Label)
                If IO.File.Exists(CStr(LvLocal.Items(e.Item).Tag)) Or IO.Directory.Exists(CStr(LvLocal.Items(e.Item).Tag)) Then
                    e.CancelEdit = True
                ElseIf LvLocal.Items(e.Item).ImageIndex = 1 Then
                    LvLocal.Items(e.Item).Tag = IO.Path.Combine(IO.Path.GetDirectoryName(CStr(LvLocal.Items(e.Item).Tag)), e.Label)
                End If
            Else

                e.CancelEdit = True
            End If
        End If
    End Sub




    Private Sub MIRemoteCopyPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRemoteCopyPath.Click
        LvRemote.CopyPath()

    End Sub

    Sub ScheduleTask()
        Try


            Dim action As Integer
            Dim isLocaldir As Boolean
            Dim Isremotedir As Boolean
            Dim Task As New CTasksettings
            Dim outLocol As String
            Dim outRemote As String
            Dim frm As New FrmTaskSettings
            Dim strbookmark As String
            ' Scheduling stops while the dialog is open. InitSchedule restarts it once the dialog
            ' is closed, or after an error.
            StopSchedule()

            Dim err As Exception

            frm.Text = frm.Text & " " & "[New Task]"
            ' The new task's defaults fill the dialog first, and the pane values below then
            ' overwrite the path and action fields.
            GetValueToDialog(Task, frm)



            ' With zero or several local selections, the current folder is used. With exactly one,
            ' the selected item is used, counted as a folder only when its ImageIndex is 1. Folder
            ' paths end with \, so C:\Data becomes C:\Data\.
            If LvLocal.SelectedItems.Count <> 1 Then
                outLocol = CStr(LvLocal.Tag)
                isLocaldir = True
            Else
                outLocol = IO.Path.Combine(LvLocal.Tag, LvLocal.SelectedItems(0).Text)
                isLocaldir = LvLocal.SelectedItems(0).ImageIndex = 1
            End If
            If Not outLocol.EndsWith("\") And isLocaldir Then
                outLocol = outLocol & "\"
            End If

            ' The remote path follows the same rule using /, so /pub with a.zip selected gives
            ' /pub/a.zip, and a selected folder docs gives /pub/docs/.
            If LvRemote.SelectedItems.Count <> 1 Then
                outRemote = LvRemote.GetCurrentDirectory
                Isremotedir = True
            Else
                outRemote = LvRemote.GetCurrentDirectory
                If Not outRemote.EndsWith("/") Then
                    outRemote = outRemote & "/"
                End If

                outRemote = outRemote & LvRemote.SelectedItems(0).Text
                Isremotedir = LvRemote.SelectedItems(0).ImageIndex = 1
            End If
            If Not outRemote.EndsWith("/") And Isremotedir Then
                outRemote = outRemote & "/"
            End If

            strbookmark = LvRemote.GetBookMark
            Try
                ' Action 0 (Download) is chosen when the remote list has focus, otherwise 2 (Upload).
                ' If ActiveControl is Nothing, the exception is caught and action stays 0.
                If Me.ActiveControl.Name = LvRemote.Name Then
                    action = 0
                Else
                    action = 2
                End If
            Catch err

            End Try
            frm.TxtSite.Text = strbookmark
            frm.TxtLocal.Text = outLocol
            frm.CBIsLocalFolder.Checked = isLocaldir
            frm.CMBAction.SelectedIndex = action
            Dim Remote As New CRemotePath
            Remote.RemoteProperties.Remotepath = outRemote
            Remote.RemoteProperties.Remoteisfolder = Isremotedir
            frm.AddItemToListview(Remote)
            frm.LstCount()
            ' Cancel restarts the schedule without adding a task.
            If frm.ShowDialog(Me) = DialogResult.Cancel Then InitSchedule() : Exit Sub
            GetValueFromDialog(Task, frm)

            ' The next run time is set before the task enters m_TaskCollection. The schedule
            ' restarts once the task is stored, and the file is saved last.
            Task.NextRunTime = CalculateNextRuntime(Task)
            m_TaskCollection.Add(Task)
            AddItemToListview(Task)
            InitSchedule()
            SaveToFile(Nothing)
        Catch
            InitSchedule()
        End Try


    End Sub

    Private Sub MIRemoteSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRemoteSchedule.Click
        ScheduleTask()
    End Sub

    Private Sub LVScheduler_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LVScheduler.KeyUp
        ' Delete in the task list reuses the MIDelete menu handler.
        If e.KeyCode = Keys.Delete Then
            MIDelete.PerformClick()
        End If
    End Sub


    Private Sub MIRemoteDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRemoteDelete.Click

        LvRemote.Delete()
    End Sub
#End Region
    ''' <summary>
    ''' File > Options: OK saves the settings (options.BtnOk), then the browsing list and the workers
    ''' read the connection timeout and login retries again.
    ''' </summary>
    Private Sub MIOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIOptions.Click
        Dim Frm As New options
        If Frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        LvRemote.UpdateTimeoutValues()
        ' Every index from 0 to m_MaxThreads - 1 is updated, so m_FtpThreads must hold at least
        ' that many workers.
        For i As Integer = 0 To m_MaxThreads - 1
            m_FtpThreads(i).UpdateTimeoutValues()
        Next
    End Sub

    ''' <summary>
    ''' File > Exit and the tray's Exit end the program by closing the form, so its Closing runs.
    ''' </summary>
    Private Sub MIShutdown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIShutdown.Click, MiNIShutDown.Click
        ' The flag is set before Close, so it is already True when Closing runs.
        m_ShutDown = True
        NIScheduler.Visible = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimising hides the window in the tray; m_WindowState keeps the state to come back to.
    ''' </summary>
    Private Sub FrmScheduler_ToTray(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            ' TrayIconVisible stops a second hide when Resize fires again while the window is
            ' minimised.
            If TrayIconVisible Then Exit Sub
            TrayIconVisible = True
            NIScheduler.Visible = True
            Me.Hide()
        Else
            ' Only non-minimised states are stored, so a restore returns to Normal or Maximized.
            m_WindowState = Me.WindowState
        End If
    End Sub

    Private Sub MIShowMe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIShowMe.Click, NIScheduler.DoubleClick
        NIScheduler.Visible = False
        Me.Show()
        ' Falls back to Normal when no state has been saved yet.
        Me.WindowState = IIf(m_WindowState Is Nothing, FormWindowState.Normal, m_WindowState)
        TrayIconVisible = False
        Me.Activate()
    End Sub

    Private Sub MIHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIHelp.Click
        ' Help from the menu goes through the Contents menu item.
        MIContents.PerformClick()
    End Sub

    ''' <summary>
    ''' Starts the old-log prompt, and lets the Internet thread end with the program.
    ''' </summary>
    Private Sub FrmScheduler_StartTimers(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Internet.IsBackground = True
        LogTimer.Enabled = True
    End Sub
End Class
