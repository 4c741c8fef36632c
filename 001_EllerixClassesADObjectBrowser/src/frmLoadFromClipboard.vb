''' <summary>
''' Form that, on loading, gives keyboard focus to the details text box.
''' </summary>
Public Class frmLoadFromClipboard

    Private Sub frmLoadFromClipboard_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtDetails.Focus()
    End Sub
End Class
