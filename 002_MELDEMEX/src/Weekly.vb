''' <summary>
''' Serializable value with one Boolean flag per weekday, and all seven start as False.
''' </summary>
<Serializable()> _
Public Structure Weekly
    Public Monday As Boolean
    Public TuesDay As Boolean
    Public Wednesday As Boolean
    Public Thursday As Boolean
    Public Friday As Boolean
    Public Saturday As Boolean
    Public Sunday As Boolean
End Structure
