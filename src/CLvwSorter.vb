''' <summary>
''' ListView sorter by one column and its kind of content: numbers by value, dates and text as
''' ListViewSorter orders them (dd/MM/yyyy dates chronologically, anything else as text).
''' </summary>
Public Class CLvwSorter
    Inherits ListViewSorter
    Implements IComparer

    Public Enum colType
        Alfanumeric
        Numeric
        Data
    End Enum

    Private ReadOnly Colonna As Integer
    Private ReadOnly Tipo As colType
    Private ReadOnly Ordine As SortOrder

    Public Sub New(ByVal column As Integer, ByVal tipoColonna As colType, ByVal sortOrder As SortOrder)
        MyBase.New(column, sortOrder)
        Colonna = column
        Tipo = tipoColonna
        Ordine = sortOrder
    End Sub

    Public Shadows Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If Tipo <> colType.Numeric Then Return MyBase.Compare(x, y)
        ' Numbers are read as the list shows them, in the current culture; text that is not a
        ' number counts as zero.
        Dim n1, n2 As Double
        Double.TryParse(CType(x, ListViewItem).SubItems(Colonna).Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, n1)
        Double.TryParse(CType(y, ListViewItem).SubItems(Colonna).Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, n2)
        If Ordine = SortOrder.Descending Then Return n2.CompareTo(n1)
        Return n1.CompareTo(n2)
    End Function

End Class
