' Stores a tree of FTP bookmarks in the per-user settings store through GetSetting and
' SaveSetting, under the application name CFTP with one section per bookmark name. A section's
' Type is 0 for a directory, whose Value lists child names each ending in CrLf, or 1 for a site
' holding connection fields. GetBookmarks rebuilds the tree recursively from the root section into
' CBookmarkDirectory and CBookmarkSite objects. ExportBookmarks serialises that tree into an
' encrypted file and ImportBookmarks reads one back, while CreateBookmarkDirectory and
' CreateBookmarkSite write a tree into the store. Because sections are keyed by name alone, a name
' can exist only once in the whole tree.
Imports System.Runtime.Serialization.Formatters.Binary
Imports CFtpLibrary2
<Serializable()> _
Public MustInherit Class CBookmarks
    Public Const BOOKMARK_ROOT_NAME As String = "Bookmarks"
    ''' <summary>
    ''' Appends name to the parent's Value list, e.g. a parent Value of "A" &amp; CrLf plus name B
    ''' gives "A" &amp; CrLf &amp; "B" &amp; CrLf; duplicates are not checked. With an empty parent
    ''' it only initialises the root section, and only when name matches BOOKMARK_ROOT_NAME ignoring
    ''' case; any other name is ignored.
    ''' </summary>
    Private Shared Sub Addbookmark(ByVal parent As String, ByVal name As String)
        Dim lstr_value As String
        If parent <> "" Then
            lstr_value = GetSetting("CFTP", parent, "Value", "")
            lstr_value = lstr_value & name & vbCrLf
            SaveSetting("CFTP", parent, "Value", lstr_value)
        Else
            If name.ToLower = BOOKMARK_ROOT_NAME.ToLower Then
                SaveSetting("CFTP", name, "Type", "0")
                SaveSetting("CFTP", name, "Value", "")
            End If
        End If
    End Sub
    Public Shared Function GetBookmarks() As CBookmarkDirectory
        Return GetBookmarks("")
    End Function
    ''' <summary>
    ''' An empty name stands for the root. Missing sections read as empty strings, so the result is
    ''' an empty directory rather than Nothing.
    ''' </summary>
    Public Shared Function GetBookmarks(ByVal name As String) As CBookmarkDirectory
        If name = "" Then
            name = BOOKMARK_ROOT_NAME
        End If
        Dim lstr_type As String
        Dim Dir As CBookmarkDirectory
        Dim lstr_bookmark As String
        Dim lstr_value As String
        Dim Bookmarks As String()
        lstr_type = GetSetting("CFTP", name, "Type", "")
        Dir = New CBookmarkDirectory
        Dir.name = name
        lstr_value = GetSetting("CFTP", name, "Value", "")
        ' The trailing CrLf leaves a last empty element, e.g. "A", "B", "", which the check below
        ' skips.
        Bookmarks = Split(lstr_value, vbCrLf)
        For Each lstr_bookmark In Bookmarks
            If lstr_bookmark <> "" Then
                lstr_type = GetSetting("CFTP", lstr_bookmark, "Type", "")
                ' Type 0 marks a child directory, read by recursion; other values are read as
                ' sites.
                If lstr_type = 0 Then
                    Dim DirBm As CBookmarkDirectory
                    DirBm = GetBookmarks(lstr_bookmark)
                    Dir.AddDirectory(DirBm)
                Else
                    Dim Site As CBookmarkSite
                    Site = New CBookmarkSite()
                    Site.name = lstr_bookmark
                    Site.Host = GetSetting("CFTP", lstr_bookmark, "HOST", "")
                    Dim lstr_port As String
                    lstr_port = GetSetting("CFTP", lstr_bookmark, "PORT", "")
                    ' A missing or non-numeric port leaves Port at 0.
                    If IsNumeric(lstr_port) Then
                        Site.Port = CInt(lstr_port)
                    End If
                    Site.Username = GetSetting("CFTP", lstr_bookmark, "USERNAME", "")
                    Site.Password = GetSetting("CFTP", lstr_bookmark, "PASSWORD", "")
                    Site.Startup = GetSetting("CFTP", lstr_bookmark, "STARTUP", "")
                    Site.ServerType = GetSetting("CFTP", lstr_bookmark, "SERVERTYPE", "")
                    ' Stored as the text of CStr(Boolean), so CBool reads back what
                    ' CreateBookmarkSite wrote.
                    Site.Encrypt = CBool(GetSetting("CFTP", lstr_bookmark, "ENCRYPT", "False"))
                    Site.Decrypt = CBool(GetSetting("CFTP", lstr_bookmark, "DECRYPT", "False"))
                    Site.EncOrDecPass = GetSetting("CFTP", lstr_bookmark, "ENCORDECPASS", "")
                    ' Only this field goes through the crypto object; CreateBookmarkSite encrypts
                    ' it with the same key on write.
                    If Site.EncOrDecPass <> "" Then Site.EncOrDecPass = CBookmarkSite.EncOrDecObj.DecryptString(Site.EncOrDecPass, "<encryption-key>")
                    Site.IsAnonymous = GetSetting("CFTP", lstr_bookmark, "ISANONYMOUS", "False")
                    Site.Comments = GetSetting("CFTP", lstr_bookmark, "COMMENTS", "")
                    Dir.AddSite(Site)
                End If
            End If
        Next
        Return Dir
    End Function
    ''' <summary>
    ''' Writes the whole tree from the root as an encrypted BinaryFormatter file. If reading the
    ''' registry, opening or writing the file throws, the error is logged and the result is False.
    ''' </summary>
    Public Shared Function ExportBookmarks(ByVal filepath As String) As Boolean
        Try
            Dim formatter As BinaryFormatter
            formatter = New BinaryFormatter()
            Dim Bookmarks As CBookmarkDirectory
            Bookmarks = GetBookmarks()
            If Not Bookmarks Is Nothing Then
                Dim stream As System.IO.FileStream
                ' OpenOrCreate does not shorten an existing file, so SetLength(0) drops old bytes
                ' that a shorter export would otherwise leave after the new data.
                stream = New System.IO.FileStream(filepath, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                stream.SetLength(0)
                Try
                    Dim cryptoStream As System.Security.Cryptography.CryptoStream
                    cryptoStream = Common.CCryptography.GetEncryptedOutStream(stream)
                    formatter.Serialize(cryptoStream, Bookmarks)
                    ' Writes the last padded block; without it the file would end short and fail
                    ' to decrypt.
                    cryptoStream.FlushFinalBlock()
                Catch ex As Exception
                    Common.CFtpLog.LogMessage(ex.Message, "ExportBookmarks")
                    Return False
                Finally
                    ' Runs before either Return, so the file is closed on both success and
                    ' failure.
                    stream.Close()
                End Try
                Return True
            End If
        Catch ex As Exception
            Common.CFtpLog.LogMessage(ex.Message, "ExportBookmarks")
        End Try
    End Function
    ''' <summary>
    ''' Returns the deserialised tree, or Nothing after logging when the file cannot be opened,
    ''' decrypted or read. It writes nothing to the settings store.
    ''' </summary>
    Public Shared Function ImportBookmarks(ByVal filepath As String) As CBookmarkDirectory
        Try
            Dim formatter As BinaryFormatter
            formatter = New BinaryFormatter()
            ' Limits which types the file may name; see BookmarkBinder.
            formatter.Binder = New BookmarkBinder()
            Dim stream As System.IO.FileStream
            stream = New System.IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)
            Try
                Dim cryptoStream As System.Security.Cryptography.CryptoStream
                cryptoStream = Common.CCryptography.GetDecryptedInStream(stream)
                Return CType(formatter.Deserialize(cryptoStream), CBookmarkDirectory)
            Catch ex As Exception
                Common.CFtpLog.LogMessage(ex.Message, "ImportBookmarks")
            Finally
                stream.Close()
            End Try
        Catch ex As Exception
            Common.CFtpLog.LogMessage(ex.Message, "ImportBookmarks")
        End Try
    End Function
    Private NotInheritable Class BookmarkBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Returning Nothing lets the formatter load the type by its default rules, so the two
        ''' bookmark classes and arrays of them, after "[]" is stripped, pass. Other type names
        ''' throw, and ImportBookmarks logs the error and returns Nothing.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim lstr_type As String = typeName.Replace("[]", "")
            If lstr_type = GetType(CBookmarkDirectory).FullName Or lstr_type = GetType(CBookmarkSite).FullName Then
                Return Nothing
            End If
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in bookmark file: " & typeName)
        End Function
    End Class
    ''' <summary>
    ''' A missing Type value reads as the sentinel -1, meaning no section has that name.
    ''' </summary>
    Public Shared Function IsBookmarkExists(ByVal name As String) As Boolean
        Dim type As String
        type = GetSetting("CFTP", name, "Type", "-1")
        Return type <> "-1"
    End Function
    ''' <summary>
    ''' 0 marks a directory and 1 a site; a missing section reads as -1 and gives False.
    ''' </summary>
    Public Shared Function IsBookmarkDirectory(ByVal name As String) As Boolean
        Dim type As Integer
        type = CType(GetSetting("CFTP", name, "Type", "-1"), Integer)
        If (type = 0) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function IsBookmarkSite(ByVal name As String) As Boolean
        Dim type As Integer
        type = CType(GetSetting("CFTP", name, "Type", "-1"), Integer)
        If (type = 1) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes a new site section and links it under parent. If the name already exists as a site or
    ''' directory, nothing is written and the result is False.
    ''' </summary>
    Public Shared Function CreateBookmarkSite(ByVal parent As String, ByVal site As CBookmarkSite) As Boolean
        Dim lstr_name As String
        lstr_name = site.name
        If Not IsBookmarkExists(lstr_name) Then
            Addbookmark(parent, lstr_name)
            SaveSetting("CFTP", lstr_name, "Type", "1")
            SaveSetting("CFTP", lstr_name, "HOST", site.Host)
            SaveSetting("CFTP", lstr_name, "PORT", CStr(site.Port))
            SaveSetting("CFTP", lstr_name, "USERNAME", site.Username)
            SaveSetting("CFTP", lstr_name, "PASSWORD", site.Password)
            SaveSetting("CFTP", lstr_name, "STARTUP", site.Startup)
            SaveSetting("CFTP", lstr_name, "SERVERTYPE", site.ServerType)
            SaveSetting("CFTP", lstr_name, "ENCRYPT", CStr(site.Encrypt))
            SaveSetting("CFTP", lstr_name, "DECRYPT", CStr(site.Decrypt))
            SaveSetting("CFTP", lstr_name, "ENCORDECPASS", CBookmarkSite.EncOrDecObj.EncryptString(site.EncOrDecPass, "<encryption-key>"))
            SaveSetting("CFTP", lstr_name, "ISANONYMOUS", site.IsAnonymous)
            SaveSetting("CFTP", lstr_name, "COMMENTS", site.Comments)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Merges directory into the store under parent. An existing directory section is reused, so
    ''' only missing children are added. Returns False when the name belongs to a site, in which
    ''' case no children are written, or when any child could not be created. The loops keep going
    ''' after a failure, so the other children are still written.
    ''' </summary>
    Public Shared Function CreateBookmarkDirectory(ByVal parent As String, ByVal directory As CBookmarkDirectory) As Boolean
        Dim lstr_name As String
        Dim bok_site As CBookmarkSite
        Dim bok_dir As CBookmarkDirectory
        Dim l_suceses As Boolean = True
        lstr_name = directory.name
        If Not IsBookmarkExists(lstr_name) Then
            Addbookmark(parent, lstr_name)
            SaveSetting("CFTP", lstr_name, "Type", "0")
            SaveSetting("CFTP", lstr_name, "Value", "")
        End If
        ' Checked after the create step so that a name already taken by a site stops the recursion
        ' here.
        l_suceses = IsBookmarkDirectory(lstr_name)
        If l_suceses Then
            If Not directory.sites Is Nothing Then
                For Each bok_site In directory.sites
                    If Not CreateBookmarkSite(lstr_name, bok_site) Then
                        l_suceses = False
                    End If
                Next
            End If
            If Not directory.Directories Is Nothing Then
                For Each bok_dir In directory.Directories
                    If Not CreateBookmarkDirectory(lstr_name, bok_dir) Then
                        l_suceses = False
                    End If
                Next
            End If
        End If
        Return l_suceses
    End Function
