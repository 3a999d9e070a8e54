''' <summary>
''' Orders ListView items by the text of the subitem column given to the constructor, comparing as
''' dates when both texts match the date pattern and as plain strings otherwise, then negating the
''' result for descending order.
''' </summary>
Public Class ListViewSorter
    Implements IComparer

    Private col As Integer
    Private order As SortOrder
    Private dateFormat As String = "dd/MM/yyyy"

    Public Sub New(ByVal column As Integer, ByVal sortOrder As SortOrder)
        col = column
        order = sortOrder
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim lvi1 As ListViewItem = CType(x, ListViewItem)
        Dim lvi2 As ListViewItem = CType(y, ListViewItem)

        Dim str1 As String = lvi1.SubItems(col).Text
        Dim str2 As String = lvi2.SubItems(col).Text

        ' Prova a convertire le stringhe in DateTime
        Dim date1 As DateTime
        Dim date2 As DateTime
        Dim compareResult As Integer


        ' Both texts must parse for a date comparison, else both fall back to text: "02/01/2024"
        ' vs "10/12/2023" gives positive as dates but negative as strings.
        If DateTime.TryParseExact(str1, dateFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, date1) And
               DateTime.TryParseExact(str2, dateFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, date2) Then

            compareResult = DateTime.Compare(date1, date2)
        Else

            compareResult = String.Compare(str1, str2)
        End If

        ' Any order other than Descending, including None, keeps the ascending result.
        If order = SortOrder.Descending Then
            Return -compareResult
        Else
            Return compareResult
        End If
    End Function
End Class
