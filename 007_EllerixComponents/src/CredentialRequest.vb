Imports System.IO
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Text

Namespace Global.SimpleWeb

    ''' <summary>
    ''' A one-off web page through which another administrator enters credentials for a domain:
    ''' CreateHost gives the host that serves it at uri; a submitted form raises
    ''' CredentialsReceived and then CloseReady.
    ''' </summary>
    <ServiceContract()>
    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
    Public Class CredentialRequest
        Public Event CloseReady()
        Public Event CredentialsReceived(ByVal username As String, ByVal domain As String, ByVal password As String)

        Private _domain, _username, _credentialUse, _productTitle As String
        Private _saveCreds As Boolean
        Public ReadOnly Property uri As String

        Public Shared Function CreateHost(ByVal domain As String, ByVal username As String, ByVal credentialUse As String, ByVal productTitle As String, ByVal saveCreds As Boolean, ByRef request As CredentialRequest) As WebServiceHost
            request = New CredentialRequest With {._domain = domain, ._username = username, ._credentialUse = credentialUse, ._productTitle = productTitle, ._saveCreds = saveCreds}
            ' A port the system hands out as free.
            Dim probe As New Sockets.TcpListener(IPAddress.Any, 0)
            probe.Start()
            Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            request._uri = "http://" & Dns.GetHostName & ":" & port & "/credentials/"
            Return New WebServiceHost(request, New Uri(request._uri))
        End Function

        <OperationContract(), WebGet(UriTemplate:="")>
        Public Function Page() As Stream
            Dim html As New StringBuilder
            html.Append("<html><body><h2>" & WebUtility.HtmlEncode(_productTitle) & "</h2>")
            html.Append("<p>Please enter the credentials of an account of " & WebUtility.HtmlEncode(_credentialUse) & " for the domain " & WebUtility.HtmlEncode(_domain) & ".</p>")
            If _saveCreds Then html.Append("<p>The credentials will be saved on the requesting computer.</p>")
            html.Append("<form method=""post"">Username: <input name=""username"" value=""" & WebUtility.HtmlEncode(_username) & """/><br/>")
            html.Append("Password: <input type=""password"" name=""password""/><br/><input type=""submit"" value=""Send""/></form></body></html>")
            Return HtmlPage(html.ToString)
        End Function

        <OperationContract(), WebInvoke(Method:="POST", UriTemplate:="")>
        Public Function Submit(ByVal form As Stream) As Stream
            Dim fields As New Dictionary(Of String, String)
            For Each pair As String In New StreamReader(form).ReadToEnd.Split("&"c)
                Dim parts() As String = pair.Split("="c)
                If parts.Length = 2 Then fields(parts(0)) = WebUtility.UrlDecode(parts(1))
            Next
            RaiseEvent CredentialsReceived(fields("username"), _domain, fields("password"))
            ' CloseReady closes the host: it is raised on another thread, so that this call returns and its reply goes first.
            Threading.ThreadPool.QueueUserWorkItem(Sub() RaiseEvent CloseReady())
            Return HtmlPage("<html><body><p>Thank you, the credentials were sent.</p></body></html>")
        End Function

        Private Shared Function HtmlPage(ByVal html As String) As Stream
            WebOperationContext.Current.OutgoingResponse.ContentType = "text/html"
            Return New MemoryStream(Encoding.UTF8.GetBytes(html))
        End Function
    End Class

End Namespace
