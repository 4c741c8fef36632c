''' <summary>An error met while serving an RPC request; the server keeps the latest ones (HttpRpc.LastException(s)).</summary>
<Serializable()>
Public Class RpcException
    Inherits Exception

    Public ReadOnly Property MethodName As String

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal methodName As String)
        MyBase.New(message, innerException)
        Me.MethodName = methodName
    End Sub
End Class

''' <summary>The server no longer knows the client's authorization token; connect again for a new one.</summary>
<Serializable()>
Public Class RpcAuthTokenExpiredException
    Inherits Exception

    Public Sub New()
        MyBase.New("The authorization token has expired. Connect again to get a new token.")
    End Sub
End Class

''' <summary>The request reached the server without an authorization token.</summary>
<Serializable()>
Public Class RpcAuthTokenNullException
    Inherits Exception

    Public Sub New()
        MyBase.New("The request carried no authorization token. Connect first to get a token.")
    End Sub
End Class

''' <summary>The server holds no authorization token for this caller.</summary>
<Serializable()>
Public Class RpcAuthTokenNotFoundException
    Inherits Exception

    Public Sub New()
        MyBase.New("The server holds no authorization token for this caller. Connect again to get a token.")
    End Sub
End Class
