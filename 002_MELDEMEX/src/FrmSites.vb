' Shows and edits a tree of bookmark folders and FTP sites that is kept in the per-user registry
' store of VB's GetSetting and SaveSetting. Each item is a registry section named after the item.
' A folder's "Value" lists its children's names, each ending in vbCrLf, and every item's "Type"
' doubles as its tree icon: 0 folder, 1 site, 2 site with protected details, 3 site with protected
' logging. GetBookmarks builds the tree recursively from the "Bookmarks" section, and selecting a
' node loads its fields through EnableSiteDetails. Edits are written back when a control is left
' or a button is clicked, and renames rewrite the item's registry section. m_IgnoreChange and
' EDChanged are form-wide flags that stop programmatic control changes from being treated as user
' edits.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports CFtpLibrary2.Common
Public Class FrmSites
    ''' <summary>
    ''' Raised by TvSites_AfterSelect while EnableSiteDetails fills the fields, so that setting
    ''' CmbServerType.SelectedIndex does not reset and save the port in
    ''' CmbServerType_SelectedIndexChanged.
    ''' </summary>
    Private m_IgnoreChange As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FillImageList(ILTvSites, 4)

        ' Loads the whole tree from the registry once the designer controls exist, so
        ' TvSites.Nodes(0) is the "Bookmarks" root for every later lookup.
        init()
    End Sub

#Region "Variable declaration"
    ''' <summary>
    ''' True once a key has been typed in TxtPwd. BtnApply_Click asks for confirmation through the
    ''' Key dialog only when it is set. It is cleared on every selection change, after Apply, and
    ''' when the box is emptied.
    ''' </summary>
    Private EDChanged As Boolean = False

    ''' <summary>
    ''' Finds the first node whose text matches Value, ignoring case, anywhere under the root. If
    ''' nothing matches, the current selection stays as it is. The tree must already have its root
    ''' node.
    ''' </summary>
    Public Sub SelectNode(ByVal Value As String)
        Dim NodeNo As Integer
        Dim TvNode As TreeNode

        ' Only the sign of NodeNo matters here, because SearchNode returns the index of the match
        ' within its own parent, not a position in the tree.
        NodeNo = SearchNode(Value, TvSites.Nodes(0), TvNode)
        If NodeNo >= 0 Then
            TvSites.SelectedNode = TvNode
        End If
    End Sub
    ''' <summary>
    ''' Serves both add buttons. The clicked button's Tag becomes the new item's Type and image
    ''' index. The item goes under the selected node, and AfterSelect enables these buttons only
    ''' when that node is a folder (image 0).
    ''' </summary>
    Private Sub BtnAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddFolder.Click, BtnAddSite.Click
        Dim StrName As String

        ' Item names must be unique across the whole tree because each one is also a registry
        ' section name, so "New Item" gets a numeric suffix when it is already taken.
        StrName = GetUniqueName("New Item")
        AddItem(StrName, sender.tag, TvSites.SelectedNode)
    End Sub

    ''' <summary>
    ''' Writes the registry first and then adds the matching tree node. It finally starts label
    ''' editing, so the user's first rename goes straight through TvSites_AfterLabelEdit. With no
    ''' ParentNode the item goes under the root, both in the registry and in the tree.
    ''' </summary>
    Private Sub AddItem(ByVal Name As String, ByVal Type As String, Optional ByVal ParentNode As TreeNode = Nothing, Optional ByVal strValue As String = "")
        Dim TvNode As TreeNode
        Dim Parent As String

        ' The registry parent is found by the parent node's text, which works only because node
        ' text and section name are kept identical.
        If ParentNode Is Nothing Then
            Parent = "Bookmarks"
        Else
            Parent = ParentNode.Text
        End If
        AddRegEntries(Name, Type, strValue, Parent)

        If ParentNode Is Nothing Then
            TvNode = TvSites.Nodes(0).Nodes.Add(Name)
        Else
            TvNode = ParentNode.Nodes.Add(Name)
        End If
        ' Type is a string assigned to an Integer property. Option Strict Off converts it, so "1"
        ' becomes icon 1 and the stored type and the icon stay the same number.
        TvNode.ImageIndex = Type
        TvNode.SelectedImageIndex = TvNode.ImageIndex
        TvNode.EnsureVisible()
        TvSites.SelectedNode = TvNode
        ' Starting the edit here means an accepted label change immediately renames the registry
        ' section that was just written.
        TvNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Adds Name to the parent's child list and writes the item's own section. For example, parent
    ''' Value "A" &amp; vbCrLf &amp; "B" &amp; vbCrLf plus Name "C" becomes "A", "B", "C", each
    ''' followed by vbCrLf, so new items always land at the end of the order GetBookmarks reads.
    ''' </summary>
    Private Sub AddRegEntries(ByVal Name As String, ByVal Type As String, ByVal StrValue As String, ByVal ParentReg As String)
        Dim Fields() As String
        Dim StrChildList As String
        StrChildList = GetSetting("CFTP", ParentReg, "Value", "")
        StrChildList = StrChildList & Name & vbCrLf
        SaveSetting("CFTP", ParentReg, "Value", StrChildList & "")
        ' The parent is a folder, the root too: CBookmarks finds a folder by its Type.
        SaveSetting("CFTP", ParentReg, "Type", "0")
        ' Sites take their fields from StrValue, while folders store StrValue itself as their
        ' child list.
        SaveSetting("CFTP", Name, "Type", Type)

        ' For a site, StrValue must hold at least 11 vbCrLf-separated fields in a fixed order:
        ' host, port, user, password, start dir, server type, encrypt, decrypt, key, anonymous,
        ' comments. When StrValue is empty, only Type is written.
        If CDbl(Type) > 0 Then
            If StrValue <> "" Then
                Fields = Split(StrValue, vbCrLf)
                ' The password in Fields(3) is stored exactly as received. Callers pass the value
                ' already read from the registry, which is in CCryptography form.
                SaveSetting("CFTP", Name, "HOST", Fields(0))
                SaveSetting("CFTP", Name, "PORT", Fields(1))
                SaveSetting("CFTP", Name, "USERNAME", Fields(2))
                SaveSetting("CFTP", Name, "PASSWORD", Fields(3))
                SaveSetting("CFTP", Name, "STARTUP", Fields(4))
                SaveSetting("CFTP", Name, "SERVERTYPE", Fields(5))
                SaveSetting("CFTP", Name, "ENCRYPT", Fields(6))
                SaveSetting("CFTP", Name, "DECRYPT", Fields(7))
                ' Fields(8) arrives as plain text and is encrypted here. This is why the rename
                ' and clone paths decrypt the stored key before passing it in.
                If Fields(8).Trim <> "" Then
                    SaveSetting("CFTP", Name, "ENCORDECPASS", CBookmarkSite.EncOrDecObj.EncryptString(Fields(8), "<encryption-key>"))
                Else
                    SaveSetting("CFTP", Name, "ENCORDECPASS", "")
                End If
                SaveSetting("CFTP", Name, "ISANONYMOUS", Fields(9))
                SaveSetting("CFTP", Name, "COMMENTS", Fields(10))
            End If
        Else
            ' For a folder, the Value setting holds the child list, so a renamed folder keeps its
            ' children by passing the old list through.
            SaveSetting("CFTP", Name, "Value", StrValue)
        End If
    End Sub

    ''' <summary>
    ''' Appends "_1", "_2" and so on to StartString, never to the previous candidate, until no node
    ''' matches. Trace with "New Item" and "New Item_1" both present: pass 1 finds "New Item" and
    ''' tries "New Item_1"; pass 2 finds that and tries "New Item_2"; pass 3 finds nothing and
    ''' returns "New Item_2".
    ''' </summary>
    Private Function GetUniqueName(ByVal StartString As String) As String
        Dim Itr As Integer
        Dim Result As Boolean
        Dim TvNode As TreeNode

        Itr = 0
        GetUniqueName = StartString
        Do
            Itr = Itr + 1
            For Each TvNode In TvSites.Nodes
                Result = False
                ' Result keeps the outcome for the last top-level node only. The tree that
                ' GetBookmarks builds has the single "Bookmarks" root, so that one search covers
                ' every item.
                Result = IIf(SearchNode(GetUniqueName, TvNode) = -1, False, True)
                If Result Then
                    GetUniqueName = StartString & "_" & Itr
                End If
            Next
        Loop While Result

    End Function

    ''' <summary>
    ''' Searches depth-first in pre-order and compares text case-insensitively. It returns the
    ''' matching node's Index within its own parent, or -1 when nothing matches. ResultNode is set
    ''' only on a match. The root's own Index is 0, so a match on the root still counts as found.
    ''' </summary>
    Private Function SearchNode(ByVal SearchText As String, ByVal Node As TreeNode, Optional ByRef ResultNode As TreeNode = Nothing) As Integer
        Dim ChildNode As TreeNode
        Dim FoundIndex As Integer

        If Node.Text.ToLower = SearchText.ToLower Then
            ResultNode = Node
            Return Node.Index
        End If

        For Each ChildNode In Node.Nodes
            FoundIndex = SearchNode(SearchText, ChildNode, ResultNode)
            If FoundIndex > -1 Then
                Return FoundIndex
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Called with no arguments, it starts at the "Bookmarks" section and adds it as a top-level
    ''' node. It then recurses into every child name of each folder, passing the new node as the
    ''' parent.
    ''' </summary>
    Private Sub GetBookmarks(Optional ByVal NodeText As String = "", Optional ByVal ParentNode As TreeNode = Nothing)
        Dim TvNode As TreeNode
        Dim ChildName As String
        Dim ChildNames() As String
        Dim StrChildList As String
        Dim SearchStr As String
        Dim ImgIndex As String

        If NodeText = "" Then
            SearchStr = "Bookmarks"
        Else
            SearchStr = NodeText
        End If
        StrChildList = GetSetting("CFTP", SearchStr, "Value", "")
        ImgIndex = GetSetting("CFTP", SearchStr, "Type", "")
        ' The root is always shown as a folder, whatever Type it holds, so that its children are
        ' always read.
        If SearchStr = "Bookmarks" Then
            ImgIndex = 0
        End If

        ' Types 2 and 3 (protected) display as a plain site, icon 1, while no administrator
        ' password is set. The registry Type is left unchanged, so the protection shows again once
        ' a password exists.
        If CDbl(ImgIndex) > 1 And CAdministratorSettings.Password = "" Then
            ImgIndex = "1"
        End If

        If ParentNode Is Nothing Then
            TvNode = TvSites.Nodes.Add(SearchStr)
        Else
            TvNode = ParentNode.Nodes.Add(SearchStr)
        End If

        TvNode.ImageIndex = ImgIndex
        TvNode.SelectedImageIndex = TvNode.ImageIndex
        ' Each node expands as it is built, so the whole tree opens fully on load.
        TvNode.ExpandAll()

        ' Only folders recurse. A site's Value setting is not a child list.
        If CDbl(ImgIndex) = 0 Then
            ChildNames = Split(StrChildList, vbCrLf)
            For Each ChildName In ChildNames
                ' Split on a list that ends in vbCrLf leaves an empty last element. For example,
                ' "A" & vbCrLf & "B" & vbCrLf gives "A", "B" and "", and the blank one is skipped
                ' here.
                If ChildName.Trim <> "" Then
                    GetBookmarks(ChildName, TvNode)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' m_IgnoreChange is raised around EnableSiteDetails, so the combo and checkbox values it loads
    ''' do not count as user edits.
    ''' </summary>
    Private Sub TvSites_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TvSites.AfterSelect
        m_IgnoreChange = True
        CHKEncrypt.Enabled = True
        CHKDecrypt.Enabled = True
        EnableSiteDetails(e.Node.ImageIndex > 0)

        m_IgnoreChange = False
        ' The root cannot be deleted. MIDel follows this state through the Popup and
        ' EnabledChanged handlers.
        BtnDel.Enabled = Not TvSites.SelectedNode.Parent Is Nothing
        BtnAddFolder.Enabled = e.Node.ImageIndex = 0
        BtnAddSite.Enabled = BtnAddFolder.Enabled
        btnClone.Enabled = e.Node.ImageIndex > 0
        BtnEMail.Enabled = e.Node.ImageIndex > 0
        ' An empty encryption key disables mailing it and the encrypt and decrypt options,
        ' matching the rule in TxtPwd_KeyUp.
        If TxtPwd.Text = "" Then
            BtnEMail.Enabled = False
            CHKEncrypt.Enabled = False
            CHKDecrypt.Enabled = False
        End If
        ' Loading the checkboxes raised CheckedChanged, which enabled Apply, so it is turned off
        ' again after the load.
        BtnApply.Enabled = False
    End Sub

    ''' <summary>
    ''' Serves both the button and the context menu. After confirmation, a detail-protected site
    ''' (icon 2) needs the administrator password, and a folder is refused if any descendant is
    ''' detail-protected.
    ''' </summary>
    Private Sub BtnDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDel.Click, MIDel.Click
        Dim StrInput As String

        If MsgBox("Are you sure you want to delete the selected node", vbQuestion + vbYesNo) = vbNo Then
            Exit Sub
        End If
        If TvSites.SelectedNode.ImageIndex = 2 Then
            ' False keeps the dialog to a single password field. On Cancel the delete stops.
            If MyInputBox("Please enter the password", "Protect", StrInput, False) = False Then
                Exit Sub
            End If
            Dim StoredPwd As String
            StoredPwd = CAdministratorSettings.Password
            If StrInput <> StoredPwd Then
                MsgBox("Invalid password", vbOKOnly + vbCritical)
                Exit Sub
            End If
        ElseIf TvSites.SelectedNode.ImageIndex = 0 Then
            ' HasProtectedSites shows its own message before returning True, so nothing more needs
            ' to be said here.
            If HasProtectedSites(TvSites.SelectedNode) Then
                Exit Sub
            End If
        End If

        ' The registry entries go before the node, because the parent's text is still needed to
        ' rewrite the parent's child list.
        DeleteRegEnties(TvSites.SelectedNode.Text, TvSites.SelectedNode.Parent.Text)
        TvSites.SelectedNode.Remove()
    End Sub
    'Returns true if there are any sites/folders protected in passed node and sub folders recursivly 
    Private Function HasProtectedSites(ByVal ParentNode As TreeNode) As Boolean
        Dim TmpNode As TreeNode
        ' Only icon 2 counts as protected here, so sites with protected logging (icon 3) do not
        ' block a folder delete. When nothing is found, the function ends with its default False.
        For Each TmpNode In ParentNode.Nodes
            If TmpNode.ImageIndex = 2 Then
                MsgBox("This folder contains some protected sites.Unprotect them and try again", vbOKOnly + vbInformation)
                Return True
            ElseIf TmpNode.ImageIndex = 0 Then
                If HasProtectedSites(TmpNode) Then
                    Return True
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Removes an item's section and its entry in the parent's child list. By default folder
    ''' children go first, recursively. Renaming passes DeleteChildren False, which keeps the
    ''' children's sections, since they are keyed by their own names and only the folder's section
    ''' is rewritten.
    ''' </summary>
    Private Sub DeleteRegEnties(ByVal StrReg As String, ByVal ParentReg As String, Optional ByVal DeleteChildren As Boolean = True)
        Dim StrChildList As String
        Dim ChildNames() As String
        Dim StrCType As String
        Dim ChildName As String

        ' The root section is never removed.
        If StrReg = "Bookmarks" Then
            Exit Sub
        End If
        'Get the value of the key ti be deleted
        StrChildList = GetSetting("CFTP", StrReg, "Value", "")
        StrCType = GetSetting("CFTP", StrReg, "Type", "")

        'If folder loop for each item and call the same again
        If DeleteChildren AndAlso CDbl(StrCType) = 0 Then
            ChildNames = Split(StrChildList, vbCrLf)
            For Each ChildName In ChildNames
                If ChildName <> "" Then
                    DeleteRegEnties(ChildName, StrReg)
                End If
            Next
        End If
        ' DeleteSetting with only a section name removes every key of that item at once.
        DeleteSetting("CFTP", StrReg)

        'Remove the child node text from the parent node in registry
        StrChildList = GetSetting("CFTP", ParentReg, "Value", "")
        ' Each entry ends with vbCrLf, so removing StrReg & vbCrLf drops both the name and its
        ' separator. A leading vbCrLf makes only a whole entry match, not the end of a longer name.
        StrChildList = Mid(Replace(vbCrLf & StrChildList, vbCrLf & StrReg & vbCrLf, vbCrLf), 3)
        ' Example: list "A" & vbCrLf & "AB" & vbCrLf with StrReg "A" becomes vbCrLf & "A" & vbCrLf
        ' & "AB" & vbCrLf, loses vbCrLf & "A" & vbCrLf, and after Mid(...,3) drops the added
        ' leading vbCrLf it is "AB" & vbCrLf.
        SaveSetting("CFTP", ParentReg, "Value", StrChildList)

    End Sub

    ''' <summary>
    ''' Enables or disables the detail controls for a site or a folder and fills them from the
    ''' selected node's section. It returns no value. The grouping and visibility rules depend on
    ''' the selected node's icon, not on Enable.
    ''' </summary>
    Private Function EnableSiteDetails(ByVal Enable As Boolean)
        LblHost.Enabled = Enable
        TxtHost.Enabled = Enable
        LblPort.Enabled = Enable
        TxtPort.Enabled = Enable
        LblUsername.Enabled = Enable
        TxtUsername.Enabled = Enable
        LblPassword.Enabled = Enable
        TxtPassword.Enabled = Enable
        LblStartDir.Enabled = Enable
        TxtStartupdir.Enabled = Enable
        BtnOk.Enabled = Enable
        lblServerType.Enabled = Enable
        CmbServerType.Enabled = Enable
        GrbLogonType.Enabled = Enable
        LblSnapshot.Enabled = Enable
        LblComments.Enabled = Enable
        TxtComments.Enabled = Enable
        ' Any earlier connection-test result is cleared, because it belonged to the previously
        ' selected node.
        LblConnection.Text = ""
        BtnConnection.Enabled = Enable
        GBEncOrDec.Enabled = Enable
        ' Both protected types hide GroupBox1 and GBEncOrDec and show the LLblPass link, which
        ' LLblPass_Click uses to reveal them after a password check. The next selection hides them
        ' again.
        If TvSites.SelectedNode.ImageIndex = 2 Or TvSites.SelectedNode.ImageIndex = 3 Then
            GroupBox1.Visible = False
            GBEncOrDec.Visible = False
            LLblPass.Visible = True
        Else
            GroupBox1.Visible = True
            GBEncOrDec.Visible = True
            LLblPass.Visible = False
        End If

        If Enable Then
            TxtHost.Text = GetSetting("CFTP", TvSites.SelectedNode.Text, "HOST")
            TxtPort.Text = GetSetting("CFTP", TvSites.SelectedNode.Text, "PORT")
            TxtUsername.Text = GetSetting("CFTP", TvSites.SelectedNode.Text, "USERNAME")
            Dim StrPassword As String
            StrPassword = GetSetting("CFTP", TvSites.SelectedNode.Text, "PASSWORD")
            ' The stored password is in CCryptography form and is decrypted in place before
            ' display. Txt_Leave encrypts it again on save.
            CCryptography.Decrypt(StrPassword, StrPassword)
            TxtPassword.Text = StrPassword
            TxtStartupdir.Text = GetSetting("CFTP", TvSites.SelectedNode.Text, "STARTUP")
            Dim ServerType As String
            ServerType = GetSetting("CFTP", TvSites.SelectedNode.Text, "SERVERTYPE", "0")
            ' Only "1" selects the second server type. Any other stored value, including a missing
            ' one (default "0"), shows index 0.
            If ServerType = "1" Then
                CmbServerType.SelectedIndex = 1
            Else
                CmbServerType.SelectedIndex = 0
            End If
            TxtComments.Text = GetSetting("CFTP", TvSites.SelectedNode.Text, "COMMENTS", "")

            ' The stored "TRUE" or "FALSE" string is converted to Boolean implicitly under Option
            ' Strict Off. Anonymous sites show placeholder credentials in disabled boxes, and the
            ' real stored user and password stay untouched.
            If GetSetting("CFTP", TvSites.SelectedNode.Text, "ISANONYMOUS", "FALSE") Then
                RbAnonymous.Checked = True
                TxtUsername.Text = "Anonymous"
                TxtPassword.Text = "*****"
                TxtUsername.Enabled = False
                TxtPassword.Enabled = False
            Else
                RbNormal.Checked = True
            End If

            CHKEncrypt.Checked = CBool(GetSetting("CFTP", TvSites.SelectedNode.Text, "ENCRYPT", "False"))
            CHKDecrypt.Checked = CBool(GetSetting("CFTP", TvSites.SelectedNode.Text, "DECRYPT", "False"))
            Dim EncOrDecPass As String = ""

            EncOrDecPass = GetSetting("CFTP", TvSites.SelectedNode.Text, "ENCORDECPASS", "")
            TxtPwd.Text = ""
            If EncOrDecPass <> "" Then
                ' The key is decrypted for display. BtnApply_Click encrypts it again on save.
                TxtPwd.Text = CBookmarkSite.EncOrDecObj.DecryptString(EncOrDecPass, "<encryption-key>")
            End If
        Else
            ' A folder gets blank fields shown in the disabled anonymous layout, so nothing from
            ' the previous site remains visible.
            TxtHost.Text = ""
            TxtPort.Text = ""
            TxtUsername.Text = ""
            TxtPassword.Text = ""
            TxtStartupdir.Text = ""
            CHKEncrypt.Checked = False
            CHKDecrypt.Checked = False
            TxtPwd.Text = ""
            TxtComments.Text = ""
            RbAnonymous.Checked = True
            TxtUsername.Text = "Anonymous"
            TxtPassword.Text = "*****"
            TxtUsername.Enabled = False
            TxtPassword.Enabled = False

        End If
        Dim Available As Boolean
        Dim strPath As String

        ' Snapshots are looked up by the node's text, which is also its registry section name.
        Available = CFtpSnapShot.SnapShotExists(TvSites.SelectedNode.Text)
        If Enable = False Then
            txtSnapShotAvailable.Text = ""
        ElseIf Available Then
            strPath = "Available"
            ' If reading the snapshot's path throws, the text falls back to the plain word
            ' "Available".
            Try
                strPath = CFtpSnapShot.GetSnapShot(TvSites.SelectedNode.Text).Directory.Fullpath
            Catch
            End Try
            txtSnapShotAvailable.Text = strPath
            txtSnapShotAvailable.ForeColor = Color.Green
        Else
            txtSnapShotAvailable.ForeColor = Color.Red
            txtSnapShotAvailable.Text = "Not Available"
        End If
    End Function
    'on leave of textboxes save their values to registry
    Private Sub Txt_Leave(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TxtHost.Leave, TxtPort.Leave, TxtUsername.Leave, TxtPassword.Leave, TxtStartupdir.Leave, CmbServerType.Leave, TxtComments.Leave, TxtPwd.Leave
        Dim StrPwd As String

        ' The port check runs whichever control is being left, but a non-numeric port reset to 21
        ' is written only when TxtPort itself is the sender.
        If Not IsNumeric(TxtPort.Text) Then
            TxtPort.Text = 21
        End If

        ' Sender.name is late-bound. TxtPwd is in the Handles list but has no Case here, so
        ' leaving it saves nothing, and its value is stored only by BtnApply_Click.
        Select Case Sender.name
            Case TxtHost.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "HOST", TxtHost.Text)
            Case TxtPort.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "PORT", TxtPort.Text)
            Case TxtUsername.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "USERNAME", TxtUsername.Text)
            Case TxtPassword.Name
                ' The password is encrypted into StrPwd first, the reverse of the Decrypt call in
                ' EnableSiteDetails.
                CCryptography.Encrypt(TxtPassword.Text, StrPwd)
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "PASSWORD", StrPwd)
            Case TxtStartupdir.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "STARTUP", TxtStartupdir.Text)
            Case CmbServerType.Name
                ' The combo saves its index ("0" or "1"), the form that EnableSiteDetails reads
                ' back.
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "SERVERTYPE", CmbServerType.SelectedIndex)
            Case TxtComments.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "COMMENTS", TxtComments.Text)
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' BeforeSelect fires while SelectedNode is still the node being left, so flushing the focused
    ''' box here saves its value to that node and not to the newly selected one.
    ''' </summary>
    Private Sub TvSites_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TvSites.BeforeSelect
        If TypeOf Me.ActiveControl Is TextBox Then
            Txt_Leave(Me.ActiveControl, New EventArgs())
        End If
        EDChanged = False

    End Sub

    ''' <summary>
    ''' Renames an item by reading its whole section and deleting it, then writing it again under
    ''' the new label in the same parent.
    ''' </summary>
    Private Sub TvSites_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TvSites.AfterLabelEdit
        Dim StrDecrypt As String
        Dim StrEncrypt As String
        Dim StrHost As String
        Dim StrType As String
        Dim StrPassword As String
        Dim StrPort As String
        Dim StrStartupDir As String
        Dim StrValue As String
        Dim StrServerType As String
        Dim StrUserName As String
        Dim EncOrDecPass As String

        ' Label is Nothing when the edit ended without a change.
        If e.Label Is Nothing Or e.Node Is Nothing Then
            Exit Sub
        End If
        If e.Label.Trim = "" Then
            e.CancelEdit = True
            Exit Sub
        End If
        ' A change of letter case only is accepted in the tree without touching the registry.
        If e.Label.ToLower = e.Node.Text.ToLower Then
            Exit Sub
        End If
        ' The whole tree is searched, because names must stay unique across all folders.
        If SearchNode(e.Label, TvSites.Nodes(0)) <> -1 Then
            MsgBox("Folder/Site " & e.Label & " already exists,choose another. ", vbOKOnly + vbInformation)
            e.CancelEdit = True
            Exit Sub
        End If

        'Get values from registry

        EncOrDecPass = ""

        ' A folder carries only its child list. A site packs its fields into the 11-line layout
        ' that AddRegEntries expects, with the password still in stored form.
        StrType = GetSetting("CFTP", e.Node.Text, "Type", "")
        If StrType = "0" Then
            StrValue = GetSetting("CFTP", e.Node.Text, "Value", "")
        Else
            StrHost = GetSetting("CFTP", e.Node.Text, "HOST", "")
            StrPort = GetSetting("CFTP", e.Node.Text, "PORT", "")
            StrUserName = GetSetting("CFTP", e.Node.Text, "USERNAME", "")
            StrPassword = GetSetting("CFTP", e.Node.Text, "PASSWORD", "")
            StrStartupDir = GetSetting("CFTP", e.Node.Text, "STARTUP", "")
            StrServerType = GetSetting("CFTP", e.Node.Text, "SERVERTYPE", "0")
            StrEncrypt = GetSetting("CFTP", e.Node.Text, "ENCRYPT", "False")
            StrDecrypt = GetSetting("CFTP", e.Node.Text, "DECRYPT", "False")
            EncOrDecPass = GetSetting("CFTP", e.Node.Text, "ENCORDECPASS", "")
            ' AddRegEntries encrypts field 8 itself, so the stored key is decrypted first.
            If EncOrDecPass <> "" Then EncOrDecPass = CBookmarkSite.EncOrDecObj.DecryptString(EncOrDecPass, "<encryption-key>")

            ' Example for a site: "h", "21", "u", "p", "/", "0", "False", "False", "", "FALSE", ""
            ' joined with vbCrLf. The empty key still takes its own line, so ISANONYMOUS stays in
            ' position 9.
            StrValue = StrHost & vbCrLf & StrPort & vbCrLf & StrUserName & vbCrLf & StrPassword & vbCrLf & StrStartupDir & vbCrLf & StrServerType & vbCrLf & StrEncrypt & vbCrLf & StrDecrypt & vbCrLf & EncOrDecPass & vbCrLf & GetSetting("CFTP", e.Node.Text, "ISANONYMOUS", "FALSE") & vbCrLf & GetSetting("CFTP", e.Node.Text, "COMMENTS", "")
        End If

        ' False keeps a folder's child sections. Only the old section and its entry in the parent
        ' list are removed.
        DeleteRegEnties(e.Node.Text, e.Node.Parent.Text, False)
        ' The new name is appended to the end of the parent's list, so the renamed item moves to
        ' the end of its folder the next time the tree is loaded.
        AddRegEntries(e.Label, StrType, StrValue, e.Node.Parent.Text)
    End Sub

    Private Sub TvSites_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TvSites.BeforeLabelEdit
        ' The root's text must stay "Bookmarks", because GetBookmarks, AddItem and DeleteRegEnties
        ' all find the root section by that name.
        If e.Node.Text = "Bookmarks" Then
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Every item is reset first, then enabled again for a site. The add and delete items follow
    ''' their buttons.
    ''' </summary>
    Private Sub CMTvSites_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMTvSites.Popup
        MIProtect.Enabled = False
        MIProtectLogging.Enabled = False
        MIRename.Enabled = False
        MIClone.Enabled = False

        If Not TvSites.SelectedNode Is Nothing Then
            If TvSites.SelectedNode.ImageIndex > 0 Then
                MIProtect.Enabled = True
                MIProtectLogging.Enabled = True
                MIRename.Enabled = True
                MIClone.Enabled = True
            End If
            MIAddFolder.Enabled = BtnAddFolder.Enabled
            MIAddSite.Enabled = BtnAddSite.Enabled
            MIDel.Enabled = BtnDel.Enabled
            ' The two protections exclude each other. A detail-protected site cannot also get
            ' logging protection, and a logging-protected one cannot get detail protection.
            If TvSites.SelectedNode.ImageIndex = 2 Then
                MIProtect.Text = "Unprotect site info"
                MIProtectLogging.Enabled = False
            Else
                MIProtect.Text = "Protect site info"
            End If
            If TvSites.SelectedNode.ImageIndex = 3 Then
                MIProtectLogging.Text = "Unprotect Logging Info"
                MIProtect.Enabled = False
            Else
                MIProtectLogging.Text = "Protect Logging Info"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Toggles detail protection. Removing it needs the administrator password. Adding it needs
    ''' only that a password has been set. The registry Type and the node's icon are always changed
    ''' together.
    ''' </summary>
    Private Sub MIProtect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIProtect.Click
        Dim StrInput As String

        If TvSites.SelectedNode.ImageIndex = 2 Then
            If MyInputBox("Enter the password to unprotect", "Protect", StrInput) = False Then
                Exit Sub
            End If
            If StrInput <> CAdministratorSettings.Password Then
                MsgBox("Invalid password", vbCritical + vbOKOnly)
                Exit Sub
            End If
            SaveSetting("CFTP", TvSites.SelectedNode.Text, "Type", 1)
            TvSites.SelectedNode.ImageIndex = 1
            TvSites.SelectedNode.SelectedImageIndex = 1
        ElseIf CAdministratorSettings.Password = "" Then
            MessageBox.Show("Cannot protect when administrator password is not set.Please set the administrator password", "Protect", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            SaveSetting("CFTP", TvSites.SelectedNode.Text, "Type", 2)
            TvSites.SelectedNode.ImageIndex = 2
            TvSites.SelectedNode.SelectedImageIndex = 2
        End If
        ' AfterSelect runs again, so the details panel and buttons reflect the new type straight
        ' away.
        TvSites_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(TvSites.SelectedNode))
    End Sub

    Private Sub LLblPass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LLblPass.Click
        Dim StrInput As String

        If MyInputBox("Enter the password", "Protect", StrInput) = False Then
            Exit Sub
        End If
        ' The revealed groups stay visible only until the next selection, when EnableSiteDetails
        ' applies the hiding rule again.
        If StrInput = CAdministratorSettings.Password Then
            GroupBox1.Visible = True
            GBEncOrDec.Visible = True
            LLblPass.Visible = False
        Else
            MsgBox("Invalid password", vbCritical + vbOKOnly)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shows FrmInput modally with masked input. It returns False on Cancel, leaving StrResult
    ''' untouched, and otherwise returns True with the first box's text in StrResult.
    ''' </summary>
    Private Function MyInputBox(ByVal StrCaption As String, ByVal StrTitle As String, ByRef StrResult As String, Optional ByVal Show2ndInput As Boolean = False) As Boolean
        Dim CInputDlg As FrmInput

        CInputDlg = New FrmInput
        CInputDlg.Text = StrTitle
        CInputDlg.TxtMessage.Text = StrCaption
        CInputDlg.TxtResult.PasswordChar = "*"
        If Show2ndInput Then
            CInputDlg.TxtResult1.Visible = True
            CInputDlg.lConfirmPassword.Visible = True
            CInputDlg.TxtResult1.PasswordChar = "*"
        End If
        CInputDlg.ShowDialog()
        ' The dialog is disposed on both paths, because ShowDialog does not dispose a form.
        If CInputDlg.DialogResult = DialogResult.Cancel Then
            CInputDlg.Dispose()
            Return False
        End If
        StrResult = CInputDlg.TxtResult.Text
        CInputDlg.Dispose()
        CInputDlg = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Keeps the context-menu items in step with the buttons. Only BtnAddFolder's change triggers
    ''' this, and it copies all three buttons' current states.
    ''' </summary>
    Private Sub BtnAddFolder_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAddFolder.EnabledChanged
        MIAddFolder.Enabled = BtnAddFolder.Enabled
        MIAddSite.Enabled = BtnAddSite.Enabled
        MIDel.Enabled = BtnDel.Enabled
    End Sub

    Private Sub MIAddFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIAddFolder.Click
        ' The button is passed as sender, so its Tag selects the new item's type.
        BtnAddFolder_Click(BtnAddFolder, New System.EventArgs())
    End Sub

    Private Sub MIAddSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIAddSite.Click
        ' BtnAddSite is passed as sender, so its Tag, not BtnAddFolder's, sets the type.
        BtnAddFolder_Click(BtnAddSite, New System.EventArgs())
    End Sub

    Private Sub TvSites_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TvSites.MouseDown
        ' A right-click selects the node under the pointer first, so the context menu acts on it.
        ' A click on empty space selects the root.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tn As TreeNode = TvSites.GetNodeAt(e.X, e.Y)

            If tn Is Nothing Then
                tn = TvSites.Nodes(0)
            End If
            TvSites.SelectedNode = tn
        End If
    End Sub

    Private Sub MIRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRename.Click
        If TvSites.SelectedNode Is Nothing Then
            Exit Sub
        End If
        TvSites.SelectedNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Serves both OK and Cancel. The focused text box is flushed first, so its last edit is saved
    ''' even when the form closes.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click, BtnOk.Click
        Dim Stype As String
        Dim StrResult As String

        If TypeOf Me.ActiveControl Is TextBox Then
            Txt_Leave(Me.ActiveControl, New EventArgs())
        End If
        If sender.name = BtnOk.Name Then

            ' Resetting DialogResult to None keeps a modal form open when the button carries a
            ' DialogResult value.
            If TxtHost.Text.Trim = "" Then
                MsgBox("Host cannot be empty.", vbInformation + vbOKOnly)
                TxtHost.Focus()
                Me.DialogResult = DialogResult.None
                Exit Sub
            End If
            Stype = GetSetting("CFTP", TvSites.SelectedNode.Text, "Type", "1")
            ' Sites with protected logging need the administrator password before OK closes the
            ' form.
            If Stype = "3" Then
                If Not MyInputBox("Enter the password", "Protect", StrResult) Then
                    Me.DialogResult = DialogResult.None
                    Exit Sub
                End If

                If StrResult <> CAdministratorSettings.Password Then
                    MsgBox("Invalid password." & vbCrLf & "Please enter the correct password.", vbOKOnly + vbCritical, "Core FTP")
                    Me.DialogResult = DialogResult.None
                    Exit Sub
                End If
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' BtnOk is enabled only for sites, so double-clicking a folder does nothing.
    ''' </summary>
    Private Sub TvSites_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TvSites.DoubleClick
        If BtnOk.Enabled = True Then
            BtnOk.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors MIProtect_Click, using type 3 for logging protection instead of 2.
    ''' </summary>
    Private Sub MIProtectLogging_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIProtectLogging.Click
        Dim strinput As String

        If TvSites.SelectedNode.ImageIndex = 3 Then
            If MyInputBox("Enter the password", "Protect", strinput) = False Then
                Exit Sub
            End If
            If strinput <> CAdministratorSettings.Password Then
                MsgBox("Invalid password." & vbCrLf & "Please enter the correct password.", vbOKOnly + vbCritical, "Core FTP")
                Exit Sub
            End If
            SaveSetting("CFTP", TvSites.SelectedNode.Text, "Type", 1)
            TvSites.SelectedNode.ImageIndex = 1
            TvSites.SelectedNode.SelectedImageIndex = 1
        ElseIf CAdministratorSettings.Password = "" Then
            MessageBox.Show("Cannot protect logging when administrator password is not set.Please set the administrator password", "Protect", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            SaveSetting("CFTP", TvSites.SelectedNode.Text, "Type", 3)
            TvSites.SelectedNode.ImageIndex = 3
            TvSites.SelectedNode.SelectedImageIndex = 3
        End If
        ' The details panel is refreshed again for the new type.
        TvSites_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(TvSites.SelectedNode))

    End Sub

    Private Sub BtnImportBookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImportBookmarks.Click
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim CBookmarkDir As CBookmarkDirectory
            Dim strFile As String

            strFile = OpenFileDialog1.FileName
            ' A Nothing result means nothing is added. A False return from CreateBookmarkDirectory
            ' means only some entries were added.
            CBookmarkDir = CBookmarks.ImportBookmarks(strFile)

            If Not CBookmarkDir Is Nothing Then
                If CBookmarks.CreateBookmarkDirectory("", CBookmarkDir) = False Then
                    MessageBox.Show("Not all the bookmarks imported.Invalid file format or bookmark already exists", "Bookmarks", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
        ' The tree is always rebuilt from the registry, even when the file dialog was cancelled.
        TvSites.Nodes.Clear()
        GetBookmarks()
    End Sub

    Private Sub init()
        GetBookmarks()
    End Sub

    Private Sub CmbServerType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbServerType.SelectedIndexChanged
        If Not m_IgnoreChange Then
            ' Index 1 sets port 22 and any other index sets 21, only when the value differs.
            ' TxtPort is passed as sender so the port is saved at once. The server type itself is
            ' saved when the combo is left.
            If CmbServerType.SelectedIndex = 1 Then
                If TxtPort.Text <> "22" Then
                    TxtPort.Text = "22"
                End If
            Else
                If TxtPort.Text <> "21" Then
                    TxtPort.Text = "21"
                End If
            End If
            Txt_Leave(TxtPort, Nothing)
        End If
    End Sub

    Private Sub MIClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIClone.Click
        Dim StrName As String
        Dim StrResult As String
        Dim StrType As String
        Dim StrPassword As String

        ' Cloning a protected site of either kind needs the administrator password.
        StrType = GetSetting("CFTP", TvSites.SelectedNode.Text, "Type", "1")
        If StrType = "3" Or StrType = "2" Then
            If MyInputBox("Enter the password", "Protect", StrPassword) = False Then
                Me.DialogResult = DialogResult.None
                Exit Sub
            End If

            If StrPassword <> CAdministratorSettings.Password Then
                MsgBox("Invalid password." & vbCrLf & "Please enter the correct password.", vbOKOnly + vbCritical, "Core FTP")
                Exit Sub
            End If
        End If
        ' The clone's name derives from the source, for example "Site" becomes "Site_1", or
        ' "Site_2" if that is taken.
        StrName = GetUniqueName(TvSites.SelectedNode.Text)
        StrResult = GetSetting("CFTP", TvSites.SelectedNode.Text, "HOST", "") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "PORT", "") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "USERNAME", "") & vbCrLf
        ' The password is copied in its stored, encrypted form, which AddRegEntries writes
        ' unchanged.
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "PASSWORD", "") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "STARTUP", "") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "SERVERTYPE", "") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "ENCRYPT", "False") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "DECRYPT", "False") & vbCrLf

        Dim EncOrDecPass As String

        EncOrDecPass = GetSetting("CFTP", TvSites.SelectedNode.Text, "ENCORDECPASS", "")
        ' The key is decrypted because AddRegEntries encrypts field 8 again.
        If EncOrDecPass <> "" Then
            StrResult = StrResult & CBookmarkSite.EncOrDecObj.DecryptString(EncOrDecPass, "<encryption-key>")
        End If

        ' The leading vbCrLf ends the key field whether or not a key was appended, keeping all 11
        ' fields in place.
        StrResult = StrResult & vbCrLf & GetSetting("CFTP", TvSites.SelectedNode.Text, "ISANONYMOUS", "FALSE") & vbCrLf
        StrResult = StrResult & GetSetting("CFTP", TvSites.SelectedNode.Text, "COMMENTS", "")
        ' The clone is always written as type 1, so it starts unprotected, in the same folder as
        ' its source.
        AddItem(StrName, "1", TvSites.SelectedNode.Parent, StrResult)

    End Sub

    Private Sub btnClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClone.Click
        MIClone.PerformClick()
    End Sub

    Private Sub BtnFirewallSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFirewallSettings.Click
        Dim frmFirewallSetting As FirewallSetting

        frmFirewallSetting = New FirewallSetting()

        ' The dialog is filled from the current settings. Any ProxyMode other than 1 counts as not
        ' using a proxy.
        frmFirewallSetting.ChkPasvMode.Checked = CFireWallSettings.PasvMode = 1
        frmFirewallSetting.RBDoNotUseProxy.Checked = CFireWallSettings.ProxyMode <> 1
        frmFirewallSetting.RBUseProxy.Checked = CFireWallSettings.ProxyMode = 1
        frmFirewallSetting.TxtProxyHost.Text = CFireWallSettings.ProxyHost
        frmFirewallSetting.TxtProxyPort.Text = CFireWallSettings.ProxyPort
        frmFirewallSetting.ShowDialog()
    End Sub
    Private Sub BtnEMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEMail.Click
        Dim mailSender As New CMail
        Dim strMsg As String = "The Encryption/Decryption Password is "
        Dim EncOrDecPass As String = ""
        ' The mail holds the stored key, not unsaved text in TxtPwd. With no stored key, only the
        ' prefix text is sent.
        EncOrDecPass = GetSetting("CFTP", TvSites.SelectedNode.Text, "ENCORDECPASS", "")
        If EncOrDecPass <> "" Then
            strMsg = strMsg & CBookmarkSite.EncOrDecObj.DecryptString(EncOrDecPass, "<encryption-key>")
        End If

        ' The administrator's address is both sender and recipient, through the configured SMTP
        ' server.
        If mailSender.SendMail(CAdministratorSettings.EmailId, CAdministratorSettings.EmailId, "CoreFTP Encryption/Decryption Password", strMsg, CAdministratorSettings.SmtpServer) Then
            MessageBox.Show("email sent successfully", "Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Failed to send email.", "Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub TxtPwd_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPwd.KeyPress
        EDChanged = True
    End Sub
    Private Sub TxtPwd_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtPwd.KeyUp
        ' An empty box still enables Apply, so the key can be cleared. Otherwise at least 3
        ' non-blank characters are needed: "ab" disables Apply and "abc" enables it.
        If TxtPwd.Text = "" Then
            EDChanged = False
            BtnEMail.Enabled = False
            CHKEncrypt.Enabled = False
            CHKDecrypt.Enabled = False
            BtnApply.Enabled = True
        ElseIf (TxtPwd.Text.Trim.Length >= 3) Then
            BtnEMail.Enabled = True
            CHKEncrypt.Enabled = True
            CHKDecrypt.Enabled = True
            BtnApply.Enabled = True
        Else
            BtnEMail.Enabled = False
            CHKEncrypt.Enabled = False
            CHKDecrypt.Enabled = False
            BtnApply.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the encrypt and decrypt options first, so they persist even if the key confirmation
    ''' below is cancelled. A typed, non-empty key must then be confirmed in the Key dialog before
    ''' it is stored encrypted.
    ''' </summary>
    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        Dim dlgKey As Key
        Dim EncOrDecPass As String
        SaveSetting("CFTP", TvSites.SelectedNode.Text, "ENCRYPT", CHKEncrypt.Checked.ToString)
        SaveSetting("CFTP", TvSites.SelectedNode.Text, "DECRYPT", CHKDecrypt.Checked.ToString)
        If EDChanged = True Then
            If TxtPwd.Text <> "" Then
                dlgKey = New Key
                dlgKey.TxtResult.Focus()
                dlgKey.KeyToConfirm = TxtPwd.Text
                ' On Cancel, the box goes back to the stored key, and the dependent controls are
                ' turned off again if that key is shorter than 3 characters.
                If dlgKey.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    EncOrDecPass = ""
                    EncOrDecPass = GetSetting("CFTP", TvSites.SelectedNode.Text, "ENCORDECPASS", "")
                    TxtPwd.Text = ""
                    If EncOrDecPass <> "" Then
                        TxtPwd.Text = CBookmarkSite.EncOrDecObj.DecryptString(EncOrDecPass, "<encryption-key>")
                    End If
                    EDChanged = False
                    BtnApply.Enabled = False
                    If TxtPwd.Text.Trim.Length < 3 Then
                        BtnEMail.Enabled = False
                        CHKEncrypt.Enabled = False
                        CHKDecrypt.Enabled = False
                    End If
                    Exit Sub
                End If
            End If
        End If
        EDChanged = False

        ' A blank or whitespace-only key removes the stored key.
        If TxtPwd.Text.Trim <> "" Then
            SaveSetting("CFTP", TvSites.SelectedNode.Text, "ENCORDECPASS", CBookmarkSite.EncOrDecObj.EncryptString(TxtPwd.Text, "<encryption-key>"))
        Else
            SaveSetting("CFTP", TvSites.SelectedNode.Text, "ENCORDECPASS", "")
        End If
        BtnApply.Enabled = False

    End Sub

    Private Sub CHKDecrypt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHKDecrypt.CheckedChanged, CHKEncrypt.CheckedChanged
        ' Programmatic changes also land here. AfterSelect turns Apply off again after loading.
        BtnApply.Enabled = True
    End Sub

    Private Sub BtnConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConnection.Click
        ' The result is shown in LblConnection, and the site is identified by its node text.
        Dim objFtpThread As New CFtpThreadConnectionCheck(LblConnection)
        objFtpThread.Connect(TvSites.SelectedNode.Text)
    End Sub

    Private Sub RbAnonymous_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RbAnonymous.Click, RbNormal.Click
        Dim bLogonTypeClicked As Boolean
        Dim StrPwd As String

        ' The logon type is saved at once. A click on either button shows the matching credential
        ' layout.
        Select Case sender.name
            Case RbAnonymous.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "ISANONYMOUS", "TRUE")
                bLogonTypeClicked = True
            Case RbNormal.Name
                SaveSetting("CFTP", TvSites.SelectedNode.Text, "ISANONYMOUS", "FALSE")
                bLogonTypeClicked = True
        End Select

        If bLogonTypeClicked Then
            If RbAnonymous.Checked = True Then
                TxtUsername.Text = "Anonymous"
                TxtUsername.Enabled = False
                TxtPassword.Text = "*****"
                TxtPassword.Enabled = False
            ElseIf RbNormal.Checked = True Then
                ' The real credentials are reloaded, because the anonymous layout overwrote both
                ' boxes. The stored password is decrypted in place first.
                TxtUsername.Text = GetSetting("CFTP", TvSites.SelectedNode.Text, "USERNAME")
                StrPwd = GetSetting("CFTP", TvSites.SelectedNode.Text, "PASSWORD")
                CCryptography.Decrypt(StrPwd, StrPwd)
                TxtPassword.Text = StrPwd
                TxtUsername.Enabled = True
                TxtPassword.Enabled = True
            End If
        End If
    End Sub

    Private Sub FrmSites_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
