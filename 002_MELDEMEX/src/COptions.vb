' Keeps the FTP tool's settings in the per-user Visual Basic registry store through GetSetting and
' SaveSetting, every key under the "CFTP" application name. Getters read the store again on every
' access and fall back to a constant default when a key is missing, and for most numeric values
' also when the text is not numeric. There is no caching, so a setter's write shows up on the next
' read. Alongside the settings are admin password prompts, SMTP mail, list view matching and a
' background connection test that reports its status on a label.
Imports CFtpLibrary2.Common
Imports CFtpLibrary2.Common.CFtpLog

Public Class COptions
End Class
''' <summary>
''' Each connection value has its own section, always under the key "VALUE". A getter passes its
''' Int32 default to GetSetting, which turns it into text, and then checks the result with
''' IsNumeric, so a hand-edited non-numeric entry also yields the default.
''' </summary>
Public Class CConnectionSettings
    Const DEF_CON_TIMEOUT As Int32 = 900
    Const DEF_CON_IDLETIMEOUT As Int32 = 30
    Const DEF_CON_DELAYLOGINRETRY As Int32 = 5
    Const DEF_CON_LOGINATTEMPTS As Int32 = 5
    Const DEF_CON_TRANSFERACTION As Int32 = 0
    Const DEF_CON_KEEPALIVETIME As Int32 = 15

    ''' <summary>
    ''' Scratch string that all getters of this class share; it holds only the most recent raw
    ''' registry text and carries nothing from one call to the next.
    ''' </summary>
    Private Shared m_RegValue As String

    ''' <summary>
    ''' Example: with no "CTO" entry, GetSetting returns "900", which is numeric, so the result is
    ''' 900; a stored "abc" also gives 900.
    ''' </summary>
    Public Shared Property ConnectionTimeOut() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "CTO", "VALUE", DEF_CON_TIMEOUT)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return DEF_CON_TIMEOUT
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "CTO", "VALUE", Value)
        End Set
    End Property
    ''' <summary>
    ''' Follows the same pattern as ConnectionTimeOut but keeps the raw text in a local instead of
    ''' the shared scratch field.
    ''' </summary>
    Public Shared Property IdleTimeOut() As Int32
        Get
            Dim TempValue As String
            TempValue = GetSetting("CFTP", "IDLTO", "VALUE", DEF_CON_IDLETIMEOUT)
            If IsNumeric(TempValue) = True Then
                Return CInt(TempValue)
            Else
                Return DEF_CON_IDLETIMEOUT
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "IDLTO", "VALUE", Value)
        End Set
    End Property
    Public Shared Property DelayLoginRetry() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "DLR", "VALUE", DEF_CON_DELAYLOGINRETRY)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return DEF_CON_DELAYLOGINRETRY
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "DLR", "VALUE", Value)
        End Set
    End Property
    Public Shared Property LoginAttempts() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "TLA", "VALUE", DEF_CON_LOGINATTEMPTS)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return DEF_CON_LOGINATTEMPTS
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "TLA", "VALUE", Value)
        End Set
    End Property
    ''' <summary>
    ''' Only a stored value equal to "TRUE", ignoring case, returns True. The default False becomes
    ''' the text "False", so a missing key reads as False, and SaveSetting writes the Boolean in its
    ''' string form.
    ''' </summary>
    Public Shared Property IsKeepAlive() As Boolean
        Get
            m_RegValue = GetSetting("CFTP", "KEEPALIVE", "VALUE", False)
            If m_RegValue.ToUpper = "TRUE" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            SaveSetting("CFTP", "KEEPALIVE", "VALUE", Value)
        End Set
    End Property
    Public Shared Property KeepAliveTime() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "KEEPALIVETIME", "VALUE", DEF_CON_KEEPALIVETIME)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return DEF_CON_KEEPALIVETIME
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "KEEPALIVETIME", "VALUE", Value)
        End Set
    End Property
    ''' <summary>
    ''' Shares the "TRANSFERACTION" section with CFileTransferType, which stores TRANSFERTYPE and
    ''' SHOWHIDDEN next to this property's "VALUE" key, so the three never overwrite each other.
    ''' </summary>
    Public Shared Property TrasferAction() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "TRANSFERACTION", "VALUE", DEF_CON_TRANSFERACTION)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return DEF_CON_TRANSFERACTION
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "TRANSFERACTION", "VALUE", Value)
        End Set
    End Property
