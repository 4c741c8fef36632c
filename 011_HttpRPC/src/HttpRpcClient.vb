Imports System.Net
Imports System.Threading
Imports System.IO

Public Class HttpRpcClient

    Shared Sub New()
        FZ.IgnoredTypeNames.Add("System.Runtime.Serialization.SafeSerializationManager")
    End Sub

    ''' <summary>Constructs a client for the HTTP-RPC API of a remote server.</summary>
    ''' <param name="remoteHostName">The target host name of the remote server to query. "." means the local machine.</param>
    ''' <param name="remotePort">The target port to query for the remote service.</param>
    ''' <param name="urlBase">Base path of the service on the server, for use behind a reverse proxy. Default is the root path.</param>
    Sub New(remoteHostName As String, remotePort As UInt16, Optional urlBase As String = "")
        _remoteHost = remoteHostName
        If _remoteHost = "." Then _remoteHost = "localhost"
        _remotePort = remotePort
        _baseUrl = urlBase
        If Not _baseUrl.StartsWith("/") Then _baseUrl = "/" & _baseUrl
        _baseUrl = _baseUrl.TrimEnd("/")
        ServicePointManager.DefaultConnectionLimit = 2 '(one read, one write)
        _connectionLostSignaler = New EventWaitHandle(False, EventResetMode.ManualReset, Diagnostics.Process.GetCurrentProcess.ProcessName & ".ConnectionLostEvent." & remoteHostName)
    End Sub

    Public Sub ChangePort(newPort As UInt16)
        _remotePort = newPort
    End Sub

    Public Sub ChangeRemoteHost(newHost As String)
        _remoteHost = newHost
    End Sub

    Protected Overridable Sub onAuthTokenExpired(ByRef suppressException As Boolean, ByRef retryRequest As Boolean)
        RaiseEvent AuthTokenExpired(suppressException, retryRequest)
    End Sub
    Protected Overridable Sub onAuthTokenNull(ByRef suppressException As Boolean, ByRef retryRequest As Boolean)
        RaiseEvent AuthTokenNull(suppressException, retryRequest)
    End Sub
    Protected Overridable Sub onAuthTokenNotFound(ByRef suppressException As Boolean, ByRef retryRequest As Boolean)
        RaiseEvent AuthTokenNotFound(suppressException, retryRequest)
    End Sub

    Public Shared ReadOnly Property ConnectionLostWaitHandleNamePattern As String
        Get
            Return "iDNSProxy.ConnectionLostEvent.{0}"
        End Get
    End Property
    Public ReadOnly Property ConnectionLostWaitHandle
        Get
            Return _connectionLostSignaler
        End Get
    End Property

    Private Function GetRequest(action As String, objectName As String) As HttpWebRequest
        If String.IsNullOrEmpty(_authToken) Then
            Throw New InvalidOperationException("Cannot generate the request because the current authorization token is null or empty.  Call the connect method to get a token.")
        End If
        If String.IsNullOrEmpty(objectName) Then Throw New InvalidOperationException("Cannot generate the request because no 'objectName' value was provided.")
        Dim req As WebRequest = If(_remoteHost = ".", WebRequest.Create("http://localhost:" & _remotePort & _baseUrl & "/" & action & "?objectName=" & Uri.EscapeDataString(objectName) & "&utcOffset=" & TimeZoneInfo.Local.BaseUtcOffset.TotalHours), WebRequest.Create("http://" & _remoteHost & ":" & _remotePort & _baseUrl & "/" & action & "?objectName=" & Uri.EscapeDataString(objectName) & "&utcOffset=" & TimeZoneInfo.Local.BaseUtcOffset.TotalHours))
        req.Method = "POST"
        req.Headers.Add("X-AuthToken", _authToken)
        Return CType(req, HttpWebRequest)
    End Function

    ''' <summary>
    ''' Connects to the end-point using the specified name as AuthID and returns if succeeded.
    ''' </summary>
    ''' <returns>True if connected or reconnected, else false.</returns>
    ''' <remarks>AuthID should be unique per instance/task but may be a combination of more than one instance (the end point doesn't care), normally it's based on the Process/Service name and it's NETBIOS PC name.</remarks>
    Public Overridable Function Connect(AuthID As String, Optional ThrowExceptions As Boolean = False) As Boolean

Label1:

        Dim req As WebRequest = WebRequest.Create(String.Format("http://{0}:{1}{2}/connect?clientTime={3}&utcOffset={4}", _remoteHost, _remotePort, _baseUrl, DateTime.Now.ToString("o"), TimeZoneInfo.Local.BaseUtcOffset.TotalHours))
        req.Headers.Add("X-AuthID", AuthID)

        Dim resp As WebResponse = Nothing
        Try
            resp = req.GetResponse
            _lastActivity = DateTime.Now
        Catch ex As WebException
            If _connected Then
                RaiseEvent ConnectionFail()
                _connectionLostSignaler.Set()
            End If
            _connected = False
            resp = ex.Response 'Closed at End Using, whichever way the block below is left, so its pooled connection is released.
            Using resp
                If resp IsNot Nothing AndAlso resp.ContentLength <> 0 Then
                    If resp.ContentType = "object/exception" Then
                        Dim remoteException As Exception = Nothing
                        Try
                            Using rs As Stream = resp.GetResponseStream
                                Using ms As New MemoryStream(CInt(resp.ContentLength))
                                    StreamHelper.CopyTo(rs, ms)
                                    ms.Position = 0
                                    remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                End Using
                            End Using
                        Catch ex2 As Exception
                        End Try
                        If remoteException IsNot Nothing AndAlso ThrowExceptions Then Throw remoteException
                        Return False
                    ElseIf resp.ContentType = "authentication/tokenexpired" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenExpired(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenExpiredException()
                    ElseIf resp.ContentType = "authentication/nulltoken" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNull(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNullException()
                    ElseIf resp.ContentType = "authentication/tokennotfound" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNotFound(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                    Else
                        If ThrowExceptions Then Throw New WebException(ex.Status.ToString & "+" & CType(resp, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & resp.ContentType & "'.", WebExceptionStatus.UnknownError)
                    End If
                Else
                    If ThrowExceptions Then Throw New WebException("Error during connection response from remote: " & ex.Status)
                End If
            End Using
            If resp IsNot Nothing Then resp.Close()
            If ThrowExceptions Then Throw ex Else Return False
        Catch ex As Exception
            If resp IsNot Nothing Then resp.Close()
            If ThrowExceptions Then Throw ex Else Return False
        End Try
        If TypeOf resp Is HttpWebResponse Then
            Using r2 As HttpWebResponse = CType(resp, HttpWebResponse)
                If r2.StatusCode = HttpStatusCode.OK AndAlso r2.ContentLength <> 0 Then
                    If r2.ContentType = "text/plain" Then
                        Using sr As New StreamReader(r2.GetResponseStream)
                            If sr.ReadToEnd = "AuthOK" Then
                                _authToken = resp.Headers("X-AuthToken")
                                If String.IsNullOrEmpty(_authToken) Then
                                    _connected = False
                                    'In theory a service that implements the API should only give a non-empty token if the remote connection had succeeded.
                                    Throw New InvalidOperationException("The remote endpoint did not return an authorization token.")
                                Else
                                    If Not _connected Then
                                        _connected = True
                                        _connectionLostSignaler.Reset()
                                        Dim t As New Thread(Sub()
                                                                'If something clears this event before the connection closed, then perhaps the communication or something failed and we need to retry.
                                                                Do Until _connectionLostSignaler.WaitOne(5000)
                                                                Loop
                                                                _connected = False
                                                                RaiseEvent ConnectionFail()
                                                                If ConnectionLostEvent IsNot Nothing Then RaiseEvent ConnectionLost(req.RequestUri.Host, "connect")
                                                            End Sub)
                                        t.Name = "HttpRPC.HttpRpcClient.ConnectionLost"
                                        t.IsBackground = True
                                        t.Start() 'This thread will terminate when this object or the event are destroyed.
                                    End If
                                    Return True
                                End If
                            End If
                        End Using
                    ElseIf r2.ContentType = "object/exception" Then
                        Dim remoteException As Exception = Nothing
                        Try
                            Using ris As Stream = r2.GetResponseStream
                                Using ms As New MemoryStream(CInt(resp.ContentLength))
                                    StreamHelper.CopyTo(ris, ms)
                                    ms.Position = 0
                                    remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                        If remoteException IsNot Nothing AndAlso ThrowExceptions Then Throw remoteException
                        Return False
                    Else
                        Throw New WebException("Server responded with a content of: '" & resp.ContentType & "'.", WebExceptionStatus.UnknownError)
                    End If
                End If
            End Using
        End If
        Return False
    End Function

    Public Function Disconnect() As Boolean
        Dim req As WebRequest = WebRequest.Create("http://" & _remoteHost & ":" & _remotePort & _baseUrl & "/disconnect")
        req.Headers.Add("X-AuthToken", _authToken)
        Try
            Using resp As WebResponse = req.GetResponse
                If TypeOf resp Is HttpWebResponse AndAlso CType(resp, HttpWebResponse).StatusCode = HttpStatusCode.OK Then
                    _authToken = ""
                    _connected = False
                    Return True
                End If
            End Using
        Catch ex As Exception
            _lastException = ex
        End Try
        _connected = False
        Return False
    End Function

    Public Function CreateParametersObject() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    End Function
    Public Function CreateParametersObject(ParamArray args() As KeyValuePair(Of String, Object)) As Dictionary(Of String, Object)
        Dim r As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each kvp In args
            r(kvp.Key) = kvp.Value
        Next
        Return r
    End Function
    Public Function CreateParametersObject(args As IEnumerable(Of KeyValuePair(Of String, Object))) As Dictionary(Of String, Object)
        Dim r As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each kvp In args
            r(kvp.Key) = kvp.Value
        Next
        Return r
    End Function
    Public Function CreateParametersObject(args As IEnumerable(Of Object())) As Dictionary(Of String, Object)
        Dim r As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each arr As Object() In args
            If arr IsNot Nothing Then
                If arr.Length > 2 Then Throw New ApplicationException("Input array has an elment with more than 2 values")
                If arr.Length = 0 Then Throw New ApplicationException("Input array has an element with no values")
                If TypeOf arr(0) IsNot String Then Throw New InvalidCastException("Input array has an element where the first value is not a string")
                If arr.Length = 1 Then
                    r(CStr(arr(0))) = Nothing
                Else
                    r(CStr(arr(0))) = arr(1)
                End If
            End If
        Next
        Return r
    End Function
    Public Function CreateParametersObject(ParamArray args As Object()()) As Dictionary(Of String, Object)
        Dim r As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each arr As Object() In args
            If arr IsNot Nothing Then
                If arr.Length > 2 Then Throw New ApplicationException("Input array has an elment with more than 2 values")
                If arr.Length = 0 Then Throw New ApplicationException("Input array has an element with no values")
                If TypeOf arr(0) IsNot String Then Throw New InvalidCastException("Input array has an element where the first value is not a string")
                If arr.Length = 1 Then
                    r(CStr(arr(0))) = Nothing
                Else
                    r(CStr(arr(0))) = arr(1)
                End If
            End If
        Next
        Return r
    End Function

    Protected Overridable Function [Do](actionName As String, ParamArray parameters As Object()) As Boolean
        Dim dict As New Dictionary(Of String, Object)
        For cnt = 0 To parameters.Length - 1
            dict("value" & cnt & "") = parameters(cnt)
        Next
        Return [Do](actionName, dict)
    End Function

    Protected Overridable Function [Do](actionName As String, Optional parameters As Dictionary(Of String, Object) = Nothing) As Boolean
Label1:
        Dim req As HttpWebRequest = GetRequest("DO", actionName)
        If parameters IsNot Nothing Then
            Dim bin As MemoryStream = FZ.Freeze({parameters}, True, Nothing)
            req.ContentLength = bin.Length
            Try
                Using reqstr As Stream = req.GetRequestStream
                    StreamHelper.CopyTo(bin, reqstr)
                End Using
            Catch ex As WebException
                Select Case ex.Status
                    Case WebExceptionStatus.NameResolutionFailure,
                         WebExceptionStatus.ConnectFailure,
                         WebExceptionStatus.SendFailure,
                         WebExceptionStatus.ConnectionClosed,
                         WebExceptionStatus.KeepAliveFailure,
                         WebExceptionStatus.Timeout,
                         WebExceptionStatus.UnknownError
                        _connected = False
                        RaiseEvent [ConnectionFail]()
                        _connectionLostSignaler.Set()
                End Select
                Using ers As WebResponse = ex.Response 'Close it
                    If ers IsNot Nothing AndAlso ers.ContentLength <> 0 Then
                        If ers.ContentType = "object/exception" Then
                            Dim remoteException As Exception = Nothing
                            Try
                                Using ris As Stream = ers.GetResponseStream
                                    Using ms As New MemoryStream(CInt(ers.ContentLength))
                                        StreamHelper.CopyTo(ris, ms)
                                        ms.Position = 0
                                        remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                    End Using
                                End Using
                            Catch ex2 As Exception
                            End Try
                            If remoteException IsNot Nothing Then Throw remoteException
                            Return False
                        Else
                            Throw New WebException(ex.Status.ToString & "+" & CType(ers, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & ers.ContentType & "'.", WebExceptionStatus.UnknownError)
                        End If
                    Else
                        If ers Is Nothing Then Throw New WebException("Error during connection request to remote: " & ex.Status)
                        If ers.ContentType = "authentication/tokenexpired" Then
                            'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                            Dim suppress As Boolean, retry As Boolean
                            onAuthTokenExpired(suppress, retry)
                            If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                            'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                            If Not suppress Then Throw New RpcAuthTokenExpiredException()
                        ElseIf ers.ContentType = "authentication/nulltoken" Then
                            'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                            Dim suppress As Boolean, retry As Boolean
                            onAuthTokenNull(suppress, retry)
                            If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                            'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                            If Not suppress Then Throw New RpcAuthTokenNullException()
                        ElseIf ers.ContentType = "authentication/tokennotfound" Then
                            'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                            Dim suppress As Boolean, retry As Boolean
                            onAuthTokenNotFound(suppress, retry)
                            If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                            'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                            If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                        Else
                            Throw New WebException("Error during connection request to remote: " & ex.Status)
                        End If
                    End If
                End Using
                Return False
            Catch ex As Exception
                Throw
            End Try
            bin = Nothing
        Else
            req.ContentLength = 0
        End If
        Try
            Using res As WebResponse = req.GetResponse
                If TypeOf res Is HttpWebResponse AndAlso CType(res, HttpWebResponse).StatusCode = HttpStatusCode.OK Then
                    Return True
                End If
            End Using
        Catch ex1 As WebException
            Select Case ex1.Status
                Case WebExceptionStatus.NameResolutionFailure,
                     WebExceptionStatus.ConnectFailure,
                     WebExceptionStatus.SendFailure,
                     WebExceptionStatus.ConnectionClosed,
                     WebExceptionStatus.KeepAliveFailure,
                     WebExceptionStatus.Timeout,
                     WebExceptionStatus.UnknownError
                    _connected = False
                    RaiseEvent [ConnectionFail]()
                    _connectionLostSignaler.Set()
            End Select
            Using ers As WebResponse = ex1.Response 'Close it
                If ers IsNot Nothing AndAlso ers.ContentLength <> 0 Then
                    If ers.ContentType = "object/exception" Then
                        Dim remoteException As Exception = Nothing
                        Try
                            Using ris As Stream = ers.GetResponseStream
                                Using ms As New MemoryStream(CInt(ers.ContentLength))
                                    StreamHelper.CopyTo(ris, ms)
                                    ms.Position = 0
                                    remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                        If remoteException IsNot Nothing Then Throw remoteException
                        Return False
                    ElseIf ers.ContentType = "authentication/tokenexpired" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenExpired(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenExpiredException()
                    ElseIf ers.ContentType = "authentication/nulltoken" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNull(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNullException()
                    ElseIf ers.ContentType = "authentication/tokennotfound" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNotFound(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                    Else
                        Throw New WebException(ex1.Status.ToString & "+" & CType(ers, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & ers.ContentType & "'.", WebExceptionStatus.UnknownError)
                    End If
                Else
                    Throw New WebException("Error during connection response from remote: " & ex1.Status)
                End If
            End Using
            Return False
        Catch ex As Exception
            Throw
        End Try
        Return False

    End Function

    Protected Overridable Function [Get](objectName As String, ParamArray parameters As Object()) As Object
        Dim dict As New Dictionary(Of String, Object)
        For cnt = 0 To parameters.Length - 1
            dict("value" & cnt & "") = parameters(cnt)
        Next
        Return [Get](objectName, dict)
    End Function

    Protected Overridable Function [Get](objectName As String, Optional parameters As Dictionary(Of String, Object) = Nothing) As Object
Label1:
        Dim req As HttpWebRequest = GetRequest("GET", objectName)
        If parameters IsNot Nothing Then
            Dim bin As MemoryStream = FZ.Freeze({parameters}, True, Nothing)
            req.ContentLength = bin.Length
            Try
                Using reqstr As Stream = req.GetRequestStream
                    StreamHelper.CopyTo(bin, reqstr)
                End Using
            Catch ex As WebException
                Select Case ex.Status
                    Case WebExceptionStatus.NameResolutionFailure,
                         WebExceptionStatus.ConnectFailure,
                         WebExceptionStatus.SendFailure,
                         WebExceptionStatus.ConnectionClosed,
                         WebExceptionStatus.KeepAliveFailure,
                         WebExceptionStatus.Timeout,
                         WebExceptionStatus.UnknownError
                        _connected = False
                        RaiseEvent [ConnectionFail]()
                        _connectionLostSignaler.Set()
                End Select
                Using ers As WebResponse = ex.Response 'Close it
                    If ers IsNot Nothing AndAlso ers.ContentLength <> 0 Then
                        If ers.ContentType = "object/exception" Then
                            Dim remoteException As Exception = Nothing
                            Try
                                Using ris As Stream = ers.GetResponseStream
                                    Using ms As New MemoryStream(CInt(ers.ContentLength))
                                        StreamHelper.CopyTo(ris, ms)
                                        ms.Position = 0
                                        remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                    End Using
                                End Using
                            Catch ex2 As Exception
                            End Try
                            If remoteException IsNot Nothing Then Throw remoteException
                        Else
                            If ers.ContentType = "authentication/tokenexpired" Then
                                'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                                Dim suppress As Boolean, retry As Boolean
                                onAuthTokenExpired(suppress, retry)
                                If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                                'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                                If Not suppress Then Throw New RpcAuthTokenExpiredException()
                            ElseIf ers.ContentType = "authentication/nulltoken" Then
                                'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                                Dim suppress As Boolean, retry As Boolean
                                onAuthTokenNull(suppress, retry)
                                If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                                'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                                If Not suppress Then Throw New RpcAuthTokenNullException()
                            ElseIf ers.ContentType = "authentication/tokennotfound" Then
                                'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                                Dim suppress As Boolean, retry As Boolean
                                onAuthTokenNotFound(suppress, retry)
                                If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                                'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                                If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                            Else
                                Throw New WebException(ex.Status.ToString & "+" & CType(ers, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & ers.ContentType & "'.", WebExceptionStatus.UnknownError)
                            End If
                        End If
                    Else
                        Throw New WebException("Error during connection request to remote: " & ex.Status)
                    End If
                End Using
            Catch ex As Exception
                Throw
            End Try
            bin = Nothing
        Else
            req.ContentLength = 0
        End If
        Try
            Using res As WebResponse = req.GetResponse
                If TypeOf res Is HttpWebResponse Then
                    Dim r2 As HttpWebResponse = CType(res, HttpWebResponse)
                    If r2.StatusCode = HttpStatusCode.OK AndAlso r2.ContentLength <> 0 Then
                        If r2.ContentType = "object/binary" Then
                            Try
                                Using ris As Stream = r2.GetResponseStream
                                    Using ms As New MemoryStream(CInt(r2.ContentLength))
                                        StreamHelper.CopyTo(ris, ms)
                                        ms.Position = 0
                                        Return FZ.Thaw(CType(ms, Stream))
                                    End Using
                                End Using
                            Catch ex As Exception
                                _lastException = ex
                                Throw
                            End Try
                        ElseIf r2.ContentType = "object/null" Then
                            Return Nothing
                        ElseIf r2.ContentType = "text/plain" Then
                            Using sr As New StreamReader(r2.GetResponseStream)
                                Return sr.ReadToEnd
                            End Using
                        ElseIf r2.ContentType = "int64/datetime" Then
                            'Not sure why I used this.  I think because it embedded a timezone into the 64bit value which I saw in the serializer code
                            Using sr As Stream = r2.GetResponseStream
                                Dim data(0 To 7) As Byte
                                sr.Read(data, 0, 8)
                                Return New Date(BitConverter.ToInt64(data, 0))
                            End Using
                        Else
                            Throw New WebException("Unknown response data of '" & r2.ContentType & "' of " & r2.ContentLength & " bytes.", WebExceptionStatus.UnknownError)
                        End If
                    End If
                End If
            End Using
        Catch ex1 As WebException
            Select Case ex1.Status
                Case WebExceptionStatus.NameResolutionFailure,
                     WebExceptionStatus.ConnectFailure,
                     WebExceptionStatus.SendFailure,
                     WebExceptionStatus.ConnectionClosed,
                     WebExceptionStatus.KeepAliveFailure,
                     WebExceptionStatus.Timeout,
                     WebExceptionStatus.UnknownError
                    _connected = False
                    RaiseEvent [ConnectionFail]()
                    _connectionLostSignaler.Set()
            End Select
            Using ers As WebResponse = ex1.Response 'Close it
                If ers IsNot Nothing AndAlso ers.ContentLength <> 0 Then
                    If ers.ContentType = "object/exception" Then
                        Dim remoteException As Exception = Nothing
                        Try
                            Using ris As Stream = ers.GetResponseStream
                                Using ms As New MemoryStream(CInt(ers.ContentLength))
                                    StreamHelper.CopyTo(ris, ms)
                                    ms.Position = 0
                                    remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                        If remoteException IsNot Nothing Then Throw remoteException
                    ElseIf ers.ContentType = "authentication/tokenexpired" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenExpired(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenExpiredException()
                    ElseIf ers.ContentType = "authentication/nulltoken" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNull(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNullException()
                    ElseIf ers.ContentType = "authentication/tokennotfound" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNotFound(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                    Else
                        Throw New WebException(ex1.Status.ToString & "+" & CType(ers, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & ers.ContentType & "'.", WebExceptionStatus.UnknownError)
                    End If
                Else
                    Throw New WebException("Error during connection response from remote: " & ex1.Status)
                End If
            End Using
            'This should have raised an exception... let it go.
        Catch ex As Exception
            Throw
        End Try
        Return Nothing

    End Function

    Public Function GetTime() As DateTime?
        Dim x As Object = [Get]("Time", CType(Nothing, Dictionary(Of String, Object)))
        If TypeOf x Is DateTime Then Return DirectCast(x, DateTime?)
        Return Nothing
    End Function

    Protected Overridable Function [Set](objectName As String, ByVal value As Object, ParamArray parameters As Object()) As Boolean
        Dim dict As New Dictionary(Of String, Object)
        For cnt = 0 To parameters.Length - 1
            dict("value" & cnt & "") = parameters(cnt)
        Next
        Return [Set](objectName, value, dict)
    End Function

    Protected Overridable Function [Set](objectName As String, value As Object, Optional parameters As Dictionary(Of String, Object) = Nothing) As Boolean
Label1:
        Dim req As HttpWebRequest = GetRequest("SET", objectName)
        If parameters IsNot Nothing OrElse value IsNot Nothing Then

            Dim bin As MemoryStream = FZ.Freeze({parameters, value}, True, Nothing)
            req.ContentLength = bin.Length
            Try
                Using reqstr As Stream = req.GetRequestStream
                    StreamHelper.CopyTo(bin, reqstr)
                End Using
            Catch ex As WebException
                Select Case ex.Status
                    Case WebExceptionStatus.NameResolutionFailure,
                         WebExceptionStatus.ConnectFailure,
                         WebExceptionStatus.SendFailure,
                         WebExceptionStatus.ConnectionClosed,
                         WebExceptionStatus.KeepAliveFailure,
                         WebExceptionStatus.Timeout,
                         WebExceptionStatus.UnknownError
                        _connected = False
                        RaiseEvent [ConnectionFail]()
                        _connectionLostSignaler.Set()
                End Select
                Using ers As WebResponse = ex.Response 'Close it
                    If ers IsNot Nothing AndAlso ers.ContentLength <> 0 Then
                        If ers.ContentType = "object/exception" Then
                            Dim remoteException As Exception = Nothing
                            Try
                                Using ris As Stream = ers.GetResponseStream
                                    Using ms As New MemoryStream(CInt(ers.ContentLength))
                                        StreamHelper.CopyTo(ris, ms)
                                        ms.Position = 0
                                        remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                    End Using
                                End Using
                            Catch ex2 As Exception
                            End Try
                            If remoteException IsNot Nothing Then Throw remoteException
                            Return False
                        Else
                            Throw New WebException(ex.Status.ToString & "+" & CType(ers, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & ers.ContentType & "'.", WebExceptionStatus.UnknownError)
                        End If
                    Else
                        If ers Is Nothing Then Throw New WebException("Error during connection request to remote: " & ex.Status)
                        If ers.ContentType = "authentication/tokenexpired" Then
                            'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                            Dim suppress As Boolean, retry As Boolean
                            onAuthTokenExpired(suppress, retry)
                            If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                            'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                            If Not suppress Then Throw New RpcAuthTokenExpiredException()
                        ElseIf ers.ContentType = "authentication/nulltoken" Then
                            'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                            Dim suppress As Boolean, retry As Boolean
                            onAuthTokenNull(suppress, retry)
                            If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                            'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                            If Not suppress Then Throw New RpcAuthTokenNullException()
                        ElseIf ers.ContentType = "authentication/tokennotfound" Then
                            'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                            Dim suppress As Boolean, retry As Boolean
                            onAuthTokenNotFound(suppress, retry)
                            If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                            'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                            If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                        Else
                            Throw New WebException("Error during connection request to remote: " & ex.Status)
                        End If
                    End If
                End Using
                Return False
            Catch ex As Exception
                Throw
            End Try
            bin = Nothing
        Else
            req.ContentLength = 0
        End If
        Try
            Using res As WebResponse = req.GetResponse
                If TypeOf res Is HttpWebResponse AndAlso CType(res, HttpWebResponse).StatusCode = HttpStatusCode.OK Then
                    Return True
                End If
            End Using
            Return False
        Catch ex1 As WebException
            Select Case ex1.Status
                Case WebExceptionStatus.NameResolutionFailure,
                     WebExceptionStatus.ConnectFailure,
                     WebExceptionStatus.SendFailure,
                     WebExceptionStatus.ConnectionClosed,
                     WebExceptionStatus.KeepAliveFailure,
                     WebExceptionStatus.Timeout,
                     WebExceptionStatus.UnknownError
                    _connected = False
                    RaiseEvent [ConnectionFail]()
                    _connectionLostSignaler.Set()
            End Select
            Using ers As WebResponse = ex1.Response 'Close it
                If ers IsNot Nothing AndAlso ers.ContentLength <> 0 Then
                    If ers.ContentType = "object/exception" Then
                        Dim remoteException As Exception = Nothing
                        Try
                            Using ris As Stream = ers.GetResponseStream
                                Using ms As New MemoryStream(CInt(ers.ContentLength))
                                    StreamHelper.CopyTo(ris, ms)
                                    ms.Position = 0
                                    remoteException = CType(FZ.Thaw(CType(ms, Stream)), Exception)
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                        If remoteException IsNot Nothing Then Throw remoteException
                        Return False
                    ElseIf ers.ContentType = "authentication/tokenexpired" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenExpired(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenExpiredException()
                    ElseIf ers.ContentType = "authentication/nulltoken" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNull(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNullException()
                    ElseIf ers.ContentType = "authentication/tokennotfound" Then
                        'Special status returned from the client server - should have been caught earlier but wasn't for some reason, like the client lost power and just restarted but it's prior token identifiers where lost...
                        Dim suppress As Boolean, retry As Boolean
                        onAuthTokenNotFound(suppress, retry)
                        If retry Then GoTo Label1 'The event handler has updated the _authToken so try again, perhaps... I considered recursion (calling the same function with suppress set as the retry) but it's not worth it in this case.
                        'perhaps?  It means something went wrong with the event handler (out of tokens, etc.), so throw the intended exception
                        If Not suppress Then Throw New RpcAuthTokenNotFoundException()
                    Else
                        Throw New WebException(ex1.Status.ToString & "+" & CType(ers, HttpWebResponse).StatusCode.ToString & ". Server responded with a content of: '" & ers.ContentType & "'.", WebExceptionStatus.UnknownError)
                    End If
                Else
                    Throw New WebException("Error during connection response from remote: " & ex1.Status)
                End If
            End Using
            Return False
        Catch ex As Exception
            Throw
        End Try
        Return False
    End Function


    Public Function TestConnection() As Boolean
        Return [Do]("ConnectionTest")
    End Function

    Public ReadOnly Property IsConnected As Boolean
        Get
            Try
                Return _connected
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property


    Public ReadOnly Property LastException() As Exception
        Get
            Return _lastException
        End Get
    End Property

    Public ReadOnly Property RemoteHost As String
        Get
            Return _remoteHost
        End Get
    End Property

    Public Event ConnectionFail()
    Public Event AuthTokenExpired(ByRef suppressExceptions As Boolean, ByRef retryRequest As Boolean)
    Public Event AuthTokenNull(ByRef suppressExceptions As Boolean, ByRef retryRequest As Boolean)
    Public Event AuthTokenNotFound(ByRef suppressExceptions As Boolean, ByRef retryRequest As Boolean)

    Public Shared Event ConnectionLost(connectionHost As String, action As String)

    Private _baseUrl As String = "", _authToken As String, _lastException As Exception, _remoteHost As String, _remotePort As UInt16, _lastActivity As DateTime, _connectionLostSignaler As EventWaitHandle
    Protected _connected As Boolean
End Class
