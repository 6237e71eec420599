Imports Microsoft.Win32
Imports System.IO
Public Class CRegistry

    ''' <summary>
    ''' Walks Software, then Microsoft, then Clock under HKEY_CURRENT_USER, read-only and one level
    ''' at a time. A missing level yields "" rather than an exception, and a missing value also
    ''' yields "" through the GetValue default. Each opened key is closed before its parent.
    ''' </summary>
    Public Shared Function GetFirstRegistrySetting(ByVal Key As String) As String
        Dim objsubkey1 As RegistryKey
        Dim objsubkey2 As RegistryKey
        Dim objregkey As RegistryKey
        Dim ReturnValue As String
        ' Any exception, such as denied access, is discarded here, so callers only ever see the
        ' returned string.
        Try
            objregkey = Registry.CurrentUser.OpenSubKey("Software", False)
            If Not objregkey Is Nothing Then
                objsubkey2 = objregkey.OpenSubKey("Microsoft", False)
                If Not objsubkey2 Is Nothing Then
                    objsubkey1 = objsubkey2.OpenSubKey("Clock", False)
                    If Not objsubkey1 Is Nothing Then
                        ' CStr turns whatever value type is stored into text; a value written by
                        ' SaveFirstRegistrySetting is already a string.
                        ReturnValue = CStr(objsubkey1.GetValue(Key, ""))
                        objsubkey1.Close()
                    Else
                        ReturnValue = ""
                    End If
                    objsubkey2.Close()
                Else
                    ReturnValue = ""
                End If
                objregkey.Close()
            Else
                ReturnValue = ""
            End If
        Catch ex As Exception

        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Uses the same Software\Microsoft\Clock path, opened writable. A missing level is never
    ''' created, so the result is True only when the Clock key already exists and SetValue
    ''' completed.
    ''' </summary>
    Public Shared Function SaveFirstRegistrySetting(ByVal key As String, ByVal value As String) As Boolean
        Dim objsubkey1 As RegistryKey
        Dim objsubkey2 As RegistryKey
        Dim objregkey As RegistryKey
        Dim ReturnValue As Boolean = False

        Try
            objregkey = Registry.CurrentUser.OpenSubKey("Software", True)
            If Not objregkey Is Nothing Then
                objsubkey2 = objregkey.OpenSubKey("Microsoft", True)
                If Not objsubkey2 Is Nothing Then
                    objsubkey1 = objsubkey2.OpenSubKey("Clock", True)
                    If Not objsubkey1 Is Nothing Then
                        ' SetValue with a String argument stores a plain string value, replacing
                        ' any earlier value under the same name.
                        objsubkey1.SetValue(key, value)
                        ReturnValue = True
                        objsubkey1.Close()
                    End If
                    objsubkey2.Close()
                End If
                objregkey.Close()
            End If
        Catch ex As Exception

        End Try
        ' False covers both a missing key and any swallowed exception; callers cannot tell the two
        ' apart.
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Reads the whole text file named FileName from Environment.SystemDirectory. It returns ""
    ''' when the file is absent, when Peek finds nothing to read, or when reading throws.
    ''' </summary>
    Public Shared Function GetSecondSetting(ByVal FileName As String) As String
        'Load the registry setting file     
        Dim ReturnValue As String = ""
        Try
            If System.IO.File.Exists(Environment.SystemDirectory & "\" & FileName) Then
                Dim objreader As New System.IO.StreamReader(Environment.SystemDirectory & "\" & FileName)
                ' Peek returns -1 at end of stream, so an empty file skips ReadToEnd and leaves
                ' "".
                If objreader.Peek > 0 Then
                    ReturnValue = objreader.ReadToEnd
                End If
                objreader.Close()
            Else
                ReturnValue = ""
            End If
        Catch ex As Exception

        End Try
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Replaces the file named FileName in the system directory with exactly the text in value. It
    ''' returns True only if creating and writing both finish; a write failure, such as lacking
    ''' rights to the system directory, leaves False.
    ''' </summary>
    Public Shared Function SaveSecondSetting(ByVal FileName As String, ByVal value As String) As Boolean
        'create file and text file with value 
        Dim ReturnValue As Boolean = False
        Dim objWriter As System.IO.StreamWriter
        Try
            ' The existing file is deleted first so the new content never mixes with old text.
            If System.IO.File.Exists(Environment.SystemDirectory & "\" & FileName) Then
                System.IO.File.Delete(Environment.SystemDirectory & "\" & FileName)
            End If
            objWriter = New System.IO.StreamWriter(Environment.SystemDirectory & "\" & FileName)
            objWriter.Write(value)
            objWriter.Close()
            ReturnValue = True
        Catch ex As Exception

        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Same read pattern as GetFirstRegistrySetting, but four levels deep under
    ''' HKEY_LOCAL_MACHINE\Software\ODBC\ODBC.INI\LocalServer. Each failing level sets "" and closes
    ''' the keys already opened.
    ''' </summary>
    Public Shared Function GetThridRegistrySetting(ByVal key As String) As String
        'get the admin information of registry by automatic setting of date 
        Dim objsubkey1 As RegistryKey
        Dim objsubkey2 As RegistryKey
        Dim objsubkey3 As RegistryKey
        Dim objregkey As RegistryKey
        Dim RetunValue As String
        Try
            objregkey = Registry.LocalMachine.OpenSubKey("Software", False)
            If Not objregkey Is Nothing Then
                objsubkey3 = objregkey.OpenSubKey("ODBC", False)
                If Not objsubkey3 Is Nothing Then
                    objsubkey2 = objsubkey3.OpenSubKey("ODBC.INI", False)
                    If Not objsubkey2 Is Nothing Then
                        objsubkey1 = objsubkey2.OpenSubKey("LocalServer", False)
                        If Not objsubkey1 Is Nothing Then
                            RetunValue = CStr(objsubkey1.GetValue(key, ""))
                            objsubkey1.Close()
                        Else
                            RetunValue = ""
                        End If
                        objsubkey2.Close()
                    Else
                        RetunValue = ""
                    End If
                    objsubkey3.Close()
                Else
                    RetunValue = ""
                End If
                objregkey.Close()
            Else
                RetunValue = ""
            End If
        Catch ex As Exception

        End Try
        Return RetunValue
    End Function
    ''' <summary>
    ''' Writable counterpart of GetThridRegistrySetting. Opening a machine-wide key for writing
    ''' needs sufficient rights; a refusal throws, is swallowed, and the result stays False. A
    ''' missing LocalServer key is never created.
    ''' </summary>
    Public Shared Function SaveThirdRegistrySetting(ByVal key As String, ByVal value As String) As Boolean
        'Save the value to admin setting of registry in ODBC settting
        Dim objsubkey1 As RegistryKey
        Dim objsubkey2 As RegistryKey
        Dim objsubkey3 As RegistryKey
        Dim objregkey As RegistryKey
        Dim ReturnValue As Boolean = False
        Try
            objregkey = Registry.LocalMachine.OpenSubKey("Software", True)
            If Not objregkey Is Nothing Then
                objsubkey3 = objregkey.OpenSubKey("ODBC", True)
                If Not objsubkey3 Is Nothing Then
                    objsubkey2 = objsubkey3.OpenSubKey("ODBC.INI", True)
                    If Not objsubkey2 Is Nothing Then
                        objsubkey1 = objsubkey2.OpenSubKey("LocalServer", True)
                        If Not objsubkey1 Is Nothing Then
                            objsubkey1.SetValue(key, value)
                            ReturnValue = True
                            objsubkey1.Close()
                        End If
                        objsubkey2.Close()
                    End If
                    objsubkey3.Close()
                End If
                objregkey.Close()
            End If
        Catch ex As Exception

        End Try
        Return ReturnValue
    End Function

End Class
