''' <summary>
''' A modal Windows Forms dialog for editing one transfer task: its action, site, schedule, local
''' file or folder, and a list of remote path rows. Each row is built from a CRemotePath.
''' GetValueToDialog loads it into a FrmRemotePath dialog, and GetValueFromDialog reads the user's
''' edits back. The row then exists only as list view text, which EditTask parses back and
''' CheckForDuplicates compares against, so the three formatting and parsing routines must agree.
''' CMBAction index 3 disables most of the form, and LstCount locks the action while any row exists.
''' BtnOk runs ValidateForm, which rewrites the local path and may create a folder; on an error the
''' dialog stays open.
''' </summary>
Public Class FrmTaskSettings
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Created once with this form, so values set in the advanced dialog stay on this instance
    ''' across repeated ShowDialog calls; BtnAdvanced_Click refreshes only its start date each time.
    ''' </summary>
    Public AdvancedSettings As New FrmAdvanced()
    Public Remotesettings As New FrmRemotePath()
    Public MonthsSettings As New FrmMonths()
    Public CRemotePath As New CRemotePath()
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        CMBSchedule.SelectedIndex = 0
        ' Setting SelectedIndex from its initial -1 raises SelectedIndexChanged. The schedule
        ' handler above therefore hides all three schedule group boxes and disables BtnAdvanced,
        ' and this line enables the local path controls for action 0.
        CMBAction.SelectedIndex = 0
        CMBWeek.SelectedIndex = 0
        CMBWeekNumber.SelectedIndex = 0
    End Sub