End Class
Public Class CFileTransferType
    Const TYPE_ASCII As String = "A"
    Const TYPE_BINARY As String = "I"
    ''' <summary>
    ''' "A" and "I" are the FTP TYPE codes for ASCII and image (binary) transfers. The getter
    ''' converts the stored string to Char, which keeps its first character, so a saved "I" reads
    ''' back as 'I'.
    ''' </summary>
    Public Shared Property TransferType() As Char
        Get
            Return CType(GetSetting("CFTP", "TRANSFERACTION", "TRANSFERTYPE", TYPE_ASCII), Char)
        End Get
        Set(ByVal Value As Char)
            SaveSetting("CFTP", "TRANSFERACTION", "TRANSFERTYPE", CStr(Value))
        End Set
    End Property
    ''' <summary>
    ''' There is no fallback check here: CBool accepts "True", "False" and numeric text, and any
    ''' other stored text throws when the property is read.
    ''' </summary>
    Public Shared Property ShowHiddenFiles() As Boolean
        Get
            Return CBool(GetSetting("CFTP", "TRANSFERACTION", "SHOWHIDDEN", False))
        End Get
        Set(ByVal Value As Boolean)
            SaveSetting("CFTP", "TRANSFERACTION", "SHOWHIDDEN", Value.ToString())
        End Set
    End Property
End Class
''' <summary>
''' Log paths and flags share the "LogPaths" section. Path getters default to an empty string, and
''' flag getters parse the text with CBool, so stored flag text must be Boolean or numeric.
''' </summary>
Public Class CLogSettings
    Public Shared Function GetLog_TMUpload() As String
        Return GetSetting("CFTP", "LogPaths", "TMUpload", "")
    End Function
    Public Shared Function GetLog_Download() As String
        Return GetSetting("CFTP", "LogPaths", "Download", "")
    End Function
    Public Shared Function GetLog_Upload() As String
        Return GetSetting("CFTP", "LogPaths", "Upload", "")
    End Function
    Public Shared Function GetNoLog4Downlaod() As Boolean
        Dim StrValue As String = GetSetting("CFTP", "LogPaths", "NoLog4Download", "FALSE")
        Return CBool(StrValue)
    End Function
    Public Shared Function GetNoLog4Upload() As Boolean
        Dim StrValue As String = GetSetting("CFTP", "LogPaths", "NoLog4Upload", "FALSE")
        Return CBool(StrValue)
    End Function
    Public Shared Function GetUseTMUpload() As Boolean
        Dim StrValue As String = GetSetting("CFTP", "LogPaths", "UseTMUpload", "TRUE")
        Return CBool(StrValue)
    End Function
    ''' <summary>
    ''' Returns the current record number and stores the next one in the same call. Example: with no
    ''' entry it reads "1", saves "2" and returns 1, so the next call returns 2. Non-numeric stored
    ''' text makes CInt throw before anything is saved.
    ''' </summary>
    Public Shared Function GetNextRecNumber() As Integer
        Dim StrValue As String = GetSetting("CFTP", "LogPaths", "RecNumber", "1")
        SaveSetting("CFTP", "LogPaths", "RecNumber", (CInt(StrValue) + 1).ToString)
        Return CInt(StrValue)
    End Function
    ''' <summary>
    ''' Overwrites the counter, so the next GetNextRecNumber call returns exactly No.
    ''' </summary>
    Public Shared Sub SetNextRecNumber(ByVal No As Integer)
        SaveSetting("CFTP", "LogPaths", "RecNumber", CStr(No))
    End Sub
    ''' <summary>
    ''' The flag strings are saved exactly as given; GetNoLog4Downlaod and GetNoLog4Upload later
    ''' pass them to CBool. The TMUpload and UseTMUpload keys are not written here.
    ''' </summary>
    Public Shared Sub SetLogs(ByVal DownloadLog As String, _
    ByVal UploadLog As String, ByVal NoLog4Download As String, ByVal NoLog4Upload As String)
        SaveSetting("CFTP", "LogPaths", "Download", DownloadLog)
        SaveSetting("CFTP", "LogPaths", "Upload", UploadLog)
        SaveSetting("CFTP", "LogPaths", "NoLog4Download", NoLog4Download)
        SaveSetting("CFTP", "LogPaths", "NoLog4Upload", NoLog4Upload)
    End Sub
End Class
Public Class CFireWallSettings
    Const DEF_FW_PASVMODE As Boolean = False
    Const DEF_FW_PROXYMODE As Boolean = False
    Const DEF_FW_PROXYHOST As String = ""
    Const DEF_FW_PROXYPORT As String = ""

    Private Shared m_RegValue As String

    ''' <summary>
    ''' The default is the Boolean False, which GetSetting turns into "False". That text is not
    ''' numeric, so a missing key falls through to the explicit 0 rather than to the constant.
    ''' ProxyMode reads the same way.
    ''' </summary>
    Public Shared Property PasvMode() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "PASV", "VALUE", DEF_FW_PASVMODE)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "PASV", "VALUE", Value)
        End Set
    End Property
    Public Shared Property ProxyMode() As Int32
        Get
            m_RegValue = GetSetting("CFTP", "PROXY", "VALUE", DEF_FW_PROXYMODE)
            If IsNumeric(m_RegValue) = True Then
                Return CInt(m_RegValue)
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Int32)
            SaveSetting("CFTP", "PROXY", "VALUE", Value)
        End Set
    End Property
    ''' <summary>
    ''' Host and port are stored as raw strings, empty when unset, and are neither parsed nor
    ''' range-checked here.
    ''' </summary>
    Public Shared Property ProxyHost() As String
        Get
            m_RegValue = GetSetting("CFTP", "PROXY", "HOST", DEF_FW_PROXYHOST)
            Return m_RegValue
        End Get
        Set(ByVal Value As String)
            SaveSetting("CFTP", "PROXY", "HOST", Value)
        End Set
    End Property
    Public Shared Property ProxyPort() As String
        Get
            m_RegValue = GetSetting("CFTP", "PROXY", "PORT", DEF_FW_PROXYPORT)
            Return m_RegValue
        End Get
        Set(ByVal Value As String)
            SaveSetting("CFTP", "PROXY", "PORT", Value)
        End Set
    End Property
