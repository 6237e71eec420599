Imports CFtpLibrary2.Common
Imports System.IO
Module CCommonMethods

    ''' <summary>
    ''' Cache from extension to image index, used only by the two-argument GetIcon overload. It is
    ''' created on first use and never cleared.
    ''' </summary>
    Private IconCollection As Collection

    'common API function and define for icon
    Private Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfo" _
    (ByVal pszPath As String, _
    ByVal dwFileAttributes As Int32, _
    ByRef psfi As SHFILEINFO, _
    ByVal cbFileInfo As Int32, _
    ByVal uFlags As Int32) As IntPtr

    ''' <summary>
    ''' GetIcon combines SHGFI_ICON with SHGFI_SMALLICON, so the shell fills hIcon with a small icon
    ''' handle.
    ''' </summary>
    Private Const SHGFI_ICON As Int32 = &H100
    Private Const SHGFI_SMALLICON As Int32 = &H1
    Private Const SHGFI_LARGEICON As Int32 = &H0

    ''' <summary>
    ''' The two fixed strings must match the 260- and 80-character native buffers, so that
    ''' Marshal.SizeOf gives the size SHGetFileInfo requires.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Int32
        Public dwAttributes As Int32
        <System.Runtime.InteropServices.MarshalAs( _
            System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
            SizeConst:=260)> _
        Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs( _
            System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
            SizeConst:=80)> _
        Public szTypeName As String
    End Structure
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    Private Structure SHFILEOPSTRUCT
        Dim hwnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure
    Private Const FO_DELETE As Short = &H3
    Private Const FOF_ALLOWUNDO As Short = &H40 ' Flag for sending file to recycle bin
    Private Const FOF_NOCONFIRMATION As Short = &H10 ' Suppress confirmation dialog box
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    Public Declare Function ShellExecute Lib "Shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal Operation As String, ByVal OpenFile As String, ByVal Parameters As String, ByVal DefaultDirectory As String, ByVal ShowCmd As Integer) As Boolean

    ''' <summary>
    ''' Fills the combo with every logical drive, then reopens the last folder saved in
    ''' FCPrevDir.dat in the temp folder if it still exists. DriveCount receives the index of the
    ''' last drive, not the count: three drives give 2, and none gives -1.
    ''' </summary>
    Public Sub ComboDrives(ByVal CmbDrives As System.Windows.Forms.ComboBox, ByVal FormParent As System.Windows.Forms.Form, ByRef DriveCount As Integer)
        Dim StrDrvName As String

        'get the list of available drives

        Dim ByteArray() As Byte
        Dim byteCountRead As Integer
        Dim fsDirectory As FileStream
        Dim StrOldDir As String

        CmbDrives.Items.Clear()
        For Each StrDrvName In System.IO.Directory.GetLogicalDrives
            CmbDrives.Items.Add(StrDrvName)
        Next
        DriveCount = CmbDrives.Items.Count - 1

        StrOldDir = IO.Path.Combine(IO.Path.GetTempPath(), "FCPrevDir.dat")

        If File.Exists(StrOldDir) Then
            fsDirectory = File.Open(StrOldDir, FileMode.Open, FileAccess.Read)
            ' Only the first 256 bytes are read and decoded as ASCII. A longer saved path is cut
            ' short and then fails the Directory.Exists check.
            ReDim ByteArray(255)
            byteCountRead = fsDirectory.Read(ByteArray, 0, ByteArray.Length)
            If byteCountRead > 0 Then
                StrOldDir = System.Text.Encoding.ASCII.GetString(ByteArray, 0, byteCountRead)
                If Directory.Exists(StrOldDir) Then
                    ' The combo shows just the root, while the list and label get the full path:
                    ' "D:\Work\Logs" gives "D:\". The stream is closed here because the early exit
                    ' skips the shared Close below.
                    CmbDrives.Text = System.IO.Path.GetPathRoot(StrOldDir)
                    CCommonMethods.ListFiles(StrOldDir, CType(FormParent, FrmScheduler).LvLocal, CType(FormParent, FrmScheduler))
                    CType(FormParent, FrmScheduler).LblLocalTop.Text = StrOldDir
                    fsDirectory.Close()
                    Exit Sub
                End If
            End If
            fsDirectory.Close()
        End If
        ' Reached when the saved file is missing or empty, or the folder no longer exists.
        CmbDrives.Text = "c:\"

    End Sub

    ''' <summary>
    ''' Rebuilds the list for one folder: folders first with ImageIndex 1, then files with shell
    ''' icons. DeleteFiles and CFtpLvSortOrder both treat ImageIndex 1 as the folder mark.
    ''' </summary>
    Public Function ListFiles(ByVal StrPath As String, ByVal DstListView As System.Windows.Forms.ListView, ByVal Parent As FrmScheduler)

        Dim IFiles, IFolders As Long
        Dim ICnt As Integer
        Dim DFileDateTime As DateTime
        Dim StrFile, StrFolder As String

        Dim DSize, DTotalSize As Double
        Dim LviewFiles() As ListViewItem

        If Directory.Exists(StrPath) = False Then
            MessageBox.Show("Disk not available", "MELDEMEX", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The list's Tag holds the last folder shown, so the combo falls back to its first
            ' three characters: "E:\Data" gives "E:\".
            If CStr(Parent.LvLocal.Tag) <> "" Then
                Parent.CmbLocal.Text = CStr(Parent.LvLocal.Tag).Substring(0, 3)
            End If

            Exit Function
        End If

        ' UBound is the entry count minus one and ReDim takes an upper bound. So 5 entries give
        ' slots 0 to 4, and an empty folder gives an empty array.
        ReDim LviewFiles(UBound(Directory.GetFileSystemEntries(StrPath)))

        ' Images 0 to 2 are copied from ILFiles so they keep fixed indices. Every icon GetIcon
        ' adds lands after them, so a file row's ImageIndex is 3 or more.
        Parent.ILImageFiles.Images.Clear()

        For ICnt = 0 To 2
            Parent.ILImageFiles.Images.Add(Parent.ILFiles.Images.Item(ICnt))
        Next

        ICnt = 0
        For Each StrFolder In Directory.GetDirectories(StrPath)

            LviewFiles(ICnt) = New ListViewItem(Path.GetFileName(StrFolder))
            LviewFiles(ICnt).Tag = Path.GetFullPath(StrFolder)
            ' Folders show "0" as their size so the size column still parses as a number when
            ' sorted.
            LviewFiles(ICnt).SubItems.Add("0")

            Try
                ' If the creation time can't be read, the row keeps only name and size, with no
                ' date column.
                DFileDateTime = Directory.GetCreationTime(StrFolder)
                LviewFiles(ICnt).SubItems.Add(DFileDateTime.ToString("MM/dd/yyyy  HH:mm"))

            Catch ex As Exception

            End Try


            LviewFiles(ICnt).ImageIndex = 1
            ICnt += 1
        Next

        IFolders = ICnt

        For Each StrFile In Directory.GetFiles(StrPath)

            LviewFiles(ICnt) = New ListViewItem(Path.GetFileName(StrFile))
            LviewFiles(ICnt).Tag = StrFile
            ' FileLen gives the length in bytes, and DTotalSize sums it for the status bar.
            DSize = FileLen(StrFile)

            LviewFiles(ICnt).SubItems.Add(DSize)
            DTotalSize += DSize

            Try
                DFileDateTime = File.GetCreationTime(StrFile)
                LviewFiles(ICnt).SubItems.Add(DFileDateTime.ToString("MM/dd/yyyy  HH:mm"))

            Catch

            End Try

            ' Uses the per-file overload, so each file adds a new image even when file types
            ' repeat.
            LviewFiles(ICnt).ImageIndex = GetIcon(Parent.ILImageFiles, StrFile)
            ICnt += 1
        Next

        IFiles = ICnt - IFolders

        Try

            ' The watcher is paused while the list is rebuilt and is pointed at the new folder
            ' afterwards. The Try blocks let the refresh go on if the watcher rejects either step.
            Parent.FSWatch.EnableRaisingEvents = False

        Catch

        End Try

        DstListView.BeginUpdate()
        DstListView.Items.Clear()
        ' An empty folder skips AddRange and leaves the cleared list.
        If ICnt > 0 Then

            DstListView.Items.AddRange(LviewFiles)

        End If
        ' Kept so a later failed listing can fall back to this folder's drive.
        DstListView.Tag = Path.GetFullPath(StrPath)

        ' For example, 2 folders and files of 100, 200 and 700 bytes read "Total: 2 Folder(s) and
        ' 3 File(s) with 1000 bytes".
        Parent.SBLocal.Panels(0).Text = "Total: " & IFolders & " Folder(s) and " & IFiles & " File(s) with " & DTotalSize & " bytes"
        DstListView.EndUpdate()

        Parent.SetSelectedString(DstListView, Parent.SBPLocalSelected, Parent.SBPLocal)

        Try
            Parent.FSWatch.Path = Path.GetFullPath(StrPath)
            Parent.FSWatch.EnableRaisingEvents = True

        Catch

        End Try

    End Function
    ''' <summary>
    ''' Asks once, then deletes each selected row's path from its Tag. ImageIndex above 1 is a file,
    ''' 1 is a folder removed with all its contents, and 0 is skipped. An exception from a delete
    ''' leaves the function, so later rows are not processed.
    ''' </summary>
    Public Function DeleteFiles(ByVal SelectedItems As ListView.SelectedListViewItemCollection, ByVal Parent As FrmScheduler)

        Dim LvItem As ListViewItem
        Dim dirInfo As IO.DirectoryInfo
        Dim fileInfo As FileInfo
        Dim strFileName As String
        Dim strMsg As String

        strMsg = "Are you sure you want to permanently delete the selected items?"

        If MsgBox(strMsg, vbQuestion + vbYesNo, "Delete") = MsgBoxResult.No Then Exit Function

        For Each LvItem In SelectedItems

            strFileName = LvItem.Tag
            If LvItem.ImageIndex > 1 Then

                fileInfo = New FileInfo(strFileName)
                fileInfo.Delete()

            ElseIf LvItem.ImageIndex = 1 Then

                dirInfo = New IO.DirectoryInfo(strFileName)
                dirInfo.Delete(True)

            End If

        Next
    End Function

    ''' <summary>
    ''' Renames within the same parent: "C:\a\x.txt" with "y.txt" becomes "C:\a\y.txt". On Error
    ''' Resume Next makes any failure silent, and a path that is neither a file nor a folder does
    ''' nothing.
    ''' </summary>
    Public Function Rename(ByVal StrSource As String, ByVal StrName As String)

        On Error Resume Next

        If File.Exists(StrSource) Then

            StrName = Path.Combine(New FileInfo(StrSource).Directory.ToString(), StrName)
            FileSystem.Rename(StrSource, StrName)

        ElseIf Directory.Exists(StrSource) Then

            StrName = Path.Combine(Directory.GetParent(StrSource).ToString(), StrName)
            FileSystem.Rename(StrSource, StrName)

        End If

    End Function

    ''' <summary>
    ''' Appends the small shell icon of a real file and returns its index. No cache is used, so each
    ''' call grows the list by one image.
    ''' </summary>
    Public Function GetIcon(ByVal imageList1 As ImageList, ByVal FileName As String) As Integer

        Dim ShInfo As SHFILEINFO = New SHFILEINFO
        Dim flag As IntPtr
        Dim index As Integer = -1

        Try
            ' Pre-filled to the declared fixed lengths so the marshalled buffers have the sizes
            ' the structure states.
            ShInfo.szDisplayName = New String(Chr(0), 260)
            ShInfo.szTypeName = New String(Chr(0), 80)

            flag = SHGetFileInfo(FileName, 0, ShInfo, Runtime.InteropServices.Marshal.SizeOf(ShInfo), SHGFI_ICON Or SHGFI_SMALLICON)

            Dim myicon As Icon
            myicon = Icon.FromHandle(ShInfo.hIcon)

            imageList1.Images.Add(myicon)
            ' The list keeps its own copy of the icon, so the shell's handle is released.
            DestroyIcon(ShInfo.hIcon)
            ' The new image is the last one, so its index is Count minus one.
            index = imageList1.Images.Count - 1

        Catch ex As Exception
            CFtpLog.LogMessage(ex.Message, "GetIcon")
            ' Without shell32 (not on Windows) a blank placeholder stands for the file's icon.
            If index = -1 Then imageList1.Images.Add(New Bitmap(imageList1.ImageSize.Width, imageList1.ImageSize.Height)) : index = imageList1.Images.Count - 1
        End Try
        Return index

    End Function
    ''' <summary>
    ''' Works like the per-file overload but is keyed by extension, with the caller's collection as
    ''' cache, so a hit skips the shell. The collection is passed ByVal, so one created here for a
    ''' Nothing argument is lost on return and caches nothing.
    ''' </summary>
    Public Function GetIcon(ByVal fileextension As String, ByVal imageList1 As ImageList, ByVal Icon_Collection As Collection) As Integer

        Dim StrTempFile As String
        Dim ShInfo As SHFILEINFO = New SHFILEINFO
        Dim flag As IntPtr
        Dim index As Integer = -1

        Try
            ShInfo.szDisplayName = New String(Chr(0), 260)
            ShInfo.szTypeName = New String(Chr(0), 80)
            If Icon_Collection Is Nothing Then
                Icon_Collection = New Collection
            End If

            If Icon_Collection.Count > 0 Then
                Try
                    ' Collection.Item throws for an unknown key, and the empty Catch turns that
                    ' into a miss with index still -1.
                    index = Icon_Collection.Item(fileextension)
                Catch
                End Try
            End If

            If index = -1 Then

                ' The shell needs a path, so an empty file is made in the temp folder: ".pdf"
                ' gives "Tmp.pdf". Later calls reuse it.
                StrTempFile = Path.Combine(Path.GetTempPath, "Tmp" + fileextension)
                If File.Exists(StrTempFile) = False Then
                    File.Create(StrTempFile).Close()
                End If

                flag = SHGetFileInfo(StrTempFile, 0, ShInfo, Runtime.InteropServices.Marshal.SizeOf(ShInfo), SHGFI_ICON Or SHGFI_SMALLICON)

                Dim myicon As Icon
                myicon = Icon.FromHandle(ShInfo.hIcon)

                imageList1.Images.Add(myicon)
                ' The list keeps its own copy of the icon, so the shell's handle is released.
                DestroyIcon(ShInfo.hIcon)
                index = imageList1.Images.Count - 1
                ' Keyed by extension, so the next ".pdf" lookup returns this index directly.
                Icon_Collection.Add(index, fileextension)

            End If

        Catch ex As Exception
            CFtpLog.LogMessage(ex.Message, "GetIcon")
            ' Without shell32 (not on Windows) a blank placeholder stands for the file's icon.
            If index = -1 Then imageList1.Images.Add(New Bitmap(imageList1.ImageSize.Width, imageList1.ImageSize.Height)) : index = imageList1.Images.Count - 1
        End Try
        Return index

    End Function

    ''' <summary>
    ''' Works like the overload above but caches in the module's IconCollection, which every caller
    ''' shares for the program's lifetime.
    ''' </summary>
    Public Function GetIcon(ByVal fileextension As String, ByVal imageList1 As ImageList) As Integer

        Dim StrTempFile As String
        Dim ShInfo As SHFILEINFO = New SHFILEINFO
        Dim flag As IntPtr
        Dim index As Integer = -1

        Try
            ShInfo.szDisplayName = New String(Chr(0), 260)
            ShInfo.szTypeName = New String(Chr(0), 80)
            If IconCollection Is Nothing Then
                IconCollection = New Collection
            End If

            If IconCollection.Count > 0 Then
                Try
                    index = IconCollection.Item(fileextension)
                Catch
                End Try
            End If

            If index = -1 Then

                StrTempFile = Path.Combine(Path.GetTempPath, "Tmp" + fileextension)
                If File.Exists(StrTempFile) = False Then
                    File.Create(StrTempFile).Close()
                End If

                flag = SHGetFileInfo(StrTempFile, 0, ShInfo, Runtime.InteropServices.Marshal.SizeOf(ShInfo), SHGFI_ICON Or SHGFI_SMALLICON)

                Dim myicon As Icon
                myicon = Icon.FromHandle(ShInfo.hIcon)

                imageList1.Images.Add(myicon)
                ' The list keeps its own copy of the icon, so the shell's handle is released.
                DestroyIcon(ShInfo.hIcon)
                index = imageList1.Images.Count - 1
                IconCollection.Add(index, fileextension)

            End If

        Catch ex As Exception
            CFtpLog.LogMessage(ex.Message, "GetIcon")
            ' Without shell32 (not on Windows) a blank placeholder stands for the file's icon.
            If index = -1 Then imageList1.Images.Add(New Bitmap(imageList1.ImageSize.Width, imageList1.ImageSize.Height)) : index = imageList1.Images.Count - 1
        End Try
        Return index

    End Function
    ''' <summary>
    ''' GetTransferStatus deletes the file as it reads it. So the stored table is loaded, extended
    ''' with these two rows and written back whole in one step.
    ''' </summary>
    Public Sub SaveTransferStatus(ByVal item As ListViewItem, ByVal item1 As ListViewItem)
        Try
            If item Is Nothing Then Exit Sub
            Dim Dictionary As System.Collections.Hashtable = Nothing
            If GetTransferStatus(Dictionary) = False Then
                Dictionary = New System.Collections.Hashtable
            End If

            ' Keys are running counts: an empty table gets 0 and 1, and the next call gets 2 and
            ' 3, keeping rows in pairs.
            Dictionary.Add(Dictionary.Count, item)
            Dictionary.Add(Dictionary.Count, item1)

            Using fsDirectory As New FileStream(IO.Path.Combine(IO.Path.GetTempPath(), "TransferStatus.dat"), FileMode.OpenOrCreate, FileAccess.Write)
                ' OpenOrCreate keeps the old bytes, so the length is cut to zero before the new
                ' table is written.
                fsDirectory.SetLength(0)
                Dim formater As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                formater.Serialize(fsDirectory, Dictionary)
            End Using
        Catch ex As Exception
            CFtpLog.LogMessage("Could not store the tranfer status" & ex.Message, "SaveTransferStatus")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the table and deletes the file, so each saved state is read once. Returns True only
    ''' after a successful read. A missing file or failed read leaves items Nothing and returns the
    ''' default False, and a failed read keeps the file.
    ''' </summary>
    Public Function GetTransferStatus(ByRef items As System.Collections.Hashtable) As Boolean
        Try
            items = Nothing
            If File.Exists(IO.Path.Combine(IO.Path.GetTempPath(), "TransferStatus.dat")) Then
                Using fsDirectory As New FileStream(IO.Path.Combine(IO.Path.GetTempPath(), "TransferStatus.dat"), FileMode.Open, FileAccess.Read)
                    Dim formater As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    items = CType(formater.Deserialize(fsDirectory), System.Collections.Hashtable)
                End Using
                File.Delete(IO.Path.Combine(IO.Path.GetTempPath(), "TransferStatus.dat"))
                Return True
            End If
        Catch ex As Exception
            CFtpLog.LogMessage("Could not get the tranfer status - " & ex.Message, "GetTransferStatus")
        End Try
    End Function
    ' The image lists' art is not in the .resx files (blank placeholders): fills a list with blank images
    ' up to the number of images the code indexes.
    Public Sub FillImageList(ByVal List As ImageList, ByVal Count As Integer)
        ' Adds blanks until Count is reached: one image with Count 3 gets two more. A list already
        ' at Count is left alone.
        While List.Images.Count < Count
            List.Images.Add(New Bitmap(List.ImageSize.Width, List.ImageSize.Height))
        End While
    End Sub
End Module