#End Region
    ''' <summary>
    ''' Set by any mouse press on Lstremotes and not cleared in this class. A double-click edits a
    ''' row only after at least one press has been seen.
    ''' </summary>
    Private m_MouseDown As Boolean
    Public lst As ListViewItem

    ''' <summary>
    ''' Index 0 shows no schedule group and leaves BtnAdvanced off. Indices 1, 2 and 3 show the
    ''' daily, weekly and monthly group respectively.
    ''' </summary>
    Private Sub CMBSchedule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMBSchedule.SelectedIndexChanged
        BtnAdvanced.Enabled = (CMBSchedule.SelectedIndex > 0)
        gbDaily.Visible = CMBSchedule.SelectedIndex = 1
        GBWeekly.Visible = CMBSchedule.SelectedIndex = 2
        GBMonthly.Visible = CMBSchedule.SelectedIndex = 3
    End Sub

    Private Sub BtnSites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSites.Click
        Dim objFrmSites As New FrmSites

        ' Preselects the current site in the tree so the dialog opens on it.
        If TxtSite.Text <> "" Then
            objFrmSites.SelectNode(TxtSite.Text)
        End If

        ' The site is read as the dialog closes: Mono's tree drops its selection once the dialog is gone.
        Dim Site As String = ""
        AddHandler objFrmSites.Closing, Sub() If Not objFrmSites.TvSites.SelectedNode Is Nothing Then Site = objFrmSites.TvSites.SelectedNode.Text
        ' A cancelled dialog leaves TxtSite as it was, even if the handler above captured a
        ' selection.
        If objFrmSites.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        TxtSite.Text = Site
    End Sub

    Private Sub BtnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdvanced.Click
        ' The advanced dialog receives the current start time each time it opens, so it reflects
        ' later edits to DTPStartAt.
        AdvancedSettings.m_StartDate = DTPStartAt.Value
        AdvancedSettings.ShowDialog()
    End Sub

    Private Sub BtnSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectMonths.Click
        MonthsSettings.ShowDialog()
    End Sub

    Private Sub CMBAction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMBAction.SelectedIndexChanged
        ' For actions 0, 1 and 2 the local path is forced to be a folder, and CBIsLocalFolder is
        ' enabled only for action 2. Download tasks therefore always target a folder, while an
        ' upload may name a file or a folder. Changing Checked here also runs
        ' CBIsLocalFolder_CheckedChanged, which adds or strips the trailing backslash.
        If CMBAction.SelectedIndex <> 3 Then
            TxtLocal.Enabled = True
            btnlocalbrowse.Enabled = True
            CBIsLocalFolder.Checked = (CMBAction.SelectedIndex = 0 Or CMBAction.SelectedIndex = 2 Or CMBAction.SelectedIndex = 1)
            CBIsLocalFolder.Enabled = CMBAction.SelectedIndex <> 0 And CMBAction.SelectedIndex <> 1
            BtnAdd.Enabled = True
            Lstremotes.Enabled = True
        Else
            BtnAdd.Enabled = False
            BtnDelete.Enabled = False
            Lstremotes.Enabled = False
            CBIsLocalFolder.Enabled = False
            TxtLocal.Enabled = False
            btnlocalbrowse.Enabled = False
        End If
        GBSite.Enabled = (CMBAction.SelectedIndex <> 3)
        CMBSchedule.Enabled = (CMBAction.SelectedIndex <> 3)

        ' BtnAdvanced needs both a usable action and a real schedule, matching the rule in
        ' CMBSchedule_SelectedIndexChanged.
        BtnAdvanced.Enabled = (CMBAction.SelectedIndex <> 3) And (CMBSchedule.SelectedIndex > 0)
        gbDaily.Enabled = CMBAction.SelectedIndex <> 3
        GBWeekly.Enabled = CMBAction.SelectedIndex <> 3
        GBMonthly.Enabled = CMBAction.SelectedIndex <> 3
        DTPStartAt.Enabled = CMBAction.SelectedIndex <> 3
        DTPStartDate.Enabled = CMBAction.SelectedIndex <> 3
        CBDelete.Enabled = CMBAction.SelectedIndex <> 3
    End Sub

    ''' <summary>
    ''' Any validation exception becomes an information box. Setting DialogResult to None stops this
    ''' click from closing the modal form, so the user can correct the field that was focused.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Try
            ValidateForm()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
            Me.DialogResult = Windows.Forms.DialogResult.None
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is checked for action 3. For every other action this routine has side effects before
    ''' it returns: TxtLocal is made absolute, may gain a trailing backslash, and a missing folder
    ''' is created on disk.
    ''' </summary>
    Private Sub ValidateForm()
        If CMBAction.SelectedIndex <> 3 Then

            If TxtSite.Text.Length = 0 Then
                Throw New Exception("Site cannot be null")
            End If

            ' Tab index 2 holds the remote list, so the user lands on the tab where BtnAdd is.
            If Lstremotes.Items.Count = 0 Then
                TCTaskSettings.SelectedIndex = 2
                BtnAdd.Focus()
                Throw New Exception("No schedules is added")
            End If
            If TxtLocal.Text.Trim = "" Then
                TCTaskSettings.SelectedIndex = 2
                TxtLocal.Focus()
                Throw New Exception("Local file or folder cannot be null")
            End If

            ' GetFullPath resolves a relative entry against the process's current directory, for
            ' example "in" becomes a full path ending in "\in". An invalid path throws here and
            ' reaches the message box in BtnOk_Click.
            TxtLocal.Text = System.IO.Path.GetFullPath(TxtLocal.Text)

            ' A path that exists as neither a folder nor a file is created as a folder, so the
            ' folder check below then passes. The file of an upload must exist already.
            If Not System.IO.Directory.Exists(TxtLocal.Text) AndAlso Not System.IO.File.Exists(TxtLocal.Text) Then
                If CMBAction.SelectedIndex = 2 AndAlso Not CBIsLocalFolder.Checked AndAlso Not TxtLocal.Text.EndsWith("\") Then Throw New Exception("Local file does not exist.")
                System.IO.Directory.CreateDirectory(TxtLocal.Text)
            End If

            Select Case CMBAction.SelectedIndex
                Case 0, 1 ' Download, Download New
                    ' A download folder must end in a backslash. For example, "C:\in" is stored as
                    ' "C:\in\".
                    If CBIsLocalFolder.Checked Then
                        If Not System.IO.Directory.Exists(TxtLocal.Text) Then
                            Throw New Exception("Local directory does not exists.")
                        End If

                        If Not TxtLocal.Text.EndsWith("\") Then
                            TxtLocal.Text &= "\"
                        End If
                        CBIsLocalFolder.Checked = True

                    End If

                Case 2 ' Upload
                    ' An upload path typed with a trailing backslash is treated as a folder even
                    ' if the box was unchecked. For example, "C:\out\" ticks CBIsLocalFolder. The
                    ' text already ends in "\", so the CheckedChanged handler leaves it as it is.
                    If Not CBIsLocalFolder.Checked Then
                        CBIsLocalFolder.Checked = TxtLocal.Text.EndsWith("\")
                    End If
            End Select
        End If
    End Sub

    Private Sub CBIsLocalFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBIsLocalFolder.CheckedChanged
        ' An empty path is left untouched so that ticking the box never produces a lone "\".
        If TxtLocal.Text.Trim.Length = 0 Then Exit Sub
        If CBIsLocalFolder.Checked Then
            If Not TxtLocal.Text.EndsWith("\") Then TxtLocal.Text &= "\"
        Else
            ' TrimEnd removes every trailing backslash, so "C:\in\\" becomes "C:\in".
            TxtLocal.Text = TxtLocal.Text.TrimEnd("\"c)
        End If
    End Sub

    Private Sub RBTM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Copies the file chosen in OpenFileDialog1 into TxtTMLogPath; a cancelled dialog changes
    ''' nothing.
    ''' </summary>
    Private Sub BtnSelectTMLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            TxtTMLogPath.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub TxtRemote_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = "\" Then e.Handled = True
    End Sub

    Private Sub TxtLocal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtLocal.KeyPress
        ' Typed forward slashes are rejected so the local path stays in the backslash form that
        ' the trailing-separator checks test for.
        If e.KeyChar = "/" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Fired when CMBAction sets GBSite.Enabled. The child controls follow the group, and
    ''' cmbComments gets the form's background so it looks inactive when disabled.
    ''' </summary>
    Private Sub GBSite_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GBSite.EnabledChanged
        TxtSite.Enabled = GBSite.Enabled
        BtnSites.Enabled = GBSite.Enabled
        cmbComments.Enabled = GBSite.Enabled
        If cmbComments.Enabled Then
            cmbComments.BackColor = SystemColors.Window
        Else
            cmbComments.BackColor = Me.BackColor
        End If
    End Sub

    Private Sub btnlocalbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnlocalbrowse.Click
        ' The checkbox chooses between a folder picker and a file picker. A chosen folder is
        ' copied as returned; ValidateForm adds the trailing backslash for downloads.
        If CBIsLocalFolder.Checked Then
            FolderBrowserDialog1.Description = "Select the local folder."
            FolderBrowserDialog1.SelectedPath = TxtLocal.Text
            If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
                TxtLocal.Text = FolderBrowserDialog1.SelectedPath
            End If
        Else
            If OpenFileDialog2.ShowDialog() = DialogResult.OK Then
                TxtLocal.Text = OpenFileDialog2.FileName
            End If
        End If
    End Sub

    Private Sub FrmTaskSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The TM log path is loaded from CLogSettings each time the form loads, replacing whatever
        ' the text box held.
        TxtTMLogPath.Text = CLogSettings.GetLog_TMUpload()
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If Lstremotes.SelectedIndices.Count = 0 Then
            MsgBox("No Items Selected")
            Exit Sub
        End If

        ' Reuses the list's Delete-key handler so that button and keyboard deletion share one
        ' path, including the LstCount update.
        Lstremotes_KeyUp(sender, New KeyEventArgs(Keys.Delete))
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Try
            AddNewTask()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
            ' Keeps the form open when adding a row fails, as BtnOk_Click does for validation
            ' errors.
            Me.DialogResult = Windows.Forms.DialogResult.None
        End Try
    End Sub

    Private Sub AddNewTask()
        ' A fresh CRemotePath supplies the default values the dialog shows for a new row.
        Dim Remotepath As New CRemotePath
        Dim Dlg As New FrmRemotePath
        With Dlg
            .Text &= " [New Task]"
        End With
        ' True means no site was chosen and the user agreed to pick one. The add is abandoned, and
        ' the task tab and site button get the focus.
        If GetValueToDialog(Remotepath, Dlg) Then
            TCTaskSettings.SelectedTab = TPTask
            BtnSites.Focus()
            Exit Sub
        Else
            Dlg.M_Site = TxtSite.Text
        End If
        If Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        GetValueFromDialog(Remotepath, Dlg)
        ' The duplicate check runs after the dialog closes. A duplicate throws to BtnAdd_Click,
        ' and the user's entries are discarded without adding a row.
        If Not CheckForDuplicates(Remotepath) Then Throw New Exception("No Duplicate Items is Allowed")
        AddItemToListview(Remotepath)
        LstCount()
    End Sub

    ''' <summary>
    ''' While any remote row exists the action cannot change. GetValueToDialog and
    ''' GetValueFromDialog shape each row by the action, for example by zeroing Time for actions 0
    ''' and 2.
    ''' </summary>
    Public Sub LstCount()
        If Lstremotes.Items.Count > 0 Then
            CMBAction.Enabled = False
            BtnDelete.Enabled = True
        ElseIf Lstremotes.Items.Count = 0 Then
            CMBAction.Enabled = True
            BtnDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns False when obj duplicates a row, True otherwise. Rows are compared only through
    ''' their visible text, so the formatting here must stay in step with AddItemToListview and
    ''' UpdateListItem. RowIndex is the row being edited, which is skipped so a row is never compared with
    ''' itself. The remote path match is case-sensitive.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal obj As CRemotePath, Optional ByVal RowIndex As Integer = -1) As Boolean
        Dim loopvar As Integer = 0
        Dim StrUnit As String
        For loopvar = 0 To Lstremotes.Items.Count - 1
            If RowIndex <> loopvar Then
                If obj.RemoteProperties.Remotepath = Lstremotes.Items(loopvar).SubItems(0).Text Then
                    ' A row with a delay is matched only when its column 1 text equals this
                    ' object's time and unit text. For example, Time 15 with Timeunit 0 compares
                    ' as "15 Minutes".
                    If obj.RemoteProperties.Filecreatedtime Then
                        If obj.RemoteProperties.Timeunit = 0 Then
                            StrUnit = " Minutes"
                        ElseIf obj.RemoteProperties.Timeunit = 1 Then
                            StrUnit = " Hours"
                        End If
                        If (obj.RemoteProperties.Time.ToString & StrUnit).Equals(Lstremotes.Items(loopvar).SubItems(1).Text) Then
                            If obj.RemoteProperties.choose = 0 Then
                                If Trim(Lstremotes.Items(loopvar).SubItems(2).Text) = "" Then
                                    Return False
                                End If
                            ElseIf obj.RemoteProperties.choose = 1 Then
                                If Trim(Lstremotes.Items(loopvar).SubItems(2).Text).Length > 0 Then
                                    ' Column 2 holds the level as text for choose 1, so "3"
                                    ' converts to 3 and matches levelofrootfolder 3.
                                    If obj.RemoteProperties.levelofrootfolder = CDbl(Lstremotes.Items(loopvar).SubItems(2).Text) Then
                                        Return False
                                    End If
                                Else
                                    ' Val of blank text yields 0, so level 0 matches a row whose
                                    ' column 2 is empty.
                                    If obj.RemoteProperties.levelofrootfolder = Val(Lstremotes.Items(loopvar).SubItems(2).Text) Then
                                        Return False
                                    End If
                                End If
                            ElseIf obj.RemoteProperties.choose = 2 Then
                                If obj.RemoteProperties.foldername.ToLower = Lstremotes.Items(loopvar).SubItems(2).Text.ToLower Then
                                    Return False
                                End If
                            End If
                        End If
                    Else
                        ' Without a delay, only rows whose delay column is blank are compared
                        ' further.
                        If Trim(Lstremotes.Items(loopvar).SubItems(1).Text) = "" Then


                            If obj.RemoteProperties.choose = 0 Then
                                If Trim(Lstremotes.Items(loopvar).SubItems(2).Text) = "" Then
                                    Return False
                                End If
                            ElseIf obj.RemoteProperties.choose = 1 Then
                                If Trim(Lstremotes.Items(loopvar).SubItems(2).Text).Length > 0 Then
                                    If obj.RemoteProperties.levelofrootfolder = CDbl(Lstremotes.Items(loopvar).SubItems(2).Text) Then
                                        Return False
                                    End If
                                Else
                                    If obj.RemoteProperties.levelofrootfolder = Val(Lstremotes.Items(loopvar).SubItems(2).Text) Then
                                        Return False
                                    End If
                                End If
                            ElseIf obj.RemoteProperties.choose = 2 Then
                                If obj.RemoteProperties.foldername.ToLower = Lstremotes.Items(loopvar).SubItems(2).Text.ToLower Then
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds the row columns in a fixed order that EditTask and UpdateListItem rely on. The
    ''' columns are: 0 remote path; 1 delay as "N Minutes" or "N Hours", or blank; 2 blank, level
    ''' number or folder name for choose 0, 1 or 2; 3 local time; 4 server time; 5 interval in
    ''' minutes.
    ''' </summary>
    Public Sub AddItemToListview(ByRef Obj As CRemotePath)
        Dim lst As New ListViewItem(Obj.RemoteProperties.Remotepath)
        Dim StrUnit As String
        If Obj.RemoteProperties.Filecreatedtime Then
            If Obj.RemoteProperties.Timeunit = 0 Then
                StrUnit = " Minutes"
            ElseIf Obj.RemoteProperties.Timeunit = 1 Then
                StrUnit = " Hours"
            End If
            lst.SubItems.Add(Obj.RemoteProperties.Time.ToString & StrUnit)

        Else
            lst.SubItems.Add("")
        End If
        If Obj.RemoteProperties.choose = 0 Then
            lst.SubItems.Add("")
        ElseIf Obj.RemoteProperties.choose = 1 Then
            lst.SubItems.Add(Obj.RemoteProperties.levelofrootfolder.ToString)
        ElseIf Obj.RemoteProperties.choose = 2 Then
            lst.SubItems.Add(Obj.RemoteProperties.foldername)
        End If
        ' Dates are written with the current culture's ToString, and EditTask converts them back
        ' with CType under the same culture.
        lst.SubItems.Add(Obj.RemoteProperties.LocalTime.ToString)
        lst.SubItems.Add(Obj.RemoteProperties.ServerTime.ToString)
        lst.SubItems.Add(Obj.RemoteProperties.Interval.ToString)
        Lstremotes.Items.Add(lst)
    End Sub

    ''' <summary>
    ''' Returns True only when no site is set and the user answers Yes. Every other path reaches End
    ''' Function and returns the Boolean default False, and on the True path TxtComment is left
    ''' unfilled.
    ''' </summary>
    Public Function GetValueToDialog(ByRef Obj As CRemotePath, ByRef Dlg As FrmRemotePath) As Boolean
        With Obj
            Dlg.TxtRemote.Text = .RemoteProperties.Remotepath
            Dlg.CBIsRemoteFolder.Checked = .RemoteProperties.Remoteisfolder

            ' IMPORTANS -----
            If CMBAction.SelectedIndex = 1 Or CMBAction.SelectedIndex = 2 Then
                Dlg.CBIsRemoteFolder.Enabled = False
            End If
            If CMBAction.SelectedIndex = 0 Or CMBAction.SelectedIndex = 2 Then
                Dlg.ChkDelay.Enabled = False
            End If
            If CMBAction.SelectedIndex = 2 Then
                Dlg.GroupBox3.Enabled = False
            End If

            ' The action index is handed to the dialog as text through implicit conversion.
            Dlg.ActionType.Text = CMBAction.SelectedIndex
            ' This assignment decides the final state of CBIsRemoteFolder.Enabled: the box is
            ' disabled for actions 1 and 2, which overrides the earlier conditional.
            Dlg.CBIsRemoteFolder.Enabled = Not (CMBAction.SelectedIndex = 1 Or CMBAction.SelectedIndex = 2)
            Dlg.ChkDelay.Checked = .RemoteProperties.Filecreatedtime
            Dlg.LocalDateTime.Value = .RemoteProperties.LocalTime
            Dlg.ServerDateTime.Value = .RemoteProperties.ServerTime
            Dlg.TimeCount.Value = .RemoteProperties.Time
            Dlg.Grpdelay.Enabled = .RemoteProperties.Filecreatedtime
            Dlg.Cmbunits.SelectedIndex = .RemoteProperties.Timeunit
            Dlg.CmbChoose.SelectedIndex = .RemoteProperties.choose
            Dlg.Cmblevel.Value = .RemoteProperties.levelofrootfolder
            ' The choose mode decides which input the dialog shows. Mode 1 shows the level
            ' spinner; modes 0 and 2 show the text box, which mode 0 also disables.
            If .RemoteProperties.choose = 0 Then
                Dlg.TxtComment.Enabled = False
                Dlg.Cmblevel.Visible = False
                Dlg.TxtComment.Visible = True
            ElseIf .RemoteProperties.choose = 1 Then
                Dlg.Cmblevel.Visible = True
                Dlg.TxtComment.Visible = False
            ElseIf .RemoteProperties.choose = 2 Then
                Dlg.Cmblevel.Visible = False
                Dlg.TxtComment.Visible = True
            End If
            If Trim(TxtSite.Text) = "" Then
                If MessageBox.Show("No Site is Selected" & vbNewLine & vbNewLine & "Do You Want to Select ?", "MELDEMEX", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    Return True
                End If
            End If
            Dlg.TxtComment.Text = .RemoteProperties.foldername
        End With
    End Function

    ''' <summary>
    ''' Copies the dialog back into Obj and derives Interval. With a delay, Interval is the
    ''' server-to-local gap in minutes plus the delay converted to minutes.
    ''' </summary>
    Public Sub GetValueFromDialog(ByRef Obj As CRemotePath, ByRef Dlg As FrmRemotePath)
        With Obj
            .RemoteProperties.Remotepath = Dlg.TxtRemote.Text
            .RemoteProperties.Remoteisfolder = Dlg.CBIsRemoteFolder.Checked
            .RemoteProperties.Filecreatedtime = Dlg.ChkDelay.Checked
            .RemoteProperties.Time = Dlg.TimeCount.Value
            .RemoteProperties.LocalTime = Dlg.LocalDateTime.Value
            .RemoteProperties.ServerTime = Dlg.ServerDateTime.Value
            .RemoteProperties.Timeunit = Dlg.Cmbunits.SelectedIndex
            If .RemoteProperties.Filecreatedtime = False Then
                .RemoteProperties.Interval = 0
            Else
                ' Worked example: ServerTime 10:00 and LocalTime 11:30 give 90. Time 2 with
                ' Timeunit 1 (hours) adds 120, so Interval is 210.
                .RemoteProperties.Interval = DateDiff(DateInterval.Minute, .RemoteProperties.ServerTime, .RemoteProperties.LocalTime)
                .RemoteProperties.Interval += .RemoteProperties.Time * IIf(.RemoteProperties.Timeunit = 0, 1, 60)
            End If
            .RemoteProperties.choose = Dlg.CmbChoose.SelectedIndex
            .RemoteProperties.levelofrootfolder = Dlg.Cmblevel.Value
            .RemoteProperties.foldername = Dlg.TxtComment.Text
            ' foldername is kept only for choose 2, so column 2 and the duplicate check see a name
            ' only in that mode.
            If .RemoteProperties.choose <> 2 Then .RemoteProperties.foldername = ""
            ' Time is zeroed for actions 0 and 2 only after Interval has already used it.
            If CMBAction.SelectedIndex = 0 Or CMBAction.SelectedIndex = 2 Then
                .RemoteProperties.Time = 0
            End If
        End With
    End Sub

    Private Sub Lstremotes_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lstremotes.MouseDown
        m_MouseDown = True
    End Sub

    Private Sub Lstremotes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lstremotes.DoubleClick
        ' Edits only a single selected row, and only once a mouse press on the list has been
        ' recorded.
        If Lstremotes.SelectedItems.Count = 1 And m_MouseDown Then
            EditTask(Lstremotes.SelectedItems(0).Index)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a CRemotePath from the row's text, runs the same dialog as AddNewTask, and writes
    ''' the result back into the same row.
    ''' </summary>
    Private Sub EditTask(ByVal RowIndex As Integer)
        Dim Remotepath As New CRemotePath
        Dim listviewitem As ListViewItem = Lstremotes.Items(RowIndex)
        With Remotepath
            .RemoteProperties.Remotepath = listviewitem.SubItems(0).Text
            ' A path without a trailing "/" is marked as a file. A path ending in "/" keeps
            ' whatever Remoteisfolder the new CRemotePath starts with.
            If Not listviewitem.SubItems(0).Text.EndsWith("/") Then  '--- Because it is file ---
                .RemoteProperties.Remoteisfolder = False
            End If
            If Trim(listviewitem.SubItems(1).Text).Length > 0 Then
                .RemoteProperties.Filecreatedtime = True
                ' Splits the delay text at its first space. For example, "15 Minutes" gives Time
                ' 15 and Timeunit 0, and "2 Hours" gives Time 2 and Timeunit 1.
                .RemoteProperties.Time = CInt(Trim(listviewitem.SubItems(1).Text.Substring(0, listviewitem.SubItems(1).Text.IndexOf(" "))))
                If Trim(listviewitem.SubItems(1).Text.Substring(listviewitem.SubItems(1).Text.IndexOf(" ") + 1)) = "Minutes" Then
                    .RemoteProperties.Timeunit = 0
                ElseIf Trim(listviewitem.SubItems(1).Text.Substring(listviewitem.SubItems(1).Text.IndexOf(" ") + 1)) = "Hours" Then
                    .RemoteProperties.Timeunit = 1
                End If
            Else
                ' Rows without a delay open the dialog at 1 minute, the smallest delay shown.
                .RemoteProperties.Filecreatedtime = False
                .RemoteProperties.Time = 1
                .RemoteProperties.Timeunit = 0
            End If
            If listviewitem.SubItems(2).Text = "" Then
                .RemoteProperties.choose = 0
                .RemoteProperties.foldername = ""
                .RemoteProperties.levelofrootfolder = 0
            ElseIf IsNumeric(listviewitem.SubItems(2).Text) Then
                .RemoteProperties.choose = 1
                .RemoteProperties.levelofrootfolder = CType(listviewitem.SubItems(2).Text, Integer)
                .RemoteProperties.foldername = ""
            Else
                .RemoteProperties.choose = 2
                .RemoteProperties.levelofrootfolder = 0
                .RemoteProperties.foldername = listviewitem.SubItems(2).Text
            End If
            .RemoteProperties.LocalTime = CType(listviewitem.SubItems(3).Text, Date)
            .RemoteProperties.ServerTime = CType(listviewitem.SubItems(4).Text, Date)
            ' Interval is read back as stored, although GetValueFromDialog recomputes it when the
            ' dialog closes.
            .RemoteProperties.Interval = CInt(listviewitem.SubItems(5).Text)
        End With
        Dim Dlg As New FrmRemotePath
        ' True means the user wants to choose a site first, as in AddNewTask.
        If GetValueToDialog(Remotepath, Dlg) Then
            TCTaskSettings.SelectedTab = TPTask
            BtnSites.Focus()
            Exit Sub
        End If
        With Dlg
            .Text &= " [Edit Task]"

        End With
        Dlg.M_Site = TxtSite.Text
        If Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        GetValueFromDialog(Remotepath, Dlg)
        UpdateListItem(RowIndex, Remotepath)
    End Sub

    ''' <summary>
    ''' Rewrites the row with the same column layout as AddItemToListview. Passing RowIndex to
    ''' CheckForDuplicates stops the row from matching its own old text; a duplicate throws and the
    ''' row is left as it was.
    ''' </summary>
    Public Sub UpdateListItem(ByVal RowIndex As Integer, ByVal obj As CRemotePath)
        Dim StrUnit As String
        If CheckForDuplicates(obj, RowIndex) Then
            Lstremotes.Items(RowIndex).SubItems(0).Text = obj.RemoteProperties.Remotepath
            If obj.RemoteProperties.Filecreatedtime Then
                If obj.RemoteProperties.Timeunit = 0 Then
                    StrUnit = " Minutes"
                ElseIf obj.RemoteProperties.Timeunit = 1 Then
                    StrUnit = " Hours"
                End If
                Lstremotes.Items(RowIndex).SubItems(1).Text = obj.RemoteProperties.Time.ToString & StrUnit
            Else
                Lstremotes.Items(RowIndex).SubItems(1).Text = ""
            End If
            If obj.RemoteProperties.choose = 0 Then
                Lstremotes.Items(RowIndex).SubItems(2).Text = ""
            ElseIf obj.RemoteProperties.choose = 1 Then
                Lstremotes.Items(RowIndex).SubItems(2).Text = obj.RemoteProperties.levelofrootfolder.ToString
            ElseIf obj.RemoteProperties.choose = 2 Then
                Lstremotes.Items(RowIndex).SubItems(2).Text = obj.RemoteProperties.foldername
            End If
            Lstremotes.Items(RowIndex).SubItems(3).Text = obj.RemoteProperties.LocalTime.ToString
            Lstremotes.Items(RowIndex).SubItems(4).Text = obj.RemoteProperties.ServerTime.ToString
            ' Interval is assigned as a number and converted to text implicitly.
            Lstremotes.Items(RowIndex).SubItems(5).Text = obj.RemoteProperties.Interval
        Else
            Throw New Exception("No Duplicate Items is Allowed")
        End If

    End Sub

    Private Sub Lstremotes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Lstremotes.KeyUp
        ' Removes the selected rows when Delete is released, then updates the action lock and the
        ' delete button through LstCount.
        If e.KeyCode = Keys.Delete AndAlso Lstremotes.SelectedIndices.Count > 0 Then
            Dim Item As ListViewItem
            For Each Item In Lstremotes.SelectedItems
                Lstremotes.Items.Remove(Item)
            Next
            LstCount()
        End If
    End Sub
End Class