End Class
Public Class CAdministratorSettings
    Const DEF_AS_PASSWORD As String = ""
    Const DEF_AS_EMAILID As String = ""
    Const DEF_AS_SMTPSERVER As String = ""
    Const DEF_AS_NOTIFYFAILURES As String = "0"

    ''' <summary>
    ''' The Password setter also uses this field as the destination of Encrypt, so after a write it
    ''' holds the encrypted text.
    ''' </summary>
    Private Shared m_RegValue As String

    ''' <summary>
    ''' An empty stored value means no password is set; decryption is skipped and "" is returned.
    ''' Otherwise the stored text goes to Decrypt with m_RegValue as both source and destination,
    ''' and whatever Decrypt leaves there is returned.
    ''' </summary>
    Public Shared Property Password() As String
        Get
            m_RegValue = GetSetting("CFTP", "AdminPass", "VALUE", DEF_AS_PASSWORD)
            If m_RegValue <> DEF_AS_PASSWORD Then
                CCryptography.Decrypt(m_RegValue, m_RegValue)
            End If
            Return m_RegValue

        End Get
        Set(ByVal Value As String)
            ' The plain value goes to Encrypt, and whatever Encrypt leaves in m_RegValue is what
            ' gets saved, so Value itself is never written to the registry.
            CCryptography.Encrypt(Value, m_RegValue)
            SaveSetting("CFTP", "AdminPass", "VALUE", m_RegValue)
        End Set
    End Property
    Public Shared Property EmailId() As String
        Get
            m_RegValue = GetSetting("CFTP", "EmailId", "VALUE", DEF_AS_EMAILID)
            Return m_RegValue
        End Get
        Set(ByVal Value As String)
            SaveSetting("CFTP", "EmailId", "VALUE", Value)
        End Set
    End Property
    Public Shared Property SmtpServer() As String
        Get
            m_RegValue = GetSetting("CFTP", "SMTP", "VALUE", DEF_AS_SMTPSERVER)
            Return m_RegValue
        End Get
        Set(ByVal Value As String)
            SaveSetting("CFTP", "SMTP", "VALUE", Value)
        End Set
    End Property
    ''' <summary>
    ''' There is no numeric check: the default "0" parses, but non-numeric stored text makes CInt
    ''' throw.
    ''' </summary>
    Public Shared Property NotifyFailures() As Integer
        Get
            m_RegValue = GetSetting("CFTP", "NotifyFailures", "VALUE", DEF_AS_NOTIFYFAILURES)
            Return CInt(m_RegValue)
        End Get
        Set(ByVal Value As Integer)
            SaveSetting("CFTP", "NotifyFailures", "VALUE", Value)
        End Set
    End Property
    ''' <summary>
    ''' Returns -1 when no password is stored, 1 when the argument equals the stored password, and 0
    ''' otherwise. A missing password therefore gives a different result from a mismatch.
    ''' </summary>
    Public Shared Function ValidatePassword(ByVal password As String) As Integer
        Dim strPassword As String

        strPassword = CAdministratorSettings.Password
        If strPassword = "" Then
            Return -1
        Else
            If strPassword = password Then
                Return 1
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Prompts only when a password exists; with none set it returns 1 straight away. After the
    ''' dialog, OK hands the comparison to the other overload, DialogResult.Yes gives -1, and any
    ''' other result gives 0.
    ''' </summary>
    Public Shared Function ValidatePassword() As Integer
        Dim passdlg As FrmInput
        Dim dlgresult As DialogResult
        Dim strPassword As String

        passdlg = New FrmInput
        strPassword = CAdministratorSettings.Password
        If strPassword <> "" Then
            passdlg.TxtMessage.Text = "Please enter the administrator password"
            passdlg.TxtResult.PasswordChar = "*"c
            passdlg.BtnForgotPassword.Visible = True
            dlgresult = passdlg.ShowDialog()
            ' The typed text is read before Dispose, while the dialog's controls can still be
            ' used.
            strPassword = passdlg.TxtResult.Text
            passdlg.Dispose()
            If dlgresult = Windows.Forms.DialogResult.OK Then
                Return ValidatePassword(strPassword)
            ElseIf dlgresult = Windows.Forms.DialogResult.Yes Then
                Return -1
            Else
                Return 0
            End If
        Else
            passdlg.Dispose()
            Return 1
        End If
    End Function
    Public Shared Function ChangePassword() As Boolean
        Dim frmIn As FrmInput = New FrmInput
        ' The result is read from the form's DialogResult after the dialog closes, not from a
        ' ShowDialog return value.
        frmIn.ShowChangePasswordDialog("Change Password", "Please enter the new administrator password")
        Dim result As DialogResult = frmIn.DialogResult
        If result = Windows.Forms.DialogResult.OK Then
            ' Assigning through the Password property means the new text is stored encrypted.
            Password = frmIn.TxtResult.Text
        End If
        ' Returns True whether the user confirmed or cancelled, so the return value does not tell
        ' the caller whether the password changed.
        Return True
    End Function
