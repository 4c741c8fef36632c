''' <summary>
''' Offers the newer version found by the update check. UpdateData is the table read from
''' CurrentCSVersion.txt; its entries other than the version are shown as details. Yes means
''' download, No means not now.
''' </summary>
Public Class UpdateDialog

    Public Property UpdateData As Hashtable = Nothing
    Public Property InstalledVersion As String = String.Empty

    Private Sub UpdateDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If UpdateData Is Nothing Then Return
        LblVersions.Text = "Version " & CStr(UpdateData("Version")) & " is available. The installed version is " & InstalledVersion & "." & vbCrLf & "Would you like to download it now?"
        Dim Details As New System.Text.StringBuilder
        For Each Key As String In UpdateData.Keys.Cast(Of String).OrderBy(Function(k) k)
            If Key <> "Version" Then Details.AppendLine(Key & ": " & CStr(UpdateData(Key)))
        Next
        TxtDetails.Text = Details.ToString
    End Sub
End Class
