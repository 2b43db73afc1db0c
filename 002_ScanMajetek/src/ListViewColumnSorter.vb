''' <summary>
''' IComparer for ListView.ListViewItemSorter. It compares one column's subitem text and applies the
''' direction set in Order.
''' </summary>
Public Class ListViewColumnSorter
    Implements System.Collections.IComparer

    Private ColumnToSort As Integer
    Private OrderOfSort As System.Windows.Forms.SortOrder
    Private ObjectCompare As System.Collections.CaseInsensitiveComparer

    Public Sub New(num As Integer)
        ' Initialize the column to sort by.
        ColumnToSort = num

        ' Initialize the sort order to 'none'.
        OrderOfSort = Windows.Forms.SortOrder.None

        ' Initialize the CaseInsensitiveComparer object.
        ObjectCompare = New System.Collections.CaseInsensitiveComparer()
    End Sub
    Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim compareResult As Integer
        Dim listviewX, listviewY As System.Windows.Forms.ListViewItem

        ' Cast the objects to be compared to ListViewItem objects.
        listviewX = CType(x, System.Windows.Forms.ListViewItem)
        listviewY = CType(y, System.Windows.Forms.ListViewItem)

        ' Compare the two items.
        If ColumnToSort = 0 Then
            ' Column 0 is compared as integers, so "10" sorts after "9". Every item's text in that
            ' column must convert to Integer, or Compare throws.
            compareResult = ObjectCompare.Compare(CType(listviewX.SubItems(ColumnToSort).Text, Integer), CType(listviewY.SubItems(ColumnToSort).Text, Integer))
        Else
            ' Every other column is compared as text, ignoring case.
            compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text,
                                                    listviewY.SubItems(ColumnToSort).Text)
        End If

        ' Calculate the return value.
        If OrderOfSort = Windows.Forms.SortOrder.Ascending Then
            ' Ascending sort is selected, return typical result of tring comparison.
            Return compareResult
        ElseIf OrderOfSort = Windows.Forms.SortOrder.Descending Then
            ' Descending sort is selected, return negative result of compare operation.
            Return (-compareResult)
        Else
            ' Return '0' to indicate that the two elements are equal.
            Return 0
        End If
    End Function
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property
    ''' <summary>
    ''' Order starts as None, and with None every pair compares equal. Set Ascending or Descending
    ''' before sorting, or the sort changes nothing.
    ''' </summary>
    Public Property Order() As System.Windows.Forms.SortOrder
        Set(ByVal Value As System.Windows.Forms.SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
