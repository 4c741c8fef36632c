Public Class frmConnectAs

    Private Sub frmConnectAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtUsername.Text = System.Environment.UserDomainName() & "\" & System.Environment.UserName
        ' Selecting the prefilled name lets typing replace it outright.
        txtUsername.SelectAll()
    End Sub
    Public ReadOnly Property Username() As String
        Get
            Return txtUsername.Text
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property
End Class
