''' <summary>
''' Serializable value that pairs an integer schedule type and frequency with a start date.
''' </summary>
<Serializable()> _
Public Structure Schedule
    Public ScheduleType As Integer
    Public StartDate As Date
    Public Frequency As Integer
End Structure