End Class
''' <summary>
''' Both overloads build a System.Web.Mail message. When sending fails they log the exception text
''' through LogMessage and return False instead of throwing.
''' </summary>
Public Class CMail
    Public Function SendMail(ByVal FromID As String, _
    ByVal ToID As String, _
    ByVal Subject As String, _
    ByVal Body As String, _
    ByVal SmtpServer As String) As Boolean
        Dim Mail As New System.Web.Mail.MailMessage()
        Mail.From = FromID
        Mail.To = ToID
        Mail.Subject = Subject
        Mail.Body = Body
        ' SmtpMail.SmtpServer is a shared setting, so the server set here also applies to any
        ' later send in the process until it is set again.
        System.Web.Mail.SmtpMail.SmtpServer = SmtpServer
        Try
            System.Web.Mail.SmtpMail.Send(Mail)
            Return True
        Catch ex As Exception
            LogMessage(ex.Message, "SendMail")
        End Try
        Return False
    End Function
    Public Function SendMail(ByVal FromID As String, _
    ByVal ToID As String, _
    ByVal Subject As String, _
    ByVal Body As String, _
    ByVal Attachments() As String, _
    ByVal SmtpServer As String) As Boolean
        Dim strAttachment As String
        Dim Attachment As System.Web.Mail.MailAttachment

        Dim Mail As New System.Web.Mail.MailMessage()
        Mail.From = FromID
        Mail.To = ToID
        Mail.Subject = Subject
        Mail.Body = Body
        ' A Nothing array sends the message without attachments; otherwise each path is attached
        ' with UUEncode encoding. The attachments are built before the Try, so an exception while
        ' building one reaches the caller instead of being logged.
        If Not Attachments Is Nothing Then
            For Each strAttachment In Attachments
                Attachment = New System.Web.Mail.MailAttachment(strAttachment, System.Web.Mail.MailEncoding.UUEncode)
                Mail.Attachments.Add(Attachment)
            Next
        End If
        System.Web.Mail.SmtpMail.SmtpServer = SmtpServer
        Dim result As Boolean
        Try
            System.Web.Mail.SmtpMail.Send(Mail)
            result = True
        Catch ex As Exception
            LogMessage(ex.Message, "SendMail")
            ' Jumps to the Ende label, so a failed send returns False.
            GoTo Ende
        End Try
        Return result
