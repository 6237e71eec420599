' A dialog that browses a remote site through the LvRemote list view and shows counts for the
' current selection in two status-bar panels. The user moves between folders with the path combo
' box or the up button. Load runs Init, which wires LvRemote to the image list and panels and then
' connects to m_Site, so m_Site has to be set before the form is shown. When SelectFile is True,
' OK is enabled only while a single .swf file is selected. The OK, Cancel and Closing handlers
' coordinate through DialogResult so that the remote session is disconnected when the dialog ends.
Imports System.IO
Imports System.ComponentModel
Public Class FormScheduler

    ''' <summary>
    ''' Is True while AddItemToRemoteCmb updates the combo box, so CmbRemote_SelectedIndexChanged
    ''' ignores that change and does not navigate a second time.
    ''' </summary>
    Public m_adding As Boolean
    ''' <summary>
    ''' When True, OK starts disabled, is disabled again after every directory change, and only
    ''' LvRemote_MouseUp enables it.
    ''' </summary>
    Public SelectFile As Boolean = False
    Public IconCollection As Collection
    Public m_Site As String


    Private Sub Init()

        FillImageList(ILFiles, 3)
        LvRemote.Initilize(Me, SBPRemoteSelected, SBPRemote, ILFiles)

        LvRemote.MaxAttempts = 3

        Dim i As Integer
        If IconCollection IsNot Nothing Then
            ' Removes items from the last index down to 1 because Collection is 1-based, and each
            ' removal shifts the items after it.
            For i = IconCollection.Count To 1 Step -1
                IconCollection.Remove(i)
            Next
        End If

        ' Connects last, after the list view has been initialized and its retry limit set.
        LvRemote.Connect(m_Site)
    End Sub
    Private Sub FormScheduler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        If SelectFile Then
            BtnOk.Enabled = False
        End If
    End Sub
    Private Sub BtnRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemote.Click
        If SelectFile Then
            BtnOk.Enabled = False
        End If
        ' Goes up one level; OK is disabled first because the current selection no longer applies
        ' after the listing changes.
        LvRemote.ChangeDirectory("..")

    End Sub

    Private Sub CmbRemote_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbRemote.SelectedIndexChanged
        If (CmbRemote.Text = "") Or (m_adding = True) Then Exit Sub

        Dim dir As String = CmbRemote.Text
        ' Adds a trailing slash so a directory path is always passed, for example "pub" becomes
        ' "pub/".
        If Not dir.EndsWith("/") Then dir &= "/"
        If SelectFile Then
            BtnOk.Enabled = False
        End If
        LvRemote.ChangeDirectory(dir)
    End Sub

    ''' <summary>
    ''' Adds the path only if no exact match is already in the list, then shows it as the combo text
    ''' and the top label. Finally clears m_adding even when an error is swallowed.
    ''' </summary>
    Public Sub AddItemToRemoteCmb(ByVal item As Object)
        Try
            m_adding = True
            Dim n As Integer = CmbRemote.FindStringExact(CStr(item))
            If n < 0 Then
                n = CmbRemote.Items.Add(item)
            End If

            CmbRemote.Text = CStr(item)
            LblRemotetop.Text = CStr(item)
        Catch ex As Exception
        Finally
            m_adding = False
        End Try
    End Sub
    Private Sub LvRemote_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvRemote.SelectedIndexChanged
        SetSelectedString(LvRemote, SBPRemoteSelected, SBPRemote)
    End Sub
    Public Sub SetSelectedString(ByVal lv As ListView, ByVal selectedPanel As Windows.Forms.StatusBarPanel, ByVal Totalpanel As Windows.Forms.StatusBarPanel)
        'update the list below
        Dim FolderCount As Long = 0
        Dim FilesCount As Long = 0
        Dim item As ListViewItem
        Dim FilesSize As Double

        ' An image index above 1 marks a file and indices 0 and 1 mark folders. The size is parsed
        ' from the second column, so two files of 100 and 250 give "0 Folder(s) and 2 File(s) with
        ' 350 bytes".
        For Each item In lv.SelectedItems
            If item.ImageIndex > 1 Then
                FilesCount += 1
                FilesSize += CDbl(item.SubItems(1).Text)
            Else
                FolderCount += 1
            End If
        Next item
        selectedPanel.Text = "Selected: " & FolderCount & " Folder(s) and " & FilesCount & " File(s) with " & FilesSize & " bytes"

        ' The two panels swap space: with a selection the total panel collapses to width 0 and the
        ' selected panel stretches, and with no selection the reverse happens.
        If lv.SelectedItems.Count > 0 Then
            Totalpanel.AutoSize = Windows.Forms.StatusBarPanelAutoSize.None
            Totalpanel.Width = 0
            selectedPanel.AutoSize = Windows.Forms.StatusBarPanelAutoSize.Spring
        Else
            selectedPanel.AutoSize = Windows.Forms.StatusBarPanelAutoSize.None
            selectedPanel.Width = 0
            Totalpanel.AutoSize = Windows.Forms.StatusBarPanelAutoSize.Spring
        End If

    End Sub
    Public Sub MoveRemoteSelected(ByVal destpath As String)

        If LvRemote.SelectedItems.Count > 0 Then
            ' Answering No returns without moving anything; a failure in MoveSelected is shown as
            ' a message instead of being thrown.
            If MessageBox.Show("Are you sure you want to move the selected items to " & destpath, "MELDEMEX", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return

            Try
                LvRemote.MoveSelected(destpath)
            Catch exp As Exception
                MsgBox(exp.Message, MsgBoxStyle.Information)
            End Try

        End If

    End Sub
    Private Sub ListViewItemDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LvRemote.DragOver
        Dim mydragdrop As CDragDropData

        Dim destItemList As ListViewItem
        Dim pt As Point

        ' Only drags that carry this named data format are examined. If the pointer is not over an
        ' item, the effect is set to None.
        If e.Data.GetDataPresent("MELDEMEX_Messenger.CDragDropData", False) Then
            mydragdrop = CType(e.Data.GetData("MELDEMEX_Messenger.CDragDropData"), CDragDropData)
            pt = sender.PointToClient(New Point(e.X, e.Y))
            destItemList = sender.GetItemAt(pt.X, pt.Y)
            If destItemList Is Nothing Then e.Effect = DragDropEffects.None
        End If

        ' During a move over an item, the item is focused and its neighbours are scrolled into
        ' view so the list scrolls as the pointer nears an edge; otherwise the focus is cleared.
        If e.Effect = DragDropEffects.Move Then
            If Not destItemList Is Nothing Then
                destItemList.Focused = True
                If destItemList.Index < sender.Items.Count - 1 Then
                    sender.Items(destItemList.Index + 1).EnsureVisible()
                End If


                If destItemList.Index > 0 Then
                    sender.Items(destItemList.Index - 1).EnsureVisible()
                End If
            End If
        Else
            If sender.FocusedItem IsNot Nothing Then
                sender.FocusedItem.Focused = False
            End If
        End If


    End Sub
    ''' <summary>
    ''' Packs the dragged item and the source control's name and offers only Move.
    ''' </summary>
    Private Sub ListViewItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles LvRemote.ItemDrag
        Dim MyDragDrop As CDragDropData = New CDragDropData
        MyDragDrop.Item = CType(e.Item, ListViewItem)
        MyDragDrop.ListviewName = sender.Name
        sender.DoDragDrop(MyDragDrop, DragDropEffects.Move)
    End Sub
    Private Sub ListViewDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LvRemote.DragEnter
        Dim MyDragDrop As CDragDropData

        If e.Data.GetDataPresent("MELDEMEX_Messenger.CDragDropData", False) Then
            MyDragDrop = CType(e.Data.GetData("MELDEMEX_Messenger.CDragDropData"), CDragDropData)
        End If

        Dim destItemList As ListViewItem

        If e.Effect = DragDropEffects.Move Then
            If Not (destItemList Is Nothing) Then
                destItemList.Focused = True
            End If
        End If


    End Sub
    Private Sub ListViewDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LvRemote.DragDrop
        Dim MyDragDrop As CDragDropData
        Dim destItemList As ListViewItem

        Dim pt As Point = sender.PointToClient(New Point(e.X, e.Y))
        destItemList = sender.GetItemAt(pt.X, pt.Y)

        If e.Data.GetDataPresent("MELDEMEX_Messenger.CDragDropData", False) Then
            MyDragDrop = CType(e.Data.GetData("MELDEMEX_Messenger.CDragDropData"), CDragDropData)
        End If

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        'disconnect from the servers

        Try
            ' Asks only while LvRemote is enabled. Yes disconnects and sets No, which Closing
            ' turns into Cancel; answering No sets None so the dialog stays open.
            If LvRemote.Enabled = True Then
                If MessageBox.Show("Are you sure you want to disconnect from server?", "MELDEMEX", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    LvRemote.Disconnect()
                    Me.DialogResult = DialogResult.No
                Else
                    Me.DialogResult = DialogResult.None
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOk.Click
        If BtnOk.Enabled Then
            'set the LblSelectedPath to the selected path
            LvRemote.CopyPath()
            LblSelectedPath.Text = LvRemote.SelectedPath

            'disconnect from the servers
            LvRemote.Disconnect()
        End If
    End Sub

    Private Sub LvRemote_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LvRemote.MouseUp
        If SelectFile Then
            ' Exactly one item must be selected, it must be a file, and its extension must match
            ' ".swf" in any case, so "Intro.SWF" enables OK and a folder disables it.
            If LvRemote.SelectedIndices.Count = 1 AndAlso (LvRemote.SelectedItems(0).ImageIndex > 1 And System.IO.Path.GetExtension(LvRemote.SelectedItems(0).Text).ToLower = ".swf") Then
                BtnOk.Enabled = True
            Else
                BtnOk.Enabled = False
            End If
        End If
    End Sub


    Private Sub FormScheduler_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' No means Cancel has already disconnected, so the result becomes Cancel and the close
        ' proceeds; any other result except OK runs Cancel to prompt for disconnect.
        If Me.DialogResult = DialogResult.No Then Me.DialogResult = DialogResult.Cancel : Exit Sub 'just get out

        If Me.DialogResult <> DialogResult.OK Then
            BtnCancel.PerformClick()
        End If
    End Sub

End Class
