''' <summary>
''' Orders ListView rows for a column sort. Rows marked as folders by ImageIndex 1 are kept before
''' other rows whatever the direction. Other pairs compare one column's text as a string, an integer
''' or a date, with the column, direction and kind fixed at construction.
''' </summary>
Public Class CFtpLvSortOrder
    Implements IComparer

    Public Enum SortType
        SortGeneral = 0
        SortNumeric = 1
        SortDate = 2
    End Enum

    Private Column As Integer
    Private SortAs As System.Windows.Forms.SortOrder
    Private Type As SortType

    Public Sub New(ByVal aColumn As Integer, ByVal aSortAs As SortOrder, ByVal aType As SortType)
        Column = aColumn
        SortAs = aSortAs
        Type = aType
    End Sub

    ''' <summary>
    ''' Folders first, whatever the direction: if one row has ImageIndex 1 and the other does not,
    ''' the higher ImageIndex sorts later. A folder (1) against a file (3 or more) returns -1 before
    ''' the Descending swap below is applied.
    ''' </summary>
    Public Function [Compare](ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim xItem, yItem As System.Windows.Forms.ListViewItem
        Dim iCompare As Integer

        If ((x.ImageIndex = 1) Or (y.ImageIndex = 1)) And (Not (x.ImageIndex = y.imageindex)) Then
            Return IIf(x.imageIndex > y.imageindex, 1, -1)
        End If

        If SortAs = SortOrder.Descending Then
            xItem = y
            yItem = x
        Else
            xItem = x
            yItem = y
        End If

        ' If a column's text fails to convert, or a row lacks that subitem, iCompare stays 0 and
        ' the pair counts as equal. Sizes above the integer range fail this way, and so do rows
        ' without a date column.
        Try
            Select Case Type
                Case SortType.SortGeneral
                    iCompare = xItem.SubItems(Column).Text.CompareTo((yItem.SubItems(Column).Text))

                Case SortType.SortNumeric
                    iCompare = CInt(xItem.SubItems(Column).Text).CompareTo(CInt(yItem.SubItems(Column).Text))

                Case SortType.SortDate

                    iCompare = CDate(xItem.SubItems(Column).Text).CompareTo(CDate(yItem.SubItems(Column).Text))

            End Select
        Catch
        End Try

        Return iCompare

    End Function

End Class
''' <summary>
''' Carries a dragged row and the name of the list it came from; both properties are plain fields
''' with no checks.
''' </summary>
Public Class CDragDropData
    Public Sub New()

    End Sub
    Private m_item As System.Windows.Forms.ListViewItem
    Private m_ListviewName As String
    Public Property [Item]() As System.Windows.Forms.ListViewItem
        Get
            Return m_item
        End Get
        Set(ByVal Value As System.Windows.Forms.ListViewItem)
            m_item = Value
        End Set
    End Property
    Public Property ListviewName() As String
        Get
            Return m_ListviewName
        End Get
        Set(ByVal Value As String)
            m_ListviewName = Value
        End Set
    End Property
End Class
