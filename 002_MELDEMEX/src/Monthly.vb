''' <summary>
''' Serializable value with one Boolean flag per calendar month and four integer settings, and no
''' logic of its own.
''' </summary>
<Serializable()> _
Public Structure Monthly

    Public January As Boolean
    Public February As Boolean
    Public March As Boolean
    Public April As Boolean
    Public May As Boolean
    Public June As Boolean
    Public July As Boolean
    Public August As Boolean
    Public September As Boolean
    Public October As Boolean
    Public November As Boolean
    Public december As Boolean
    ''' <summary>
    ''' Nothing here checks the range of these integers, and each one defaults to zero.
    ''' </summary>
    Public Type As Integer
    Public WeekNumber As Integer
    Public WeekDay As Integer
    Public DayOfMonth As Integer
End Structure
