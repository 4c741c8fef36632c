''' <summary>
''' One saved server credential of the credential store (clsCredentials).
''' </summary>
<Serializable()>
Public Class Connection
    Public Property Server As String
    Public Property Username As String
    Public Property Password As String
    Public Property DateCreated As Date = Now

    Public Sub New(ByVal server As String, ByVal account As String, ByVal password As String)
        Me.Server = server
        Me.Username = account
        Me.Password = password
    End Sub
End Class
