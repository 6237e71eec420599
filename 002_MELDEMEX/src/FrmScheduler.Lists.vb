' Keeps the scheduler form's local, remote, queue, failure and transfer lists in step with the
' disk, the user and the worker threads. A file-system watcher adds, removes, retags and resizes
' rows of the local list, and selection changes recount the status bar panels. The drag handlers
' carry a CDragDropData holding the source list's name, so rows can move within or between the
' local and remote lists and the queue can be reordered. The queue goes to and from
' TransferStatus.dat in the temp folder as pairs of items. Queue changes call WakeUpQueueThread,
' and closing saves state before it stops the queue thread and the workers.
Imports WindowsUtilities
Imports RebarDotNet
Imports System.IO
Imports CFtpClient2
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Partial Public Class FrmScheduler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves three watcher events and branches on ChangeType. Rows are found by
    ''' comparing the full path of each row's Tag with the event path, both lowercased, so a case
    ''' difference still matches.
    ''' </summary>
    Private Sub FSWatch_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSWatch.Deleted, FSWatch.Created, FSWatch.Changed

        ' Any exception is swallowed, so a failed update leaves the list as it was. For example,
        ' FileInfo.Length throws when the file has already gone again.
        Try
            If e.ChangeType = IO.WatcherChangeTypes.Deleted Then
                Dim it As ListViewItem
                For Each it In LvLocal.Items
                    If IO.Path.GetFullPath(it.Tag).ToLower = e.FullPath.ToLower Then
                        it.Remove()
                    End If

                Next
            End If

            If e.ChangeType = IO.WatcherChangeTypes.Created Then
                Dim filePath As String
                Dim info As IO.FileInfo
                Dim dirInfo As IO.DirectoryInfo
                Dim item As ListViewItem
                ' The event args do not say whether a file or a folder appeared, so the path is
                ' tested as a directory.
                If Directory.Exists(e.FullPath) = False Then
                    Dim files As String() = IO.Directory.GetFiles(IO.Path.GetDirectoryName(e.FullPath))

                    For Each filePath In files
                        ' Exit For leaves filePath on the listed entry equal to the event path
                        ' ignoring case. The row's text and Tag then take the listing's spelling.
                        If filePath.ToLower = e.FullPath.ToLower Then Exit For
                    Next
                    info = New System.IO.FileInfo(e.FullPath)
                    item = New ListViewItem(IO.Path.GetFileName(filePath))
                    item.Tag = filePath
                    ' Column 1 holds the size and column 2 the creation time. SetSelectedString
                    ' sums column 1 for file rows.
                    item.SubItems.Add(info.Length)
                    item.SubItems.Add(info.CreationTime)
                    ' Icons below 2 mark folders: SetSelectedString counts ImageIndex > 1 as a
                    ' file, and the drag handlers refuse a drop onto such a row.
                    item.ImageIndex = CCommonMethods.GetIcon(Me.ILImageFiles, e.FullPath)

                Else
                    ' We have a directory
                    Dim files As String() = Directory.GetDirectories(IO.Path.GetDirectoryName(e.FullPath))

                    For Each filePath In files
                        If filePath.ToLower = e.FullPath.ToLower Then Exit For
                    Next
                    item = New ListViewItem(IO.Path.GetFileName(filePath))
                    item.Tag = filePath
                    dirInfo = New IO.DirectoryInfo(e.FullPath)
                    ' Folder rows get size 0 and image 1, so they count as folders and can be drop
                    ' targets in the drag handlers.
                    item.SubItems.Add(0)
                    item.SubItems.Add(dirInfo.CreationTime)
                    item.ImageIndex = 1
                End If
                LvLocal.Items.Add(item)
                ' The new row is scrolled into view and focused so the user sees what appeared.
                item.EnsureVisible()
                item.Focused = True

            End If

            ' Only the size column is refreshed on a change. The creation time and icon keep their
            ' earlier values.
            If e.ChangeType = IO.WatcherChangeTypes.Changed Then
                Dim it As ListViewItem
                Dim info As IO.FileInfo
                For Each it In LvLocal.Items
                    If IO.Path.GetFullPath(it.Tag).ToLower = e.FullPath.ToLower Then
                        info = New System.IO.FileInfo(e.FullPath)

                        ' info.Length is a Long. Assigning it to Text converts it to its decimal
                        ' string.
                        it.SubItems(1).Text = info.Length
                    End If
                Next

            End If

        Catch ex As Exception
            ' Ignore 
        End Try

    End Sub

    ''' <summary>
    ''' Only files are retagged on a rename; a renamed folder's row is left as it was. Unlike the
    ''' other events, this match compares paths with case intact.
    ''' </summary>
    Private Sub FSWatch_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FSWatch.Renamed
        Try

            If Directory.Exists(e.FullPath) = False Then

                Dim it As ListViewItem
                For Each it In LvLocal.Items
                    If IO.Path.GetFullPath(it.Tag) = e.OldFullPath Then
                        ' e.Name is the new name relative to the watched folder. The Tag takes the
                        ' full new path so later events match it.
                        it.Text = e.Name
                        it.Tag = e.FullPath
                        it.ImageIndex = CCommonMethods.GetIcon(Me.ILImageFiles, e.FullPath)

                    End If
                Next
            End If
        Catch
        End Try
    End Sub


    Public Sub SetRefreshText()
        LvRemote.RefreshList()
    End Sub

    Private Sub SBSch_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles SBSch.PanelClick

    End Sub

    ''' <summary>
    ''' The status splitter is pinned at 300 and Splitter1 sits halfway across the rest of the
    ''' width. For a width of 900 that gives (900 - 300) / 2 = 300; for 901 the 300.5 rounds to
    ''' even, 300. When the form is at least as wide as both bands' minimum widths, band 1 shares
    ''' the first row at height 29; otherwise it wraps to a second row and the rebar doubles to 58.
    ''' </summary>
    Private Sub FrmScheduler_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SpltStatus.SplitPosition = 300
        Splitter1.SplitPosition = (Me.Width - 300) / 2
        If Me.Width >= BandWrapper3.MinWidth + BandWrapper4.MinWidth Then
            RebarWrapper1.Bands(1).NewRow = False
            RebarWrapper1.Height = 29
            RebarWrapper1.Refresh()
        Else
            RebarWrapper1.Bands(1).NewRow = True
            RebarWrapper1.Height = 58
            RebarWrapper1.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' Selecting the list first makes it the ActiveControl, so TransferList picks Downloads. The
    ''' menu item's own handler then does the clearing.
    ''' </summary>
    Private Sub TbDownloads_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TbDownloads.ButtonClick
        LVDownloads.Select()

        MIClearList.PerformClick()
    End Sub

    ''' <summary>
    ''' Same path as the downloads button: the selected Uploads list becomes the one TransferList
    ''' returns.
    ''' </summary>
    Private Sub TBUploads_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBUploads.ButtonClick
        LvUploads.Select()

        MIClearList.PerformClick()
    End Sub


    Private Sub MIRemoteSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRemoteSnapshot.Click
        LvRemote.SnapShotSite()
    End Sub

    Private Sub MIRemoteDownloadNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRemoteDownloadNew.Click

        DownloadUsingSnapShot()
    End Sub


    Private Sub ToogleMessageWindow()
        ' Shown, the message pane opens to 75 and its splitter can be dragged. Hidden, it
        ' collapses to MinSize and the splitter is disabled, so the pane cannot be dragged open
        ' while the button reads "Show Messages".
        If TBBToggleMessageWnd.Pushed Then
            SpltSchedular1.SplitPosition = 75
            SpltSchedular1.Enabled = True

            TBBToggleMessageWnd.Text = "Hide Messages"
            RFTSvrMsg.Focus()
        Else
            SpltSchedular1.SplitPosition = SpltSchedular1.MinSize
            SpltSchedular1.Enabled = False
            TBBToggleMessageWnd.Text = "Show Messages"

        End If

    End Sub

    ''' <summary>
    ''' Recurses depth-first through nested bookmark folders. It adds every site as a flat item on
    ''' CMSites, so the folder nesting does not show in the menu. A site or folder list that is
    ''' Nothing is skipped.
    ''' </summary>
    Private Sub CreateSiteMenus(ByVal sites As CBookmarkDirectory)

        If Not sites.sites Is Nothing Then
            Dim site As CBookmarkSite
            For Each site In sites.sites
                Dim mi As New MenuItem(site.name)
                CMSites.MenuItems.Add(mi)
                ' Every item shares sites_Click, which uses the caption as the connection key. Two
                ' sites with the same name are therefore not told apart here.
                AddHandler mi.Click, AddressOf Me.sites_Click
            Next
        End If

        If Not sites.Directories Is Nothing Then
            Dim dir As CBookmarkDirectory
            For Each dir In sites.Directories
                Me.CreateSiteMenus(dir)
            Next
        End If

    End Sub

    Private Sub sites_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MIDisconnect.Enabled = True
        TBBDisconnect.Enabled = True
        ' sender is late-bound, and its Text is the clicked item's site name. Disconnect is
        ' enabled before the connection attempt.
        LvRemote.Connect(sender.Text)
    End Sub

    ''' <summary>
    ''' Adds the value once and shows it in both the combo and the top label. FindStringExact
    ''' matches ignoring case, so an entry differing only in case is reused, not added. m_adding is
    ''' true only for the span of these updates, and the Finally clears it even when a step throws.
    ''' </summary>
    Public Sub AddItemToRemoteCmb(ByVal item As Object)
        Dim i As Integer
        Try
            Me.m_adding = True
            i = Me.CmbRemote.FindStringExact(item)
            If i < 0 Then
                i = Me.CmbRemote.Items.Add(item)
            End If
            CmbRemote.Text = item
            LblRemotetop.Text = item
        Catch ex As Exception
            ' Ignore
        Finally
            Me.m_adding = False
        End Try
    End Sub

    Private Sub MIContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIContents.Click
        Const HelpFileName As String = "ZALVETIA FTP Help.chm"
        Dim helpFile As String
        ' The help file is looked for next to the running assembly. ShellExecute opens it with its
        ' associated viewer, and a missing file only gets a message.
        helpFile = IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), HelpFileName)
        If File.Exists(helpFile) = False Then
            MessageBox.Show("Help file does not exist. Contact Bluefield Labs for the help file.", "ZALVETIA FTP Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ShellExecute(0, "open", helpFile, "", "", 1)
        End If

    End Sub

    Private Sub MISupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MISupport.Click
        ShellExecute(0, "open", "http://www.bluefield-labs.example/support.php", "", "", 1)
    End Sub

    Private Sub MIAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIAbout.Click

        Dim aboutForm As About
        aboutForm = New About()
        ' The About box shows the licensed user name and is modal.
        aboutForm.LblRegis.Text = Lic.UserName
        aboutForm.ShowDialog()
    End Sub

    Private Sub LvLocal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvLocal.SelectedIndexChanged
        SetSelectedString(LvLocal, SBPLocalSelected, SBPLocal)
    End Sub

    Private Sub LvRemote_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvRemote.SelectedIndexChanged
        SetSelectedString(LvRemote, SBPRemoteSelected, SBPRemote)
    End Sub

    ''' <summary>
    ''' Counts the selected rows, treating ImageIndex &gt; 1 as files and summing their column 1
    ''' sizes. For example, a folder plus files of 100 and 250 bytes gives "Selected: 1 Folder(s)
    ''' and 2 File(s) with 350 bytes". One of the two panels springs to fill the bar and the other
    ''' collapses to width 0: the selection panel while anything is selected, the total panel
    ''' otherwise.
    ''' </summary>
    Public Sub SetSelectedString(ByVal lv As ListView, ByVal selectedPanel As StatusBarPanel, ByVal Totalpanel As StatusBarPanel)
        Dim FolderCount, FileCount As Long
        Dim li As ListViewItem
        Dim Selected As ListView.SelectedListViewItemCollection
        Dim Size As Double

        FolderCount = 0
        FileCount = 0
        Selected = lv.SelectedItems
        For Each li In Selected
            If (li.ImageIndex > 1) Then
                FileCount = FileCount + 1
                Size = Size + li.SubItems(1).Text

            Else
                FolderCount = FolderCount + 1
            End If
        Next


        selectedPanel.Text = "Selected: " & FolderCount & " Folder(s) and " & FileCount & " File(s) with " & Size & " bytes"

        If lv.SelectedItems.Count > 0 Then
            Totalpanel.AutoSize = StatusBarPanelAutoSize.None
            Totalpanel.Width = 0
            selectedPanel.AutoSize = StatusBarPanelAutoSize.Spring
        Else
            selectedPanel.AutoSize = StatusBarPanelAutoSize.None
            selectedPanel.Width = 0
            Totalpanel.AutoSize = StatusBarPanelAutoSize.Spring
        End If
    End Sub

    ''' <summary>
    ''' After one confirmation, each selected row is moved by name into destpath, as a file or a
    ''' folder depending on what its Tag path is on disk. The first failure stops the remaining
    ''' moves and shows its message. The list itself is not edited here.
    ''' </summary>
    Private Sub MoveSelected(ByVal destpath As String)
        Dim fullpath As String
        Dim li As ListViewItem
        If LvLocal.SelectedItems.Count > 0 Then
            If MessageBox.Show("Are you sure you want to move the selected items to " & destpath, "ZALVETIA FTP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            Try

                For Each li In LvLocal.SelectedItems
                    If File.Exists(li.Tag) Then
                        File.Move(li.Tag, Path.Combine(destpath, Path.GetFileName(li.Tag)))
                    ElseIf IO.Directory.Exists(li.Tag) Then
                        Directory.Move(CStr(li.Tag), IO.Path.Combine(destpath, IO.Path.GetFileName(li.Tag)))
                    End If


                Next

                Me.m_CopiedFilePath = fullpath
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Nothing)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Asks for the same confirmation, then the remote list does the move. Any exception is shown
    ''' as a message.
    ''' </summary>
    Public Sub MoveRemoteSelected(ByVal destpath As String)

        If LvRemote.SelectedItems.Count > 0 Then
            If MessageBox.Show("Are you sure you want to move the selected items to " & destpath, "ZALVETIA FTP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            Try

                LvRemote.MoveSelected(destpath)


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Nothing)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Only data in the "MELDEMEX.CDragDropData" format is considered. In the source list, a drop
    ''' needs a folder row (image 0 or 1) that is not the dragged row. Between the local and remote
    ''' lists any point is a Move. In the queue, the target row must not be one of the selected
    ''' rows.
    ''' </summary>
    Private Sub ListViewItemDragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LvRemote.DragOver, LvLocal.DragOver, LVQueue.DragOver

        Dim ht As ListViewItem
        Dim dragdata As CDragDropData

        If e.Data.GetDataPresent("MELDEMEX.CDragDropData", False) Then

            dragdata = CType(e.Data.GetData("MELDEMEX.CDragDropData"), CDragDropData)
            ' Check if the list is correct
            Dim pos As Point = sender.PointToClient(New Point(e.X, e.Y))
            ht = sender.GetItemAt(pos.X, pos.Y)
            ' With no row under the pointer the effect starts as None. In the same list it stays
            ' None, but a drop between local and remote still becomes Move below.
            If ht Is Nothing Then
                e.Effect = DragDropEffects.None

            End If

            If ((dragdata.ListviewName = LvLocal.Name Or dragdata.ListviewName = LvRemote.Name) And (sender.Name = LvLocal.Name Or sender.Name = LvRemote.Name)) Then
                ' Same list view 
                If dragdata.ListviewName = sender.Name Then
                    If (Not ht Is Nothing) Then
                        ' The dragged row is recognised by its Tag path, so dropping a row on
                        ' itself is refused.
                        If ht.ImageIndex > 1 Or ht.Tag = dragdata.Item.Tag Then
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        Else
                            e.Effect = DragDropEffects.Move
                        End If

                    End If
                Else
                    e.Effect = DragDropEffects.Move
                End If
            ElseIf dragdata.ListviewName = LVQueue.Name And sender.Name = LVQueue.Name And Not ht Is Nothing Then
                ' do not let them drop a item on its self
                Dim li2 As ListViewItem
                ' Dropping the selected queue rows onto one of themselves is refused.
                For Each li2 In LVQueue.SelectedItems
                    If li2.Index = ht.Index Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                Next
                e.Effect = DragDropEffects.Move
            End If
        End If

        If e.Effect = DragDropEffects.Move Then
            If Not ht Is Nothing Then
                ht.Focused = True
                ' Making both neighbours visible scrolls the list when the pointer nears its top
                ' or bottom edge. The bounds checks skip a missing neighbour at either end.
                If ht.Index < sender.Items.Count - 1 Then sender.Items(ht.Index + 1).EnsureVisible()
                If ht.Index > 0 Then sender.Items(ht.Index - 1).EnsureVisible()
            End If
        Else
            ' The focus highlight is cleared whenever no drop is possible, so no row looks like a
            ' target.
            If Not sender.FocusedItem Is Nothing Then sender.FocusedItem.Focused = False
        End If
    End Sub

    Private Sub ListViewItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles LvRemote.ItemDrag, LvLocal.ItemDrag, LVQueue.ItemDrag
        Dim data As New CDragDropData()
        ' Only the row that started the drag travels, with the list's Name. The drag handlers
        ' compare these names, so the three lists must have distinct names.
        data.Item = CType(e.Item, ListViewItem)
        data.ListviewName = sender.Name
        'Call the DoDragDrop method for a List View Control. 

        sender.DoDragDrop(data, DragDropEffects.Move)

    End Sub

    ''' <summary>
    ''' Applies the same rules as DragOver, with two differences: the queue accepts the drag
    ''' anywhere, and ht is set only inside the same-list branch. A row is focused only in that
    ''' case.
    ''' </summary>
    Private Sub ListViewDragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LvRemote.DragEnter, LvLocal.DragEnter, LVQueue.DragEnter

        Dim ht As ListViewItem

        If e.Data.GetDataPresent("MELDEMEX.CDragDropData", False) Then
            Dim dragdata As CDragDropData

            dragdata = CType(e.Data.GetData("MELDEMEX.CDragDropData"), CDragDropData)

            If ((dragdata.ListviewName = LvLocal.Name Or dragdata.ListviewName = LvRemote.Name) And (sender.Name = LvLocal.Name Or sender.Name = LvRemote.Name)) Then
                ' Same list view 
                If dragdata.ListviewName = sender.Name Then
                    Dim pos As Point = sender.PointToClient(New Point(e.X, e.Y))
                    ht = sender.GetItemAt(pos.X, pos.Y)

                    If ht Is Nothing Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    If ht.ImageIndex > 1 Or ht.Tag = dragdata.Item.Tag Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    Else
                        e.Effect = DragDropEffects.Move
                    End If
                Else
                    e.Effect = DragDropEffects.Move
                End If

            ElseIf (dragdata.ListviewName = LVQueue.Name And sender.Name = LVQueue.Name) Then
                e.Effect = DragDropEffects.Move
            End If

        End If

        If e.Effect = DragDropEffects.Move Then
            If Not ht Is Nothing Then
                ht.Focused = True
            End If
        Else
            If Not sender.FocusedItem Is Nothing Then sender.FocusedItem.Focused = False
        End If

    End Sub

    Private Sub MIRemoteDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRemoteDownload.Click
        Download()
    End Sub

    Private Sub TBQueue_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBQueue.ButtonClick
        ' This temp file is where SaveQueue writes and GetTransferStatus reads. Saving writes it,
        ' copies it to the chosen file and deletes it; loading copies the chosen file over it.
        Dim Status As String = Path.Combine(Path.GetTempPath(), "TransferStatus.dat")
        If e.Button Is TBBIdle Then
            ' ProcessQueue reads TBBIdle.Pushed; releasing the pause hands out rows at once.
            WakeUpQueueThread()
        ElseIf e.Button Is TBBClear Then
            LVQueue.Items.Clear()
        ElseIf e.Button Is TBBSaveQueue Then
            If SaveQueueFileDialog.ShowDialog() = DialogResult.OK Then
                SaveQueue()
                File.Copy(Status, SaveQueueFileDialog.FileName, True)
                File.Delete(Status)
            End If
        ElseIf e.Button Is TBBLoadQueue Then
            Dim Tran As Hashtable = Nothing
            If OpenQueueFileDialog.ShowDialog() = DialogResult.OK Then
                File.Copy(OpenQueueFileDialog.FileName, Status, True)
                If CCommonMethods.GetTransferStatus(Tran) Then
                    ' The layout SaveQueue writes: (dummy, idle flag), then (Tag, row) per row.
                    For K As Integer = 2 To Tran.Count - 1 Step 2
                        Dim Item As ListViewItem = Tran(K + 1)
                        ' The row's Tag is restored from the Text of its key item.
                        Item.Tag = CType(Tran(K), ListViewItem).Text
                        ' Rows FindItem already finds in the queue are not added again.
                        If Not m_LvFindItem.FindItem(Item, LVQueue) Then LVQueue.Items.Add(Item)
                    Next
                End If
                WakeUpQueueThread()
            End If
        End If
        ' Every toolbar button ends by refreshing the status, whichever button it was.
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Writes the queue to TransferStatus.dat in the layout Init restores: (dummy, idle flag), then
    ''' (an item whose Text is the row's Tag, the row) for each row.
    ''' </summary>
    Private Sub SaveQueue()
        File.Delete(Path.Combine(Path.GetTempPath(), "TransferStatus.dat"))
        ' The idle flag is stored as the text of the Boolean in a second item.
        CCommonMethods.SaveTransferStatus(New ListViewItem("-"), New ListViewItem(CStr(TBBIdle.Pushed)))
        For Each Item As ListViewItem In LVQueue.Items
            ' The saved value is a clone, not the row that stays in the list.
            CCommonMethods.SaveTransferStatus(New ListViewItem(CStr(Item.Tag)), Item.Clone())
        Next
    End Sub

    Private Sub TBFailures_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBFailures.ButtonClick
        If e.Button Is TBBResubmit Then
            ' A copy: each Remove shifts the rows of LvFailures.Items, whose loop then passes every other row.
            For Each Item As ListViewItem In New ArrayList(LvFailures.Items)
                ' A ListViewItem belongs to one list at a time, so it must leave LvFailures before
                ' LVQueue.Add accepts it. A row FindItem finds already queued is dropped from
                ' failures without being added.
                Item.Remove()
                If Not m_LvFindItem.FindItem(Item, LVQueue) Then LVQueue.Items.Add(Item)
            Next
            WakeUpQueueThread()
        ElseIf e.Button Is TBBClear1 Then
            LvFailures.Items.Clear()
        End If
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Every worker gets the new maximum; FtpMaxAttempts.dat keeps it (one byte) for Init.
    ''' </summary>
    Private Sub UPAttempts_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UPAttempts.ValueChanged
        ' Before the workers exist there is nothing to update. The loop expects m_MaxThreads
        ' entries in m_FtpThreads.
        If m_FtpThreads Is Nothing Then Exit Sub
        For i As Integer = 0 To m_MaxThreads - 1
            m_FtpThreads(i).MaxAttempts = CInt(UPAttempts.Value)
        Next
        ' Before InitSchedule, Init itself is reading the value from this file.
        If m_QueueThread Is Nothing Then Exit Sub
        ' The value is written as a single byte; for example 5 is stored as {5}.
        File.WriteAllBytes(Path.Combine(Path.GetTempPath, "FtpMaxAttempts.dat"), New Byte() {CByte(UPAttempts.Value)})
    End Sub

    ''' <summary>
    ''' The Downloads or Uploads list the context menu or the tab's Clear button acts on.
    ''' </summary>
    Private Function TransferList() As ListView
        ' Focus or ActiveControl decides first, then the control the context menu opened on.
        ' Downloads is the fallback.
        If LvUploads.Focused Or ActiveControl Is LvUploads Then Return LvUploads
        If LVDownloads.Focused Or ActiveControl Is LVDownloads Then Return LVDownloads
        If CMTransfer.SourceControl Is LvUploads Then Return LvUploads
        Return LVDownloads
    End Function

    ''' <summary>
    ''' The local file of the selected row: a download's Tag holds the file it wrote, an upload's column 1.
    ''' </summary>
    Private Function TransferFile() As String
        Dim Lv As ListView = TransferList()
        ' Returns "" when nothing is selected. Only the first selected row is used.
        If Lv.SelectedItems.Count = 0 Then Return ""
        If Lv Is LVDownloads Then Return CStr(Lv.SelectedItems(0).Tag)
        Return Lv.SelectedItems(0).SubItems(1).Text
    End Function

    Private Sub CMTransfer_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMTransfer.Popup
        ' Selecting the source list first makes TransferList and TransferFile resolve to it. Open,
        ' Location and Explore are enabled only if that row's file exists.
        CType(CMTransfer.SourceControl, ListView).Select()
        Dim Found As Boolean = File.Exists(TransferFile())
        MIOpen.Enabled = Found
        MILocation.Enabled = Found
        MIExplore.Enabled = Found
        MIClearList.Enabled = TransferList().Items.Count > 0
    End Sub

    Private Sub MIOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIOpen.Click
        If TransferFile() <> "" Then ShellExecute(0, "Open", TransferFile(), "", "", 1)
    End Sub

    ''' <summary>
    ''' Shows the row's folder in the local pane with its file selected.
    ''' </summary>
    Private Sub MILocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MILocation.Click
        Dim FileName As String = TransferFile()
        If Not File.Exists(FileName) Then Exit Sub
        ' ListFiles fills LvLocal with the file's folder, and LvLocal.Tag, shown in the label, is
        ' the current folder.
        CCommonMethods.ListFiles(Path.GetDirectoryName(FileName), LvLocal, Me)
        LblLocalTop.Text = CStr(LvLocal.Tag)
        For Each Item As ListViewItem In LvLocal.Items
            ' Full paths are compared exactly. Only the matching row is selected, and every other
            ' row is deselected.
            Item.Selected = (Path.GetFullPath(CStr(Item.Tag)) = Path.GetFullPath(FileName))
            If Item.Selected Then Item.EnsureVisible()
        Next
        LvLocal.Focus()
    End Sub

    Private Sub MIExplore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIExplore.Click
        If TransferFile() <> "" Then ShellExecute(0, "Explore", Path.GetDirectoryName(TransferFile()), "", "", 1)
    End Sub

    Private Sub MIClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIClearList.Click
        TransferList().Items.Clear()
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Writes what Init reads back (the pending queue, the local folder) and stops the threads.
    ''' </summary>
    Private Sub FrmScheduler_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Without workers there is nothing to save or stop, and the form closes as it is.
        If m_FtpThreads Is Nothing Then Exit Sub
        Try
            ' The queue is written only when it has rows. Saving or writing the folder logs any
            ' failure, and closing goes on.
            If LVQueue.Items.Count > 0 Then SaveQueue()
            ' The current local folder is written as ASCII bytes to FCPrevDir.dat, and only if
            ' that folder still exists.
            If Directory.Exists(CStr(LvLocal.Tag)) Then File.WriteAllBytes(Path.Combine(Path.GetTempPath(), "FCPrevDir.dat"), System.Text.Encoding.ASCII.GetBytes(CStr(LvLocal.Tag)))
        Catch ex As Exception
            CFtpLibrary2.Common.CFtpLog.LogMessage(ex.Message, "FrmScheduler_Closing")
        End Try
        ' The queue thread is stopped before the workers are cancelled, so no new rows are handed
        ' to them.
        If Not m_QueueThread Is Nothing Then m_QueueThread.Abort()
        For i As Integer = 0 To m_MaxThreads - 1
            ' Idle workers are stopped too: left counting down, they would go on updating this closed
            ' window's panels, and under Mono that paint error runs Application.Exit, which closes any
            ' other open FrmScheduler and so stops its queue.
            m_FtpThreads(i).CancelTransfer(False)
        Next
        ' Finally the remote list's own work is aborted.
        LvRemote.Abort()
    End Sub

End Class
