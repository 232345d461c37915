''' <summary>
''' Orders ListView items by the text of one subitem column, which defaults to 0, ascending when the
''' shared ListViewSort flag is 1 and descending otherwise.
''' </summary>
Class ListViewItemComparer
    Implements System.Collections.IComparer

    Private col As Integer

    Public Sub New()
        col = 0
    End Sub

    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        If ListViewSort = 1 Then
            Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
        Else
            ' Negating the comparison result reverses the order.
            Return (String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text) * -1)
        End If

    End Function
End Class
