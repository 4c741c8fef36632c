''' <summary>
''' Sorts list view rows on the text of one column, in the order given.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Private _Column As Integer
    Private _Order As SortOrder

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        _Column = column
        _Order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim Result As Integer = String.Compare(CType(x, ListViewItem).SubItems(_Column).Text, CType(y, ListViewItem).SubItems(_Column).Text)
        If _Order = SortOrder.Descending Then Result = -Result
        Return Result
    End Function
End Class