End Class
<Serializable()> _
Public Class CBookmarkDirectory
    Public name As String
    Public parent As String = ""
    Public sites() As CBookmarkSite = Nothing
    Public Directories() As CBookmarkDirectory = Nothing
    ''' <summary>
    ''' Grows the array by one on each call: Nothing becomes one slot at index 0, then two slots
    ''' with the new site at index 1. It also sets the site's parent to this directory's name.
    ''' </summary>
    Public Sub AddSite(ByVal site As CBookmarkSite)
        If sites Is Nothing Then
            ReDim sites(0)
        Else
            ReDim Preserve sites(UBound(sites) + 1)
        End If
        site.parent = name
        sites(UBound(sites)) = site
    End Sub
    ''' <summary>
    ''' Same growth as AddSite, for child directories.
    ''' </summary>
    Public Sub AddDirectory(ByVal directory As CBookmarkDirectory)
        If Directories Is Nothing Then
            ReDim Directories(0)
        Else
            ReDim Preserve Directories(UBound(Directories) + 1)
        End If
        directory.parent = name
        Directories(UBound(Directories)) = directory
    End Sub
End Class
<Serializable()> _
Public Class CBookmarkSite
    Public name As String
    Public parent As String = ""
    Public Host As String
    Public Port As Integer
    Public Username As String
    Public Password As String
    Public Startup As String
    Public ServerType As String
    Public IsAnonymous As String
    Public Comments As String
    Public Encrypt As Boolean
    Public Decrypt As Boolean
    Public EncOrDecPass As String = ""
    ''' <summary>
    ''' Shared, so BinaryFormatter does not serialise it with each site; one instance serves every
    ''' read and write of EncOrDecPass.
    ''' </summary>
    Public Shared EncOrDecObj As New Ftp_Corecrypto.clsCoreCrypto
End Class
