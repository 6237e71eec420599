<Serializable()> _
Public Structure Remote
    Public Remotepath As String
    Public Remoteisfolder As Boolean
    Public Filecreatedtime As Boolean
    Public LocalTime As Date
    Public ServerTime As Date
    Public Interval As Long
    Public Time As Integer
    Public Timeunit As Integer
    Public choose As Integer
    Public levelofrootfolder As Integer '0 if not using according levels
    Public foldername As String '-name of folder to put all content and subfolders in
End Structure
