' Stand-in for the maker's FTP_CoreTMLog library (ClsTMLog, LogRecordSet), which is not served anywhere: a transfer log file of numbered records, one tab-separated line each.
Imports System.IO

Namespace FTP_CoreTMLog
    Public Structure LogRecordSet
        Public RecNo As Long
        Public RecType As String
        Public FileName As String
        Public Folder As String
        Public Remarks As String
        Public LocalPath As String
        Public FileDate As String
        Public LogDate As String
        Public RemoteKey As String
        ' "3" marks a record as done.
        Public Status As String
    End Structure

    Public Class ClsTMLog
        Private m_Path As String
        Private m_CanWrite As Boolean = True

        Public Sub SetTempLogPath(ByVal Path As String)
            m_Path = Path
        End Sub

        ' Record numbers come from the counter that CLogSettings keeps (CFTP\LogPaths\RecNumber).
        Public Sub AddNewLogRecord(ByVal RecType As String, ByVal FileName As String, ByVal Folder As String, ByVal Remarks As String, ByVal LocalPath As String, ByVal FileDate As String, ByVal LogDate As String, ByVal RemoteKey As String, ByVal Status As String)
            Dim RecNo As Integer = CInt(GetSetting("CFTP", "LogPaths", "RecNumber", "1"))
            SaveSetting("CFTP", "LogPaths", "RecNumber", CStr(RecNo + 1))
            Dim Line As String = Join(New String() {CStr(RecNo), RecType, FileName, Folder, Remarks, LocalPath, FileDate, LogDate, RemoteKey, Status}, vbTab)
            Using Writer As New StreamWriter(OpenLog(FileMode.Append, FileAccess.Write))
                Writer.WriteLine(Line)
            End Using
        End Sub

        ' The highest record number marked done, or -1 when there is none.
        Public Function GetTMLastSucessRec() As Long
            Dim Recs() As LogRecordSet = Nothing
            Dim Last As Long = -1
            LoadLogRecords(Recs)
            For Each Rec As LogRecordSet In Recs
                If Rec.Status = "3" AndAlso Rec.RecNo > Last Then Last = Rec.RecNo
            Next
            Return Last
        End Function

        Public Sub LoadLogRecords(ByRef Recs() As LogRecordSet)
            Dim List As New List(Of LogRecordSet)
            If File.Exists(m_Path) Then
                For Each Line As String In File.ReadAllLines(m_Path)
                    Dim F() As String = Line.Split(CChar(vbTab))
                    If F.Length < 10 Then Continue For
                    Dim Rec As LogRecordSet
                    Rec.RecNo = CLng(F(0)) : Rec.RecType = F(1) : Rec.FileName = F(2) : Rec.Folder = F(3) : Rec.Remarks = F(4)
                    Rec.LocalPath = F(5) : Rec.FileDate = F(6) : Rec.LogDate = F(7) : Rec.RemoteKey = F(8) : Rec.Status = F(9)
                    List.Add(Rec)
                Next
            End If
            Recs = List.ToArray()
        End Sub

        ' Writes the records back; those marked done ("3") leave the log.
        Public Sub UpdateLogRecords(ByVal Recs() As LogRecordSet)
            Using Writer As New StreamWriter(OpenLog(FileMode.Create, FileAccess.Write))
                For Each Rec As LogRecordSet In Recs
                    If Rec.Status = "3" Then Continue For
                    Writer.WriteLine(Join(New String() {CStr(Rec.RecNo), Rec.RecType, Rec.FileName, Rec.Folder, Rec.Remarks, Rec.LocalPath, Rec.FileDate, Rec.LogDate, Rec.RemoteKey, Rec.Status}, vbTab))
                Next
            End Using
        End Sub

        ' With False this object writes no more to the log.
        Public Sub TakePemissions2Write(ByVal Take As Boolean)
            m_CanWrite = Take
        End Sub

        Private Function OpenLog(ByVal Mode As FileMode, ByVal Access As FileAccess) As FileStream
            If Not m_CanWrite Then Throw New InvalidOperationException("No permission to write the log " & m_Path)
            Return New FileStream(m_Path, Mode, Access, FileShare.Read)
        End Function
    End Class
End Namespace
