''' <summary>
''' Serializable record of a named entry tied to a site, with enabled and delete flags.
''' </summary>
<Serializable()> _
Public Structure Task
    Public Site As String
    Public Name As String
    Public Enabled As Boolean
    Public Delete As Boolean
End Structure
