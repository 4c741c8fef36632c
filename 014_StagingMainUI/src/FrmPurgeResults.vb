''' <summary>
''' Lists the outcome of a stale object purge, one line per selected object; lines with an error
''' or warning are shown in red.
''' </summary>
Public Class FrmPurgeResults

    Friend _results As List(Of FrmStaleAccounts.PurgeResults) = Nothing

    Private Sub FrmPurgeResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _results Is Nothing Then Return
        For Each Result As FrmStaleAccounts.PurgeResults In _results
            Dim Item As ListViewItem = LvResults.Items.Add(Result.DisplayName)
            Item.SubItems.Add(Result.Status)
            Item.SubItems.Add(Result.SourceGuid.ToString)
            Item.SubItems.Add(Result.TargetGUID.ToString)
            If Result.HasError Then Item.ForeColor = Color.Red
        Next
    End Sub
End Class
