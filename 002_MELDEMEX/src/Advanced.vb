''' <summary>
''' Serializable holder for optional end date and repeat settings; fields only.
''' </summary>
<Serializable()> _
Public Structure Advanced
    Public IsEndDateSpecified As Boolean
    Public EndDate As Date
    Public IsRepeatEnabled As Boolean
    Public RepeatFrequency As Integer
    Public RepeatType As Integer
    Public UntilTime As Date ' Time
End Structure
