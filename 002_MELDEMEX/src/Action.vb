<Serializable()> _
Public Structure Action
    Public ActionType As Integer
    'ActionType List:
    '0-Upload
    '1-Download
    '2-Delete
    '3-Change Date
    '4-Create New Folder
    Public LocalName As String
    Public IsLocalFolder As Boolean
    'For Delete ,Change Date and Create New Folder Local Name Holds The Destination Path
    'For Upload and Download Local name holds the source path

    Public UseTMLog As Boolean
    Public TMLogPath As String

    Public RemotePathCount As Integer
    Public RemotePathProperties() As CRemotePath
End Structure
