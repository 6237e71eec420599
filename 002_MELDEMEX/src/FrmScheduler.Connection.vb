Imports System.IO

Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub ListViewDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LvRemote.DragDrop, LvLocal.DragDrop, LVQueue.DragDrop
        'NEW(I added addtional information to the drag drop information object)
        'lets first find out where the user dropped the selected
        'items from the listview. from one listview to the other
        'or from the remote or local listviews to the queuelistview.

        'you can ignore this once error.that occurs due to the use
        'of latebinding is because the next two lines can be empty
        '.i already catch it.
        ' Drag coordinates are in screen space and must be converted to the target list's client
        ' space before hit-testing.
        Dim Pos As Point = sender.PointToClient(New Point(e.X, e.Y))
        ' GetItemAt returns Nothing when the drop lands on empty space. Each branch that needs a
        ' target exits in that case.
        Dim DropItem As ListViewItem = sender.GetItemAt(Pos.X, Pos.Y)


        'dim a reference to a new custom drag drop object
        Dim DragData As CDragDropData

        'check to see if our drag drop object in the data matches
        If e.Data.GetDataPresent("MELDEMEX.CDragDropData", False) Then
            'assign our data to the empty object
            DragData = e.Data.GetData("MELDEMEX.CDragDropData")
            'is the listview the data is coming from the local
            'left or  remote right listview
            If (DragData.ListviewName = LvLocal.Name Or _
            DragData.ListviewName = LvRemote.Name) And _
            (sender.Name = LvLocal.Name Or sender.Name = LvRemote.Name) Then
                'is the listview droping it on a different
                'listview from its self if so then upload
                'or download
                If Not (DragData.ListviewName = sender.Name) Then
                    'are we downloading
                    Select Case sender.Name
                        ' Dropping remote items on the local list downloads them.
                        Case LvLocal.Name
                            Me.Download()
                            'are we uploading a file
                        Case LvRemote.Name
                            ' Dropping local items on the remote list goes through the upload menu
                            ' item, so it shares that item's Click handler.
                            Me.MILocalUpload.PerformClick()
                    End Select
                Else
                    Select Case DragData.ListviewName
                        Case LvLocal.Name
                            'call normal move sub
                            If DropItem Is Nothing Then Exit Sub
                            ' Dropping within the same list moves the selection into the item
                            ' under the cursor, passing that item's Tag.
                            Me.MoveSelected(DropItem.Tag)
                        Case LvRemote.Name
                            If DropItem Is Nothing Then Exit Sub
                            Me.MoveRemoteSelected(DropItem.Tag)
                    End Select
                End If
            ElseIf DragData.ListviewName = LVQueue.Name And _
            sender.Name = LVQueue.Name Then
                'move items in listview
                Try
                    ' A drop onto one of the dragged items moves nothing.
                    If DropItem Is Nothing OrElse DropItem.Selected Then Exit Sub
                    Dim item As ListViewItem
                    ' Each selected item is taken out and reinserted at the drop target's current
                    ' index, so the dragged items end up placed around the target.
                    For Each item In LVQueue.SelectedItems
                        LVQueue.Items.RemoveAt(item.Index)
                        LVQueue.Items.Insert(DropItem.Index, item)
                    Next

                Catch ex As Exception
                End Try
            End If
        End If
        'select the dragdrop directory
        If Not DropItem Is Nothing And Not sender.name = LVQueue.Name Then
            ' Highlights the drop target in the local and remote lists only. In the queue, the
            ' selection must stay on the moved items.
            DropItem.Selected = True
        End If
    End Sub

    Private Sub MIMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIMove.Click

        'call lvremote to preform the move
        LvRemote.PerformMove()

    End Sub

    Private Sub MIRemoteRefreshDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRemoteRefreshDirectory.Click

        'refresh the remote listview
        LvRemote.RefreshList()

    End Sub

    ''' <summary>
    ''' Applies the same state to every item in the remote menu, with no exceptions.
    ''' </summary>
    Public Sub SetMenuItemState(ByVal enable As Boolean)
        Dim menu As MenuItem
        For Each menu In MIRemote.MenuItems
            menu.Enabled = enable
        Next
    End Sub

    Private Sub LvRemote_Switch(ByVal e As String, ByVal Host As String) Handles LvRemote.Switch
        'this event determines wheather a ftp connection
        'has been made or not and determines what icons are avaible

        ' Raised on the browsing thread: the toolbar and the quick-connect bar change on the UI thread
        ' (Mono's text boxes break when changed from another thread).
        If InvokeRequired Then
            Try
                BeginInvoke(New CFtpListView.SwitchEventHandler(AddressOf LvRemote_Switch), e, Host)
            Catch ex As InvalidOperationException ' the window is closing
            End Try
            Exit Sub
        End If

        'first if not connected to a ftp server
        If e.Equals("DisConnected") Then
            'disables the appropriate icons on toolbars and menu
            TBBDisconnect.Enabled = False
            TBBCompareDirs.Enabled = False
            TBBServerInfo.Enabled = False
            TBBUpload.Enabled = False
            TBBDownload.Enabled = False
            MIDisconnect.Enabled = False
            MILocalUpload.Enabled = False

            'if connected
        ElseIf e.Equals("Connected") Then
            'enables relivelent icons etc
            TBBDisconnect.Enabled = True
            TBBCompareDirs.Enabled = True
            TBBServerInfo.Enabled = True
            TBBUpload.Enabled = True
            TBBDownload.Enabled = True
            MIDisconnect.Enabled = True
            MILocalUpload.Enabled = True

            ' These host names are the two quick-connect sections. Marking slot 1 deleted here is
            ' what makes the next quick connect reuse slot 1 instead of overwriting slot 2.
            If Host = "~QUICKCONNECT2" Then
                'make sure that quichconnect1 is del
                SaveSetting("CFTP", "~QUICKCONNECT1", "DELETED", "True")
                'add it to qc and make sure that qc2 is not deleted
                QuickConnectTlbBtn2.PerformClick()
                ' Clicking QuickConnectTlbBtn2 empties all four fields, so focus is returned to
                ' the address box ready for the next entry.
                TxtAddress.Focus()
            ElseIf Host = "~QUICKCONNECT1" Then
                'if added just point it to qc1
                QuickConnectTlbBtn2.PerformClick()
                TxtAddress.Focus()
            End If
        End If

    End Sub
    Private Sub LVScheduler_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LVScheduler.MouseUp
        ' Start, edit and delete need a selected schedule, so they follow the selection count
        ' after each mouse release.
        If LVScheduler.SelectedItems.Count > 0 Then
            MIStart.Enabled = True
            TBBStart.Enabled = True
            MIEdit.Enabled = True
            TBBEdit.Enabled = True
            MIDelete.Enabled = True
            TBBDelete.Enabled = True
        Else
            MIStart.Enabled = False
            TBBStart.Enabled = False
            MIEdit.Enabled = False
            TBBEdit.Enabled = False
            MIDelete.Enabled = False
            TBBDelete.Enabled = False
        End If
    End Sub

    Private Sub CmbLocal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbLocal.GotFocus
        'adds colours to the combobox
        'When it gets focus
        CmbLocal.BackColor = Color.White
        ' The white-on-blue style applies only while the box lacks focus. Focus restores normal
        ' colours.
        CmbLocal.ForeColor = Color.Black
    End Sub

    Private Sub CmbLocal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbLocal.LostFocus
        'and when it looses the focus
        CmbLocal.BackColor = Color.DarkBlue
        CmbLocal.ForeColor = Color.White
    End Sub

    Private Sub CmbRemote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbRemote.GotFocus
        CmbRemote.BackColor = Color.White
        CmbRemote.ForeColor = Color.Black
    End Sub

    Private Sub CmbRemote_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbRemote.LostFocus
        CmbRemote.BackColor = Color.DarkBlue
        CmbRemote.ForeColor = Color.White
    End Sub

    Private Sub LblLocalTop_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblLocalTop.TextChanged
        'adds teh new directory to the combobox
        If Not LblLocalTop.Text = CmbLocal.Text Then
            If Not CmbLocal.Items.IndexOf(LblLocalTop.Text) = -1 Then
                Dim a As Integer
                ' Entries up to index DriveCount are never removed here. If the path is found
                ' after that, everything below it is trimmed. For example, with DriveCount 3,
                ' seven items and the path at index 5, only index 6 is removed. If it is found at
                ' index DriveCount or earlier, everything after DriveCount goes.
                If CmbLocal.Items.IndexOf(LblLocalTop.Text) > DriveCount Then
                    ' Counting down from the end means each RemoveAt leaves the indices still to
                    ' be removed unchanged.
                    For a = CmbLocal.Items.Count - 1 To CmbLocal.Items.IndexOf(LblLocalTop.Text) + 1 Step -1
                        CmbLocal.Items.RemoveAt(a)
                    Next
                Else
                    For a = CmbLocal.Items.Count - 1 To DriveCount + 1 Step -1
                        CmbLocal.Items.RemoveAt(a)
                    Next
                End If
                ' The found entry is selected, as a new one is below.
                CmbLocal.SelectedIndex = CmbLocal.Items.IndexOf(LblLocalTop.Text)
            Else
                ' A path not yet in the list is appended and selected, becoming the deepest entry.
                CmbLocal.Items.Add(LblLocalTop.Text)
                CmbLocal.SelectedIndex = CmbLocal.Items.Count - 1
            End If
        End If
    End Sub

    Private Sub MIImportSch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIImportSch.Click

        'show his choice
        Select Case OpenSchdulesFileDialog.ShowDialog
            'if they pressed ok
            Case Windows.Forms.DialogResult.OK
                Dim ScheduleFile As String
                ScheduleFile = OpenSchdulesFileDialog.FileName
                If LVScheduler.Items.Count > 0 Then
                    ' The default button is No, so pressing Enter keeps the current schedule and
                    ' calls LoadItems with True.
                    If MessageBox.Show("Already Some Schedules are Running" & vbCrLf & "Do You want to replace them?", _
                                       "MELDEMEX", _
                                       MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question, _
                                       MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        'yes, stop current schedule
                        StopSchedule()

                        'load the new items
                        LoadItems(ScheduleFile, False)

                        'start the new schedule
                        InitSchedule()
                    Else
                        'just copy the items to current list view
                        LoadItems(ScheduleFile, True)
                    End If
                Else
                    'copy the new items to current list view
                    LoadItems(ScheduleFile, False)
                End If

                'save all items to file
                SaveToFile(Nothing)

                'wake the schedule, so the imported items run at their time
                WakeUpSchedule()
        End Select

    End Sub

    Private Sub MIExportSch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIExportSch.Click

        'show the dialog
        Select Case SaveScheduleFileDialog.ShowDialog
            'if user pressed ok
            Case Windows.Forms.DialogResult.OK
                'save the items to the file
                ' Export passes the chosen path, while import passes Nothing.
                SaveToFile(SaveScheduleFileDialog.FileName)
        End Select

    End Sub

    Private Sub QuickConnectTlbBtn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickConnectTlbBtn2.Click

        'clears and focuses the quickconnct bar to 'address'
        TxtAddress.Focus()
        TxtAddress.Text = ""
        TxtUsername.Text = ""
        TxtPassword.Text = ""
        TxtPort.Text = ""

    End Sub

    Private Sub TxtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtAddress.KeyPress, TxtUsername.KeyPress, TxtPassword.KeyPress, TxtPort.KeyPress

        Dim Qc As String = ""
        Dim EncryptedPassword As String

        'limit entry in port field to numbers only
        If sender Is TxtPort Then
            ' The port box accepts digits, '.', Enter (13) and Backspace (8). Text that is not
            ' numeric, such as pasted text, is cleared by TxtPort_TextChanged.
            If Not ((Asc(e.KeyChar) >= Asc("0") And _
            Asc(e.KeyChar) <= Asc("9")) Or _
            Asc(e.KeyChar) = 13 Or _
            Asc(e.KeyChar) = 8 Or _
            Asc(e.KeyChar) = Asc(".")) Then
                e.Handled = True
                Exit Sub
            End If
        End If

        'enter key
        If Asc(e.KeyChar) = 13 Then

            'make sure that all feilds have information
            If Not TxtAddress.Text = "" And Not TxtUsername.Text = "" Then
                ' Quick connect alternates between two settings sections. With no value stored,
                ' DELETED reads "False" and slot 2 is used. A slot-2 connection marks slot 1
                ' DELETED, so the next connect uses slot 1. Writing slot 1 sets its DELETED back
                ' to "False", so the connect after that uses slot 2 again.
                Qc = GetSetting("CFTP", "~QUICKCONNECT1", "DELETED", "False")

                If Qc.ToUpper = "TRUE" Then
                    Qc = "~QUICKCONNECT1"
                Else
                    Qc = "~QUICKCONNECT2"
                End If

                'write out information to registry then connect
                'dim a variable as 1, telling backend nothing to wait for
                SaveSetting("CFTP", Qc, "Type", "1")
                SaveSetting("CFTP", Qc, "HOST", TxtAddress.Text)

                ' The default 21 is written back into the box, so the saved PORT and the
                ' server-type test below both see it.
                If TxtPort.Text = "" Then TxtPort.Text = 21

                SaveSetting("CFTP", Qc, "PORT", TxtPort.Text)
                SaveSetting("CFTP", Qc, "USERNAME", TxtUsername.Text)

                ' Only the value returned in EncryptedPassword is stored as PASSWORD, never the typed text.
                Call CFtpLibrary2.Common.CCryptography.Encrypt(TxtPassword.Text, EncryptedPassword)

                SaveSetting("CFTP", Qc, "PASSWORD", EncryptedPassword)

                SaveSetting("CFTP", Qc, "STARTUP", "")

                ' Port 21 gives SERVERTYPE 0. Any other port gives 1.
                If CInt(TxtPort.Text) = 21 Then
                    'set to normal quickconnect
                    SaveSetting("CFTP", Qc, "SERVERTYPE", "0")
                Else
                    'set to normal setting
                    SaveSetting("CFTP", Qc, "SERVERTYPE", "1")
                End If

                SaveSetting("CFTP", Qc, "ENCRYPT", "False")
                SaveSetting("CFTP", Qc, "DECRYPT", "False")
                SaveSetting("CFTP", Qc, "ENCORDECPASS", "")
                ' For slot 1 this flips the selector read above, so the following quick connect
                ' goes back to slot 2.
                SaveSetting("CFTP", Qc, "DELETED", "False")

                'Tell back-END to connect to supplied information
                LvRemote.Connect(Qc)

            ElseIf Asc(e.KeyChar) = 13 Then

                ' Reached on Enter when address or username is blank. Password and port may be
                ' left empty.
                MessageBox.Show("Please enter a full details!", "MELDEMEX", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

    Private Sub TxtAddress_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtAddress.Enter, TxtUsername.Enter, TxtPassword.Enter, TxtPort.Enter

        'simply selects all text in a textbox when clicked on
        If Not sender.Text = "" Then
            sender.SelectAll()
        End If

    End Sub

    Private Sub BtnQC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnQC.Click


        'simulate the enter key to connect with the quickconnect details

        Dim B As New KeyPressEventArgs(Convert.ToChar(13))
        ' A fake Enter press reuses the connect logic. The sender is the button, so the port-key
        ' filter does not apply.
        TxtPort_KeyPress(sender, B)

    End Sub

    Private Sub QuickPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles QuickPanel.MouseDown, Label2.MouseDown, Label3.MouseDown, Label4.MouseDown, Label5.MouseDown, BtnQC.MouseDown


        'button2 is the right button
        If e.Button = MouseButtons.Right Then
            'adds a right click menu to the address/username/password/port/quickconnect bar
            QuickConnectToolBar.Show(sender, New Point(e.X, e.Y))
        End If

    End Sub

    ''' <summary>
    ''' Leaving the list disables the same six commands as an empty selection, even if items are
    ''' still selected.
    ''' </summary>
    Private Sub LVScheduler_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVScheduler.Leave

        'disables icons on main toolbar and the schedule
        'menu item on the main menu.

        MIStart.Enabled = False
        TBBStart.Enabled = False
        MIEdit.Enabled = False
        TBBEdit.Enabled = False
        MIDelete.Enabled = False
        TBBDelete.Enabled = False

    End Sub

    Private Sub TxtPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPort.TextChanged

        'if the entry in txtPort isent numberic then make is empoty.
        'this is to stop users placing characters in it.
        If Not TxtPort.Text = "" Then
            ' Clearing the text raises TextChanged again, but the empty-text check ends that
            ' second pass.
            If Not IsNumeric(TxtPort.Text) Then TxtPort.Text = ""
        End If

    End Sub

    Private Sub FrmScheduler_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'if MELDEMEX is activated and the notify icon is active then
        're-show MELDEMEX to user
        If NIScheduler.Visible Then MIShowMe.PerformClick()

    End Sub

    Private Sub FrmScheduler_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
    End Sub

    Private Sub LogTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogTimer.Tick

        'disable the logtimer
        LogTimer.Enabled = False

        Try
            'a log file is found which MELDEMEX outputs to, lets lets 
            'compare the "modified date" of this file to the current
            'date, if it is over 2 days then ask
            'the user if they want to delete all log files.)
            If File.Exists(Application.StartupPath & "\CSFTPuploads.dat") Then

                ' DateDiff with DateInterval.Day counts midnights crossed, not 24-hour periods. A
                ' last write at 23:59 checked at 00:01 three nights later gives 3 and prompts.
                ' Only the uploads log's age decides; the other files go regardless of their age.
                If DateAndTime.DateDiff(DateInterval.Day, File.GetLastWriteTime(Application.StartupPath & "\CSFTPuploads.dat"), Date.Now) > 2 Then
                    ' Only Yes deletes. No and Cancel both keep every log.
                    If MsgBox("  Do you want to clear logs?." & vbCrLf & vbCrLf & "  It improves the MELDEMEX performance.", MsgBoxStyle.YesNoCancel, "MELDEMEX") = MsgBoxResult.Yes Then
                        'check that file exists first.........................(started to get paranoid)
                        If File.Exists(Application.StartupPath & "\CSFTPuploads.dat") Then File.Delete(Application.StartupPath & "\CSFTPuploads.dat")
                        If File.Exists(Application.StartupPath & "\CSFTPdownloads.dat") Then File.Delete(Application.StartupPath & "\CSFTPdownloads.dat")
                        If File.Exists(Application.StartupPath & "\MELDEMEXDownloads.dat_tmp") Then File.Delete(Application.StartupPath & "\MELDEMEXDownloads.dat_tmp")
                    End If
                End If
            End If
        Catch ex As Exception
            'do nothing
        End Try
        Exit Sub

    End Sub

    Private Sub MIConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIConnect.Click
        Dim Sites As New FrmSites, Site As String = ""
        ' Preselects the site in use; Connect (OK) connects the remote list to the selected site. The
        ' site is read as the dialog closes: Mono's tree drops its selection once the dialog is gone.
        If LvRemote.GetBookMark <> "" Then Sites.SelectNode(LvRemote.GetBookMark)
        AddHandler Sites.Closing, Sub() If Not Sites.TvSites.SelectedNode Is Nothing Then Site = Sites.TvSites.SelectedNode.Text
        If Sites.ShowDialog(Me) = DialogResult.OK AndAlso Site <> "" Then LvRemote.Connect(Site)
    End Sub

    Private Sub MIRemoteCreateDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRemoteCreateDirectory.Click
        CreateDirectory()
    End Sub

    Private Sub MIRemoteRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRemoteRename.Click
        LvRemote.Rename()
    End Sub

    Private Sub BtnRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemote.Click
        LvRemote.ChangeDirectory("..")
    End Sub

    Private Sub CmbRemote_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbRemote.SelectedIndexChanged
        ' AddItemToRemoteCmb sets the text after a listing: m_adding keeps that from listing again.
        If CmbRemote.Text = "" Or m_adding Then Exit Sub
        Dim Dir As String = CmbRemote.Text
        If Not Dir.EndsWith("/") Then Dir &= "/"
        LvRemote.ChangeDirectory(Dir)
    End Sub

    ''' <summary>
    ''' The active pane's header is dark blue, the other one has the control colour: Directory
    ''' Information and Compare Directories read which pane is active from these colours.
    ''' </summary>
    Private Sub PnlLocal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlLocal.Enter, PnlRemote.Enter
        Dim Active As Label = IIf(sender Is PnlLocal, LblLocalTop, LblRemotetop)
        Dim Other As Label = IIf(sender Is PnlLocal, LblRemotetop, LblLocalTop)
        Active.BackColor = Color.DarkBlue
        Active.ForeColor = Color.White
        Other.BackColor = SystemColors.Control
        Other.ForeColor = Color.Black
    End Sub

    Private Sub CmbLocal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbLocal.SelectedIndexChanged
        ' The history entry or drive picked, unless it is the folder already listed.
        Dim Dir As String = CStr(CmbLocal.SelectedItem)
        If Dir = "" Or Dir = CStr(LvLocal.Tag) Then Exit Sub
        CCommonMethods.ListFiles(Dir, LvLocal, Me)
        LblLocalTop.Text = CStr(LvLocal.Tag)
    End Sub

    ''' <summary>
    ''' The Local menu and LvLocal's context menu share the MILocal* items: the menu that opens takes them.
    ''' </summary>
    Private Sub FillLocalMenu(ByVal Target As Menu)
        If Target.MenuItems.Count = 0 Then
            Target.MenuItems.AddRange(New MenuItem() {MILocalUpload, MILocalSep1, MILocalDelete, MILocalCreateDirectory, MILocalRename, MILocalRefresh, MILocalSep2, MIOpenSelected, MIExploreCurDir, MIExploreCurDrv, MILocalSchedule, MILocalCopyPath, MILocalEncrypt, MILocalDecrypt, MILocalsep3, MICopyFile, MIPasteFile})
        End If
        MIPasteFile.Enabled = m_CopiedFilePath <> ""
    End Sub

    Private Sub MILocal_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MILocal.Popup, MILocal.Click, MILocal.Select
        FillLocalMenu(MILocal)
    End Sub

    Private Sub CMLocal_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMLocal.Popup
        FillLocalMenu(CMLocal)
    End Sub

    Private Sub MICopyFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICopyFile.Click
        If LvLocal.SelectedItems.Count = 1 AndAlso LvLocal.SelectedItems(0).ImageIndex > 1 Then m_CopiedFilePath = CStr(LvLocal.SelectedItems(0).Tag)
    End Sub

    ''' <summary>
    ''' Pastes the copied file into the current local folder under its own name.
    ''' </summary>
    Private Sub MIPasteFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIPasteFile.Click
        If m_CopiedFilePath = "" Then Exit Sub
        Try
            File.Copy(m_CopiedFilePath, Path.Combine(CStr(LvLocal.Tag), Path.GetFileName(m_CopiedFilePath)))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "MELDEMEX")
        End Try
        CCommonMethods.ListFiles(CStr(LvLocal.Tag), LvLocal, Me)
    End Sub

    ''' <summary>
    ''' The Local menu holds the items from the start (Mono opens no menu for an item without items), and
    ''' takes them back when LvLocal's context menu closes.
    ''' </summary>
    Private Sub FrmScheduler_FillLocalMenu(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, CMLocal.Collapse
        FillLocalMenu(MILocal)
    End Sub

End Class
