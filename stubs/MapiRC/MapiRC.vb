' Stand-in for MapiRC.exe, the modern-auth (sign-in) token helper of the MAPI library. It signs no
' one in: Get-ModernAuthToken and Refresh-ModernAuthToken answer with plainly fake tokens (marked
' "FAKE-"), over 011's HttpRpc server, to callers on this machine only. The port and the caller ID
' come from the environment it is started with (ListenPort, MapiRCID), where TokenCache reads them;
' started without them, it chooses them itself and carries them in its own environment.
Imports System.Net
Imports HttpRPC

Module MapiRC
    Private _authID As String
    ' The tokens issued, by refresh token: the UPN each was issued to.
    Private ReadOnly _issued As New Dictionary(Of String, String)

    Sub Main()
        Dim port As UShort = 0
        UShort.TryParse(Environment.GetEnvironmentVariable("ListenPort"), port)
        _authID = Environment.GetEnvironmentVariable("MapiRCID")
        If String.IsNullOrEmpty(_authID) OrElse port = 0 Then
            ' Started without them (as TokenCache starts it): a free port and a new ID are chosen,
            ' and the helper starts again in this same process with them in its environment.
            Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
            free.Start() : port = CUShort(CType(free.LocalEndpoint, IPEndPoint).Port) : free.Stop()
            Dim env = Environment.GetEnvironmentVariables.Keys.Cast(Of String).Where(Function(k) k <> "ListenPort" AndAlso k <> "MapiRCID").Select(Function(k) k & "=" & Environment.GetEnvironmentVariable(k))
            Dim argv = IO.File.ReadAllText("/proc/self/cmdline").TrimEnd(ChrW(0)).Split(ChrW(0))
            execve("/proc/self/exe", argv.Concat({Nothing}).ToArray, env.Concat({"ListenPort=" & port, "MapiRCID=" & Guid.NewGuid.ToString, Nothing}).ToArray)
            Console.Error.WriteLine("MapiRC: could not start again with its port and ID.")
            Environment.Exit(2)
        End If
        Dim server As New HttpRPC.HttpRpc("MapiRC", New IPAddress() {IPAddress.Loopback}, True, port)
        AddHandler server.ConnectionRequest, AddressOf OnConnect
        AddHandler server.GetDataRequest, AddressOf OnGetData
        server.Start()
        Console.WriteLine("MapiRC listening on port " & port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Private Declare Ansi Function execve Lib "libc" (ByVal path As String, ByVal argv As String(), ByVal envp As String()) As Integer

    Private Sub OnConnect(ByVal clientTimeOffset As Single, ByVal caller As IPAddress, ByVal authID As String, ByRef accept As Boolean, ByRef exception As Exception)
        accept = String.Equals(authID, _authID, StringComparison.Ordinal)
        If Not accept Then exception = New UnauthorizedAccessException("Unknown MapiRC caller ID.")
    End Sub

    Private Sub OnGetData(ByVal clientTimeOffset As Single, ByVal getDataName As String, ByVal parameters As Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As Exception, ByRef returnData As Object)
        Try
            Select Case getDataName
                Case "Get-ModernAuthToken"
                    returnData = Issue(CStr(parameters("username")))
                Case "Refresh-ModernAuthToken"
                    Dim refresh = CStr(parameters("refreshToken"))
                    Dim upn As String = Nothing
                    SyncLock _issued
                        If Not _issued.TryGetValue(refresh, upn) Then Throw New ArgumentException("Unknown refresh token.")
                        _issued.Remove(refresh)
                    End SyncLock
                    returnData = Issue(upn)
                Case Else
                    Throw New NotSupportedException("MapiRC does not answer '" & getDataName & "'.")
            End Select
            success = True
        Catch ex As Exception
            exception = ex
            success = False
        End Try
    End Sub

    ''' <summary>A fake token for a UPN: access token, expiry (UTC), object ID, refresh token, tenant
    ''' ID and UPN, in the order TokenCache reads them. The IDs are derived from the names.</summary>
    Private Function Issue(ByVal upn As String) As Object()
        If String.IsNullOrEmpty(upn) OrElse Not upn.Contains("@") Then Throw New ArgumentException("A UPN (user@domain) is required.")
        Dim refresh = "FAKE-REFRESH-" & Guid.NewGuid.ToString("N")
        SyncLock _issued
            _issued(refresh) = upn
        End SyncLock
        Return New Object() {"FAKE-ACCESS-" & Guid.NewGuid.ToString("N"), Date.UtcNow.AddHours(1), NameGuid(upn).ToString, refresh, NameGuid(upn.Substring(upn.IndexOf("@"c) + 1)).ToString, upn}
    End Function

    Private Function NameGuid(ByVal name As String) As Guid
        Using md5 = System.Security.Cryptography.MD5.Create
            Return New Guid(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(name.ToLowerInvariant)))
        End Using
    End Function
End Module