Ende:
        Return False
    End Function
End Class
Public Class CListviewFindItem
    ''' <summary>
    ''' An item matches only when its first three columns agree ignoring case and its Tag and
    ''' ImageIndex are equal. And evaluates every operand, so an item with fewer than three subitems
    ''' raises from SubItems(2) instead of being skipped.
    ''' </summary>
    Public Function FindItem(ByVal Item As ListViewItem, ByVal Lv As ListView) As Boolean
        For Each lvi As ListViewItem In Lv.Items
            If UCase(lvi.SubItems(0).Text) = UCase(Item.SubItems(0).Text) And _
             UCase(lvi.SubItems(1).Text) = UCase(Item.SubItems(1).Text) And _
             UCase(lvi.SubItems(2).Text) = UCase(Item.SubItems(2).Text) And _
             lvi.Tag = Item.Tag And _
             lvi.ImageIndex = Item.ImageIndex Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' The image index picks the column to compare: 2 uses column 2, 3 uses column 1, and any other
    ''' index jumps to Ende and returns the default False. Only the first match is removed, and
    ''' returning right after Remove stops the For Each from going on over the changed Items
    ''' collection.
    ''' </summary>
    Public Function RemoveItem(ByVal Item As ListViewItem, ByVal Lv As ListView) As Boolean
        Dim index As Int16

        If Item.ImageIndex = 2 Then
            index = 2
        ElseIf Item.ImageIndex = 3 Then
            index = 1
        Else
            GoTo Ende
        End If
        For Each lvi As ListViewItem In Lv.Items
            If UCase(lvi.SubItems(index).Text) = UCase(Item.SubItems(index).Text) Then
                lvi.Remove()
                Return True
            End If
        Next
Ende:
    End Function
End Class
''' <summary>
''' Tests a login to a bookmarked FTP site on a background thread and shows progress and the outcome
''' as text on a label. The public CheckComplete flag becomes True once a login result or an error
''' event arrives.
''' </summary>
Public Class CFtpThreadConnectionCheck
    Private WithEvents m_FtpSession As New CFtpLibrary2.FtpClient.CFtpTransferThread()
    Private m_Thread As System.Threading.Thread
    Private m_BookMark As String
    Private m_Label As Windows.Forms.Label
    Private m_FailureShown As Boolean
    Public CheckComplete As Boolean = False
    Private m_TransferStarted As Boolean
    Private m_PrevTime As Date
    ''' <summary>
    ''' The label is turned red once here and keeps that color for every later message.
    ''' </summary>
    Sub New(ByVal ShowLabel As Label)
        m_Label = ShowLabel
        m_Label.ForeColor = System.Drawing.Color.Red
        m_FailureShown = False
    End Sub

    ''' <summary>
    ''' If a worker from an earlier call is still running or waiting, it is aborted before the new
    ''' one starts. The failure flag and bookmark are reset before Start so the new thread reads
    ''' this call's values, and IsBackground keeps the thread from holding the process open on exit.
    ''' </summary>
    Public Sub Connect(ByVal Bookmark As String)
        CheckComplete = False
        If Not m_Thread Is Nothing AndAlso ((m_Thread.ThreadState And System.Threading.ThreadState.WaitSleepJoin) = System.Threading.ThreadState.WaitSleepJoin Or _
            (m_Thread.ThreadState And System.Threading.ThreadState.Running) = System.Threading.ThreadState.Running) Then
            m_Thread.Abort()
        End If
        m_FailureShown = False
        m_BookMark = Bookmark
        m_Thread = New System.Threading.Thread(AddressOf Connect)
        m_Thread.IsBackground = True
        m_Thread.Name = "ConnectionCheck"
        m_Thread.Start()
    End Sub
    Private Sub Connect()
        ' The existing session is reused only when it already points at the same bookmark and is
        ' still connected; otherwise new details are loaded from the bookmark name.
        If m_FtpSession.FtpDetails.Bookmark <> m_BookMark Or Not m_FtpSession.IsConnected Then
            Dim ftpdetails As New CFtpLibrary2.Common.CFtpDetails(m_BookMark)
            m_FtpSession.FtpDetails = ftpdetails
        End If
        m_FtpSession.Connect()
        If m_FtpSession.IsConnected Then
            ' The session is closed right after a successful connection, so a passed check leaves
            ' no session open.
            m_FtpSession.Disconnect()
            Try
                ' Label updates go through Control.Invoke so SetText runs on the label's UI
                ' thread. Any exception from Invoke is swallowed, and the label then keeps its
                ' previous text.
                m_Label.Invoke(New SetLabelText(AddressOf SetText), New Object() {"Connection successful"})
            Catch ex As Exception

            End Try
        Else
            ' m_FailureShown is set by the login-failure and error handlers, so this generic message does
            ' not overwrite their more specific one.
            If Not m_FailureShown Then
                Dim Args() As Object = {"Unable to connect"}
                Try
                    m_Label.Invoke(New SetLabelText(AddressOf SetText), Args)
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Turns session states into label text. Disconnected, and a Response with an empty message,
    ''' leave Args(0) as Nothing, so the label is not changed; Response text is shown with a "~"
    ''' prefix. LoggedIn and LoggingIn both set CheckComplete, which tells a polling caller the
    ''' check has finished.
    ''' </summary>
    Private Sub m_FtpSession_StateChanged(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpStateChangedEventArgs) Handles m_FtpSession.StateChanged
        Dim Args() As Object = {Nothing}
        Select Case e.State
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Connecting
                Try
                    Args(0) = "Connecting please wait..."
                Catch ex As Exception

                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Disconnected
                Args(0) = Nothing
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Logging
                Try
                    Args(0) = "Validating User..."
                Catch ex As Exception

                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggingIn
                Try
                    ' LoggingIn is treated as a rejected login. m_FailureShown is set before the message
                    ' so the generic failure text does not replace it.
                    m_FailureShown = True
                    Args(0) = "Username/Password incorrect"
                    CheckComplete = True
                Catch ex As Exception

                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.LoggedIn
                Try
                    Args(0) = "Connection successful"
                    CheckComplete = True
                Catch ex As Exception

                End Try
            Case CFtpLibrary2.Core.CFtpStateChangedEventArgs.StateConstants.Response
                If e.Messsage <> "" Then
                    Try
                        Args(0) = "~" & e.Messsage
                    Catch ex As Exception

                    End Try
                End If
        End Select
        If Not Args(0) Is Nothing Then
            Try
                m_Label.Invoke(New SetLabelText(AddressOf SetText), Args)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Every reported error is shown as a host problem whatever its details. It also sets the
    ''' failure flag and marks the check as complete.
    ''' </summary>
    Private Sub m_FtpSession_ErrorOccured(ByVal sender As Object, ByVal e As CFtpLibrary2.Core.CFtpErrorOccuredEventArgs) Handles m_FtpSession.ErrorOccured
        Try
            m_FailureShown = True
            Dim Args() As Object = _
            {"Host information incorrect"}
            Try
                m_Label.Invoke(New SetLabelText(AddressOf SetText), Args)
            Catch ex As Exception

            End Try
            CheckComplete = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Target of the SetLabelText delegate; when called through Invoke it runs on the UI thread.
    ''' </summary>
    Private Sub SetText(ByVal s As String)
        m_Label.Text = s
    End Sub
End Class
