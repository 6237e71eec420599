Imports System.IO
Imports System.Management
Imports EncryptDecrypt

''' <summary>
''' Holds licence state loaded from an encrypted, pipe-delimited file, and decides in CheckLicence
''' how many users may run the program, writing the file back on each successful check.
''' </summary>
Public Class Licence
    Private _ComputerId, _RandomNumbers, _LicenceFilePath, _ApplicationName, _UserName As String
    ''' <summary>
    ''' _Noofuses doubles as a mode flag: a positive count is uses left, -30 marks a date-limited
    ''' licence and -100 an unlimited one.
    ''' </summary>
    Private _NoofUsers, _Noofuses As Integer
    ''' <summary>
    ''' One field backs both InstallDate and DateLastUse; _TillDate is only filled for a -30
    ''' licence.
    ''' </summary>
    Private _Install_LastUseDate, _TillDate As Date
    ''' <summary>
    ''' Every encrypt and decrypt in this class goes through this helper with Password, so the file
    ''' and all three markers share one key.
    ''' </summary>
    Dim EncDec As New EncryptDecrypt.DataHasherClass
    Public Const Password As String = "version"
    ''' <summary>
    ''' The decrypted text must split on '|' into seven fields: computer id, application name, user
    ''' count, uses-or-till-date, date, random numbers and user name. For example, a third field of
    ''' "12" gives Noofuses 12, while a date there sets Noofuses to -30 and fills Tilldate.
    ''' </summary>
    Public Sub New(ByVal FilePath As String)
        If System.IO.File.Exists(FilePath) Then
            Dim objreader As New System.IO.StreamReader(FilePath)
            Dim str As String
            If objreader.Peek > 0 Then
                str = objreader.ReadToEnd
            End If
            str = EncDec.strDecrypt_String(str, Password)
            Dim s() As String = str.Split("|"c)
            If Not s Is Nothing And s.Length = 7 Then
                Me.ComputerID = s(0)
                Me.ApplicationName = s(1)
                Me.NoofUsers = CInt(s(2))

                If IsNumeric(s(3)) Then
                    Me.Noofuses = CInt(s(3))
                Else
                    Me.Noofuses = -30
                    Tilldate() = CDate(s(3))
                End If
                ' Both properties write the same field, so the single stored date serves as
                ' install date and as last-use date.
                Me.InstallDate() = CDate(s(4))
                Me.DateLastUse() = CDate(s(4))
                Me.RandomNumbes = s(5)
                Me._UserName = s(6)
                Me._LicenceFilePath = FilePath
            Else
                'we have to show some message for corrupted file
                RaiseEvent FileCorruptedError("File is Corrupted please contact software vendor")
            End If
            objreader.Close()
        Else
            'Trail licence information
            Me._ComputerId = CStr(-1)
            Me._NoofUsers = 3
            Me._Noofuses = 30
            Me._Install_LastUseDate = Now()
            Me._RandomNumbers = "0,0,0"
            Me._LicenceFilePath = FilePath
            Me._UserName = "Trail"
        End If

    End Sub
    Public Event LicenceExpired(ByVal Message As String)
    Public Event SystemDateChanged(ByVal Message As String)
    Public Event StartTrailPeriod(ByVal Message As String)
    Public Event FileCorruptedError(ByVal Message As String)

    Public Property ComputerID() As String
        Get
            Return Me._ComputerId
        End Get
        Set(ByVal Value As String)
            Me._ComputerId = Value
        End Set
    End Property

    Public Property NoofUsers() As Integer
        Get
            Return Me._NoofUsers
        End Get
        Set(ByVal Value As Integer)
            Me._NoofUsers = Value
        End Set
    End Property

    Public Property Noofuses() As Integer
        Get
            Return Me._Noofuses
        End Get
        Set(ByVal Value As Integer)
            Me._Noofuses = Value
        End Set
    End Property

    Public Property Tilldate() As Date
        Get
            Return Me._TillDate
        End Get
        Set(ByVal Value As Date)
            Me._TillDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Shares its backing field with DateLastUse, so setting either one changes both.
    ''' </summary>
    Public Property InstallDate() As Date
        Get
            Return Me._Install_LastUseDate
        End Get
        Set(ByVal Value As Date)
            Me._Install_LastUseDate = Value
        End Set
    End Property
    Public Property DateLastUse() As Date
        Get
            Return Me._Install_LastUseDate
        End Get
        Set(ByVal Value As Date)
            Me._Install_LastUseDate = Value
        End Set
    End Property
    Public Property RandomNumbes() As String
        Get
            Return Me._RandomNumbers
        End Get
        Set(ByVal Value As String)
            Me._RandomNumbers = Value
        End Set
    End Property
    Public Property ApplicationName() As String
        Get
            Return Me._ApplicationName
        End Get
        Set(ByVal Value As String)
            Me._ApplicationName = Value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return Me._UserName
        End Get
        Set(ByVal Value As String)
            Me._UserName = Value
        End Set
    End Property
    '////////////////////////////////////MEthods for Licence validation/////////////////////////////////////////////////////
    Public Function CheckLicence(ByVal AppName As String) As Integer
        'Returns no of users allowed or a negative value
        '1.check if computer id =-1 then trail version
        '2.check the Computer Id and copy of the company on computer
        '3.Check for the date last use /date till
        Try
            ' Trial start. The three markers are checked in order: Clock registry value,
            ' system-directory file, then ODBC registry value. Any non-empty marker means a trial
            ' already ran, so it raises StartTrailPeriod and returns -1. Only when all three are
            ' empty is a fresh trial file written, returning NoofUsers (3 by default).
            If Me._ComputerId = "-1" Then 'trail version
                Me._ApplicationName = AppName
                Dim ReturnedValue As String = CRegistry.GetFirstRegistrySetting(Me._ApplicationName & "iFormatSetting")
                If ReturnedValue = "" Then
                    'means this date not present in registry so no licence file is present 
                    ReturnedValue = CRegistry.GetSecondSetting(Me._ApplicationName & "CoreSystem.dll")
                    If ReturnedValue = "" Then
                        'means this date is also not preset in files just check admin setting
                        ReturnedValue = CRegistry.GetThridRegistrySetting(Me._ApplicationName & "Trusted_Setting")
                        If ReturnedValue = "" Then
                            'everything not set so start trail period
                            GenerateTrailLicence(AppName)
                            Return Me._NoofUsers
                        Else
                            RaiseEvent StartTrailPeriod("The Software is expired. Please get the licence")
                            Return -1
                        End If
                    Else
                        RaiseEvent StartTrailPeriod("The Software is expired. Please get the licence")
                        Return -1
                    End If
                Else
                    RaiseEvent StartTrailPeriod("The Software is expired. Please get the licence")
                    Return -1
                End If
            ElseIf Me._ComputerId = Me.GetProcessorID Then
                ' The use-count path needs uses left and today no later than 30 days after the
                ' stored date. For example, a stored date 24 days ago gives 30 - 24 = 6 ≥ 0, which
                ' passes. At 31 days it gives -1 and falls to the Else branch.
                If Me._Noofuses > 0 AndAlso DateDiff(DateInterval.Day, Now(), DateAdd(DateInterval.Day, 30, Me._Install_LastUseDate)) >= 0 Then
                    ' _RandomNumbers holds the thresholds left from GenerateTrailLicence, such as
                    ' "4,12,19". Entries are dropped from the front as each marker is written, and
                    ' "" means all markers are in place.
                    Dim str() As String = Me._RandomNumbers.Split(","c)
                    If Not str Is Nothing Then
                        ' With nothing left to plant, the check only counts down a use and
                        ' rewrites the file.
                        If str(0) = "" Then
                            UpdateLicence(0)
                            Return Me._NoofUsers
                        End If
                    Else
                        UpdateLicence(0)
                        Return Me._NoofUsers
                    End If

                    ' The next marker is planted when the front threshold equals uses consumed (30
                    ' - Noofuses) or when the days since the stored date reach it. For example,
                    ' with "4,12,19" and Noofuses 26, 30 - 26 = 4 matches.
                    If CInt(str(0)) = 30 - Me._Noofuses OrElse DateDiff(DateInterval.Day, Me._Install_LastUseDate, Now()) >= CInt(str(0)) Then
                        ' Three entries left: plant the encrypted date as the Clock value, and
                        ' drop the first entry only if that write succeeded, so a failed write is
                        ' retried on a later use.
                        If str.Length = 3 Then
                            If CRegistry.SaveFirstRegistrySetting(Me._ApplicationName & "iFormatSetting", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password)) Then
                                Me._RandomNumbers = _RandomNumbers.Substring(_RandomNumbers.IndexOf(",") + 1)
                            End If
                        ElseIf str.Length = 2 Then
                            'compare registry date as well as and file date with install date
                            'if the dates of registy and file and install date are diffrent then brefore checking random number compare them 
                            'with install date/replace those date with it 
                            ''STEP1:Does the dates are same or not
                            Dim StrRegistyDate As String = EncDec.strDecrypt_String(CRegistry.GetFirstRegistrySetting(Me._ApplicationName & "iFormatSetting"), Password)
                            ' Two entries left: the Clock value is first brought back in line with
                            ' the stored date, then the file marker is written.
                            If Date.Compare(CDate(StrRegistyDate), Me._Install_LastUseDate) <> 0 Then
                                CRegistry.SaveFirstRegistrySetting(Me._ApplicationName & "iFormatSetting", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password))
                            End If
                            Dim ReturnValue As Boolean = CRegistry.SaveSecondSetting(Me._ApplicationName & "CoreSystem.dll", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password))
                            If ReturnValue Then
                                Me._RandomNumbers = Me._RandomNumbers.Substring(_RandomNumbers.IndexOf(",") + 1)
                            End If
                        ElseIf str.Length = 1 Then
                            'compare regisiter date and file date as well as as random number with install date
                            Dim StrRegistyDate As String = EncDec.strDecrypt_String(CRegistry.GetFirstRegistrySetting(Me._ApplicationName & "iFormatSetting"), Password)
                            ' One entry left: the Clock value and the file marker are both
                            ' resynced to the stored date before the ODBC marker is written.
                            If Date.Compare(CDate(StrRegistyDate), Me._Install_LastUseDate) <> 0 Then
                                CRegistry.SaveFirstRegistrySetting(Me._ApplicationName & "iFormatSetting", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password))
                            End If

                            Dim StrFileDate As String = EncDec.strDecrypt_String(CRegistry.GetSecondSetting(Me._ApplicationName & "CoreSystem.dll"), Password)
                            ' A missing or undecryptable file marker is not a date, so it is
                            ' rewritten unconditionally.
                            If IsDate(StrFileDate) Then
                                If Date.Compare(CDate(StrFileDate), Me._Install_LastUseDate) <> 0 Then
                                    CRegistry.SaveSecondSetting(Me._ApplicationName & "CoreSystem.dll", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password))
                                End If
                            Else
                                CRegistry.SaveSecondSetting(Me._ApplicationName & "CoreSystem.dll", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password))
                            End If

                            Dim Returnvalue As Boolean = CRegistry.SaveThirdRegistrySetting(Me._ApplicationName & "Trusted_Setting", EncDec.strEncrypt_String(Me._Install_LastUseDate, Password))
                            If Returnvalue Then
                                ' All markers are planted, so later checks take the empty-list
                                ' path at the top.
                                Me._RandomNumbers = ""
                            End If

                        End If
                    End If
                    ' Every passing use-count check decrements Noofuses and rewrites the licence
                    ' file.
                    UpdateLicence(0)
                    Return Me._NoofUsers
                Else
                    ' Date-limited licence: valid through Tilldate inclusive, as DateDiff in days
                    ' is ≥ 0.
                    If Me._Noofuses = -30 Then
                        If DateDiff(DateInterval.Day, Now(), Me._TillDate) >= 0 Then
                            ' The stored date is the last use. If it lies after now, the system
                            ' clock was moved back, so it returns -2 without rewriting.
                            If Me._Install_LastUseDate <= Now() Then
                                ' Stamps now as the last use, so a later clock rollback is caught
                                ' by the check above.
                                UpdateLicence(1)
                                Return Me._NoofUsers
                            Else
                                RaiseEvent SystemDateChanged("Please Correct the System Date")
                                Return -2
                            End If

                        Else
                            ' Past the till date, the last-use stamp is still refreshed before
                            ' LicenceExpired is raised.
                            UpdateLicence(1)
                            RaiseEvent LicenceExpired("Licence is Expired. Please get the new Licence")
                        End If
                    ElseIf Me._Noofuses = -100 Then
                        ' Unlimited licence: returns the user count without touching the file.
                        Return Me._NoofUsers
                    Else
                        ' Uses are exhausted or 30 days have passed on a count licence, so it
                        ' returns -3.
                        RaiseEvent LicenceExpired("Licence is Expired. Please get the new Licence")
                        Return -3
                    End If


                End If
            Else 'Computer id doesnt match
                ' A file made on another machine raises StartTrailPeriod.
                RaiseEvent StartTrailPeriod("The software doesn't start you. please get the licence")
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Rewrites the whole licence file in the seven-field layout the constructor parses. Index 0
    ''' decrements the use count and stores it in field 3; Index 1 stamps now as last use and stores
    ''' Tilldate in field 3, keeping the constructor's numeric test able to tell the two modes
    ''' apart.
    ''' </summary>
    Private Sub UpdateLicence(ByVal Index As Integer)
        Dim str As String
        If Index = 0 Then
            Me._Noofuses = Me._Noofuses - 1
            str = Me._ComputerId & "|" & Me._ApplicationName & "|" & Me._NoofUsers & "|" & Me._Noofuses & "|" & Me._Install_LastUseDate & "|" & Me._RandomNumbers & "|" & Me._UserName
        ElseIf Index = 1 Then
            Me._Install_LastUseDate = Now()
            str = Me._ComputerId & "|" & Me._ApplicationName & "|" & Me._NoofUsers & "|" & Me._TillDate & "|" & Me._Install_LastUseDate & "|" & Me._RandomNumbers & "|" & Me._UserName
        End If
        str = EncDec.strEncrypt_String(str, Password)
        'save the str to file
        System.IO.File.Delete(Me._LicenceFilePath)
        Dim writer As New StreamWriter(Me._LicenceFilePath)
        writer.Write(str)
        writer.Close()
    End Sub

    ''' <summary>
    ''' Starts a trial bound to this processor with today's date and the default user and use
    ''' counts. It draws three thresholds from ascending ranges 1–9, 11–14 and 15–21 (Random.Next
    ''' excludes its upper bound), so the markers are always planted in order.
    ''' </summary>
    Private Sub GenerateTrailLicence(ByVal AppName As String)
        Try
            Dim str As String
            Me._ComputerId = GetProcessorID()
            Me._ApplicationName = AppName
            Me._Install_LastUseDate = Now()
            Dim r As Random = New Random
            Me._RandomNumbers = CStr(r.Next(1, 10))
            Me._RandomNumbers = Me._RandomNumbers & "," & CStr(r.Next(11, 15))
            Me._RandomNumbers = Me._RandomNumbers & "," & CStr(r.Next(15, 22))
            str = Me._ComputerId & "|" & Me._ApplicationName & "|" & Me._NoofUsers & "|" & Me._Noofuses & "|" & Me._Install_LastUseDate & "|" & Me._RandomNumbers & "|" & Me._UserName
            str = EncDec.strEncrypt_String(str, Password)
            Dim writer As New StreamWriter(Me._LicenceFilePath)
            writer.Write(str)
            writer.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes a full licence from the fields already set by the caller through the properties,
    ''' clearing the marker thresholds. With -100 the count field holds -100; with -30 it holds
    ''' Tilldate, so the constructor restores Noofuses as -30.
    ''' </summary>
    Public Sub GenerateLicence()

        Try
            Dim str As String
            Me._RandomNumbers = ""

            If Me._Noofuses = -100 Then
                str = Me._ComputerId & "|" & Me._ApplicationName & "|" & Me._NoofUsers & "|" & Me._Noofuses & "|" & Me._Install_LastUseDate & "|" & Me._RandomNumbers & "|" & Me._UserName
            ElseIf Me._Noofuses = -30 Then
                str = Me._ComputerId & "|" & Me._ApplicationName & "|" & Me._NoofUsers & "|" & Me._TillDate & "|" & Me._Install_LastUseDate & "|" & Me._RandomNumbers & "|" & Me._UserName
            End If

            str = EncDec.strEncrypt_String(str, Password)
            Dim writer As New StreamWriter(Me._LicenceFilePath)
            writer.Write(str)
            writer.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Queries WMI for Win32_Processor and keeps the ProcessorID of the last processor enumerated.
    ''' On a machine with several processors, the id compared in CheckLicence is that last one.
    ''' </summary>
    Private Function GetProcessorID() As String
        Dim ID As String
        Dim searcher As New ManagementObjectSearcher("Select * from Win32_Processor")
        Dim queryResults As ManagementObjectCollection
        Dim mo As ManagementObject

        queryResults = searcher.Get
        For Each mo In queryResults
            ID = CStr(mo("ProcessorID"))
        Next
        Return ID
    End Function

End Class
