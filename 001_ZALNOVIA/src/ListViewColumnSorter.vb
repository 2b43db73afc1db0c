Imports System.Windows.Forms
Imports System.Collections


''' <summary>
''' Compares list rows by one column for ListView sorting. With order None, every row compares
''' equal.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer
    '''  Specifies the column to be sorted
    Private ColumnToSort As Integer
    ''' <summary>
    ''' Specifies the order in which to sort (i.e. 'Ascending').
    ''' </summary>
    Private OrderOfSort As SortOrder

    ''' Case insensitive comparer object
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()

        ' Inicializace column na pozici 0:
        ColumnToSort = 0

        ' Inicializuje typ řazení na 'none'
        OrderOfSort = SortOrder.None

        ' Inicializace pro záznam porovnání
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    ''' <summary>
    ''' Srovnává jeden ListViewItem proti druhému
    ''' </summary>
    ''' <param name="x">List view item protikus objektu</param>
    ''' <param name="y">List view item protikus objektu</param>
    ''' <returns>Vrací kladnou, zápornou nebo nulovou hodnotu závislost na relativním pořadí</returns>

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim compareResult As Integer

        ' Přetypování objektu na ListViewItems
        Dim listviewX As ListViewItem = CType(x, ListViewItem)
        Dim listviewY As ListViewItem = CType(y, ListViewItem)
        ' porovnání obou položek řádků ListView proti druhé
        If ColumnToSort = 0 Then
            ' Column 0 is compared as integers, so "9" sorts before "10", which a text comparison
            ' would reverse. Text that is not a number throws during sorting.
            compareResult = ObjectCompare.Compare(CType(listviewX.SubItems(ColumnToSort).Text, Integer), CType(listviewY.SubItems(ColumnToSort).Text, Integer))
        Else
            ' Other columns are compared as text, ignoring case.
            compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
        End If


        ' Vrátí výsledek podle otočeného výsledku:
        If OrderOfSort = SortOrder.Ascending Then
            ' Úzce zkontroluje řazení podle vzestupného pořadí.
            Return compareResult
        ElseIf OrderOfSort = SortOrder.Descending Then
            ' Úzce zkontroluje řazení podle sestupného pořadí protikusu objektu.
            Return (-compareResult)
        Else
            ' Vrací '0' na podporu původního pořadí.
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Poskytuje přístup do rozdělovací hodnoty. Změněn po stisknutí záhlaví.
    ''' </summary>
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ' Any column index is accepted here, but an index beyond a row's subitems fails when
            ' Compare runs.
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ''' <summary>
    ''' Zajišťuje přístup k současnému třídění. (Vzestupné nebo sestupné.)
    ''' </summary>
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property

End Class
