Imports System.Threading
Imports System.Net
Imports FreezeDriedJson
Imports EnEx
Imports System.Linq
Imports System.Collections.Specialized
Imports System.IO
''' <summary>
''' Hosts a small HTTP RPC endpoint on an HttpListener. A caller first calls the connect path to get
''' a GUID token stored under its IP address, then calls do, get or set with that token in the
''' X-AuthToken header. Each accepted request is read into memory, routed by path in ProcessRequest
''' and handed to overridable On* methods, which raise events for the host to answer; objects and
''' exceptions travel frozen with FZ. Start must run before any request is served, and it also
''' launches a background thread that drops tokens older than AuthTokenExpireAfterS. The token
''' dictionary is shared by that thread and the request callbacks, and every change to it happens
''' under SyncLock.
''' </summary>
Public Class HttpRpc
	Implements IDisposable

	''' <summary>
	''' Delegates with an empty address list and only then stores acceptAnyCaller, so IPAddress.Any
	''' is not added to AcceptedCallers on this path; the flag alone grants access in
	''' OnContextReceived.
	''' </summary>
	Public Sub New(ByVal baseUrl As String,
				   Optional ByVal acceptAnyCaller As Boolean = True,
				   Optional ByVal allowLocalHostConnect As Boolean = True,
				   Optional ByVal listenPort As UInt16 = 80)
		Me.New(baseUrl, New System.Net.IPAddress() {}, allowLocalHostConnect, listenPort)
		Me.AcceptAnyCaller = acceptAnyCaller
	End Sub
	Public Sub New(ByVal baseUrl As String,
				   Optional ByVal acceptedCallers() As System.Net.IPAddress = Nothing,
				   Optional ByVal allowLocalHostConnect As Boolean = True,
				   Optional ByVal listenPort As UInt16 = 80)
		' Fails before any state is set when the platform cannot run HttpListener.
		If Not System.Net.HttpListener.IsSupported Then Throw New NotSupportedException("The current operating system does not support the use of .NET's HttpListener class.")

		Me.SetBaseUrl(baseUrl)
		Me._port = listenPort
		' Port 0 means any free port; GetUnusedPort asks the OS for one and releases it again
		' before the listener binds it.
		If listenPort = 0 Then Me._port = GetUnusedPort()
		_connectionTokens = New System.Collections.Generic.Dictionary(Of System.Net.IPAddress, Dictionary(Of String, DateTime))

		_http = New System.Net.HttpListener
		_http.AuthenticationSchemes = AuthenticationSchemes.Anonymous
		Me._http.Prefixes.Add("http://*:" & CStr(CUInt(Me._port)) & _baseURL & "/")
		_allowLocalHostConnect = allowLocalHostConnect

		_acceptedCallers = New System.Collections.Generic.List(Of System.Net.IPAddress)
		If Me.AcceptAnyCaller Then
			Me.AcceptedCallers.Add(System.Net.IPAddress.Any)
		ElseIf acceptedCallers IsNot Nothing Then
			For Each ip In acceptedCallers
				Me.AcceptedCallers.Add(ip)
			Next
		End If
	End Sub

	Public ReadOnly Property Port As UInt16
		Get
			Return _port
		End Get
	End Property
	''' <summary>
	''' Binds a TcpListener to port 0 so the OS assigns an ephemeral port, reads that number from
	''' LocalEndpoint, then stops the listener so HttpListener can claim the port later.
	''' </summary>
	Private Function GetUnusedPort() As UInt16
		Dim TcpL As New System.Net.Sockets.TcpListener(IPAddress.Any, 0)
		Dim Port As UInt16
		TcpL.Start()
		Port = CType(CType(TcpL.LocalEndpoint, System.Net.IPEndPoint).Port, UInt16)
		TcpL.Stop()
		Return Port
	End Function

	''' <summary>
	''' Checks the X-AuthToken header against the tokens issued to this caller's IP. It returns OK
	''' when the token is found, Unauthorized when the header is missing, NotFound when the IP holds
	''' no tokens, and Gone (raising AuthTokenExpired) when the IP holds tokens but not this one.
	''' Each failure also names its reason through resultingContentType. Token matching ignores case
	''' because the per-IP dictionaries use OrdinalIgnoreCase.
	''' </summary>
	Private Function CheckAuthToken(ByVal caller As IPAddress,
									ByVal headers As System.Collections.Specialized.NameValueCollection,
									ByRef resultingContentType As String) _
									As Net.HttpStatusCode
		Dim AuthToken As String = headers.Item("X-AuthToken")
		If String.IsNullOrEmpty(AuthToken) Then
			resultingContentType = "authentication/nulltoken"
			Return Net.HttpStatusCode.Unauthorized
		Else
			If _connectionTokens.ContainsKey(caller) Then
				If _connectionTokens(caller).ContainsKey(AuthToken) Then
					Return Net.HttpStatusCode.OK
				Else
					RaiseEvent AuthTokenExpired(caller, AuthToken)
					resultingContentType = "authentication/tokenexpired"
					Return Net.HttpStatusCode.Gone
				End If
			Else
				resultingContentType = "authentication/tokennotfound"
				Return Net.HttpStatusCode.NotFound
			End If
		End If
	End Function
	''' <summary>
	''' Runs on the background thread created by Start. Each pass removes tokens issued more than
	''' _authTokenExpireAfterS seconds ago, then drops IP entries that are empty or Nothing, so
	''' CheckAuthToken reports NotFound rather than Gone for those IPs. Between passes it waits up
	''' to 60 seconds, and Dispose can wake it early.
	''' </summary>
	Private Sub CheckExpiredAuthTokens()
		While Me._quitRequested = False
			SyncLock _connectionTokens
				For Each Connection In _connectionTokens.Values
					' Age counts from the issue time stored at connect and is never refreshed by
					' use. With the default 3600, a token is removed on the first pass after it
					' turns one hour old, so it can live up to about 60 seconds longer.
					Dim Expired = From Token In Connection Where Now.Subtract(Token.Value).TotalSeconds > _authTokenExpireAfterS
					If Expired.Count Then
						' ToArray snapshots the matches so entries can be removed from the
						' dictionary being enumerated.
						For Each ExpiredTkn In Expired.ToArray
							Connection.Remove(ExpiredTkn.Key)
						Next
					End If
				Next
			End SyncLock
			SyncLock _connectionTokens
				' The ToArray copy is needed for the same reason: removing keys while enumerating
				' _connectionTokens directly would throw.
				For Each Connection In (From c In _connectionTokens Where c.Value Is Nothing OrElse c.Value.Count = 0).ToArray
					_connectionTokens.Remove(Connection.Key)
				Next
			End SyncLock
			' Rechecked here so a Dispose that arrived during the sweep ends the loop without
			' another 60-second wait.
			If _quitRequested Then Exit While
			SyncLock Me.lockerCheckExpiredAuthTokensDelay
				' Monitor.Wait releases the lock while sleeping, which lets Dispose take it and
				' Pulse.
				Monitor.Wait(Me.lockerCheckExpiredAuthTokensDelay, 60000)
			End SyncLock
		End While
	End Sub

	''' <summary>
	''' Callback for each BeginGetContext. It ends the pending accept, queues the next one, checks
	''' the caller's address, buffers the body, routes it through ProcessRequest and writes the
	''' reply.
	''' </summary>
	Private Sub OnContextReceived(ByVal asyncResult As IAsyncResult)
		Dim context As System.Net.HttpListenerContext
		Try : context = Me._http.EndGetContext(asyncResult)
		Catch ex2 As Exception
			' EndGetContext fails once the listener is stopped or aborted; that case ends the
			' callback quietly, and any other failure is rethrown.
			If Me._quitRequested OrElse Not Me._http.IsListening Then Return Else Throw
		End Try
		' Re-arming before processing keeps as many accepts pending as Start queued, so a slow
		' request does not hold up new ones.
		Me._http.BeginGetContext(AddressOf OnContextReceived, Nothing)
		Dim RemoteEndPoint As Net.IPEndPoint = context.Request.RemoteEndPoint
		' A caller passes when AcceptAnyCaller is set, when its address is in AcceptedCallers, or
		' when local connects are allowed and it comes from a local address or the IPv4 loopback.
		' AndAlso binds tighter than OrElse, so _allowLocalHostConnect gates only the local
		' checks.
		Dim fromAllowed As Boolean = Me.AcceptAnyCaller _
									 OrElse Me.AcceptedCallers.Any(Function(ip) ip.Equals(RemoteEndPoint.Address)) _
									 OrElse _allowLocalHostConnect AndAlso (CommonUtils.LocalIPs(False, True).Any(Function(ip) ip.Equals(RemoteEndPoint.Address)) _
																			OrElse RemoteEndPoint.Address.Equals(Net.IPAddress.Loopback))
		' A rejected caller gets 403 with no body, and its request body is never read.
		If fromAllowed = False Then
			context.Response.StatusCode = Net.HttpStatusCode.Forbidden
			context.Response.Close()
			Return
		End If
		' The body is copied into memory in 4096-byte chunks and rewound, so ProcessRequest gets a
		' seekable stream at position 0; with no body it stays empty, and ThawRequestData then
		' reads no parameters.
		Dim data As New IO.MemoryStream
		If context.Request.HasEntityBody Then
			Dim buffer() As Byte = CType(Array.CreateInstance(GetType(Byte), 4096), Byte())
			Dim read As Int32 = context.Request.InputStream.Read(buffer, 0, 4096)
			While read <> 0
				data.Write(buffer, 0, read)
				read = context.Request.InputStream.Read(buffer, 0, 4096)
			End While
			data.Position = 0
			context.Request.InputStream.Close()
		End If
		' StatusCode is passed ByRef, so VB writes the status that ProcessRequest sets back onto
		' the response; headers such as X-AuthToken are added to the live response header
		' collection.
		Dim Reply = Me.ProcessRequest(RemoteEndPoint.Address, context.Request.Url, context.Request.QueryString,
									  context.Request.Headers, context.Response.Headers, data,
									  context.Response.StatusCode)
		' Length converts to Boolean here, so a zero-length reply takes the Else branch, which
		' still sends the content type (for example authentication/tokenexpired) with an empty
		' body.
		If Reply.Stream IsNot Nothing AndAlso Reply.Stream.Length Then
			context.Response.ContentLength64 = Reply.Stream.Length
			context.Response.ContentType = Reply.ContentType
			Reply.Stream.Position = 0
			' Any failure while copying the reply to the client is swallowed inside this callback.
			Try
				Dim buffer() As Byte = CType(Array.CreateInstance(GetType(Byte), 4096), Byte())
				Dim read As Int32 = Reply.Stream.Read(buffer, 0, 4096)
				While read <> 0
					context.Response.OutputStream.Write(buffer, 0, read)
					read = Reply.Stream.Read(buffer, 0, 4096)
				End While
				context.Response.OutputStream.Close()
			Catch ex As Exception
			End Try
		Else
			context.Response.ContentType = Reply.ContentType
			context.Response.OutputStream.Close()
		End If
	End Sub
	''' <summary>
	''' Carries the body and its content type from ProcessRequest back to OnContextReceived; a
	''' Nothing Stream means no body.
	''' </summary>
	Structure ProcessRequestReturn
		Public Sub New(ByVal contentType As String,
					   ByVal stream As IO.MemoryStream)
			Me.ContentType = contentType
			Me.Stream = stream
		End Sub

		Public Stream As IO.MemoryStream
		Public ContentType As String
	End Structure
	''' <summary>
	''' Routes by path relative to _baseURL, matching connect, disconnect, do, get and set without
	''' regard to case. The status goes out through result and the body into returnData. The content
	''' type labels the body: text/plain, object/binary, object/null, object/exception,
	''' int64/datetime or an authentication reason. A path that matches none leaves result as it was
	''' and returns an empty body.
	''' </summary>
	Private Function ProcessRequest(ByVal caller As System.Net.IPAddress,
									ByVal request As Uri,
									ByVal query As Specialized.NameValueCollection,
									ByVal requestHeaders As Collections.Specialized.NameValueCollection,
									ByVal responseHeaders As Collections.Specialized.NameValueCollection,
									ByVal data As MemoryStream,
									ByRef result As Net.HttpStatusCode) _
									As ProcessRequestReturn

		Dim returnData As New System.IO.MemoryStream
		Dim contentType As String = ""

		Dim objectName As String = ""
		' The objectName key is matched ignoring case; when it is absent the name stays empty.
		If query IsNot Nothing Then
			For Each keyS In From key As String In query.Keys
				If keyS.Equals("objectName", StringComparison.OrdinalIgnoreCase) Then
					objectName = query.Item(keyS)
					Exit For
				End If
			Next
		End If

		Dim objParaOut As New Dictionary(Of String, Object)
		Dim frozen() As Object = Nothing
		Dim utcOffset As Single

		' Connect needs an X-AuthID header and a utcOffset query value that parses as Single. A
		' missing header gives 401 and a bad offset gives 400, both with an empty body.
		If request.AbsolutePath.Equals(_baseURL & "/connect", StringComparison.OrdinalIgnoreCase) Then
			Dim AuthID As String = requestHeaders.Item("X-AuthID")
			If String.IsNullOrEmpty(AuthID) Then
				result = Net.HttpStatusCode.Unauthorized
			ElseIf Not Single.TryParse(query.Item("utcOffset"), utcOffset) Then
				result = Net.HttpStatusCode.BadRequest
			Else
				Dim accept As Boolean
				Dim exception As Exception
				OnConnectionRequest(utcOffset,
									caller, AuthID,
									accept, exception)
				If accept Then
					' Each accepted connect adds a new GUID string, so one IP can hold several
					' tokens at once, each with its own issue time.
					Dim AuthToken As String = System.Guid.NewGuid.ToString
					SyncLock _connectionTokens
						' A new per-IP dictionary compares tokens ignoring case, which
						' CheckAuthToken and disconnect rely on.
						If Not _connectionTokens.ContainsKey(caller) OrElse Me._connectionTokens(caller) Is Nothing Then _
							_connectionTokens(caller) = New Dictionary(Of String, DateTime)(StringComparer.OrdinalIgnoreCase)
						_connectionTokens(caller).Item(AuthToken) = Now
					End SyncLock
					responseHeaders.Add("X-AuthToken", AuthToken)
					result = Net.HttpStatusCode.OK
					contentType = "text/plain"
					' The writer is not disposed, so returnData stays open; AutoFlush pushes the
					' text through. Encoding.UTF8 also writes a byte-order mark before AuthOK.
					With New StreamWriter(returnData, System.Text.Encoding.UTF8) With {.AutoFlush = True}
						.Write("AuthOK")
					End With
				Else
					result = Net.HttpStatusCode.Forbidden
					contentType = "object/exception"
					' A refusal always carries a frozen exception: the handler's own, or a new
					' UnauthorizedAccessException when it supplied none.
					If exception IsNot Nothing Then
						Dim bytes() As Byte = FZ.Freeze(exception, True, Nothing).ToArray
						returnData.Write(bytes, 0, bytes.Length)
					Else
						Dim bytes() As Byte = FZ.Freeze(New UnauthorizedAccessException, True, Nothing).ToArray
						returnData.Write(bytes, 0, bytes.Length)
					End If
				End If
			End If
		ElseIf request.AbsolutePath.Equals(_baseURL & "/disconnect", StringComparison.OrdinalIgnoreCase) Then
			' Disconnect removes only the token presented. A missing header leaves result
			' unchanged, and an unknown IP or token gives 410 Gone. OnDisconnected runs inside the
			' token lock, so a slow handler delays the expiry sweep and new connects.
			Dim AuthToken As String = requestHeaders.Item("X-AuthToken")
			If Not String.IsNullOrEmpty(AuthToken) Then
				If _connectionTokens.ContainsKey(caller) Then
					If _connectionTokens(caller).ContainsKey(AuthToken) Then
						SyncLock _connectionTokens
							_connectionTokens(caller).Remove(AuthToken)
							result = Net.HttpStatusCode.OK
							OnDisconnected(caller)
						End SyncLock
					Else
						result = Net.HttpStatusCode.Gone
					End If
				Else
					result = Net.HttpStatusCode.Gone
				End If
			End If

		ElseIf request.AbsolutePath.Equals(_baseURL & "/do", StringComparison.OrdinalIgnoreCase) Then

			' Each do, get and set call first passes CheckAuthToken; on failure the reply has only
			' the reason content type and no body.
			result = CheckAuthToken(caller, requestHeaders, contentType)
			If result <> Net.HttpStatusCode.OK Then Return New ProcessRequestReturn(contentType, Nothing)
			' Replaces objParaOut with frozen(0) from the body; with no body, the empty dictionary
			' created above is kept.
			ThawRequestData(data, frozen, objParaOut)

			' ConnectionTest is answered here with 200 and needs neither utcOffset nor a
			' DoActionRequest handler.
			If objectName.Equals("ConnectionTest", StringComparison.OrdinalIgnoreCase) Then
				result = Net.HttpStatusCode.OK
			Else

				Dim accept As Boolean
				Dim exception As Exception = Nothing
				' Other actions need utcOffset; a bad value returns 400 with no body before the
				' handler runs.
				If Not Single.TryParse(query.Item("utcOffset"), utcOffset) Then result = Net.HttpStatusCode.BadRequest : Return New ProcessRequestReturn(contentType, Nothing)
				OnDoActionRequest(utcOffset,
								  objectName, objParaOut,
								  accept, exception)

				' A refusal gives 400, with a frozen exception body only when the handler supplied
				' one.
				If accept Then
					result = Net.HttpStatusCode.OK
				Else
					result = Net.HttpStatusCode.BadRequest
					If exception IsNot Nothing Then
						contentType = "object/exception"
						Dim bytes() As Byte = FZ.Freeze(exception, True, Nothing).ToArray
						returnData.Write(bytes, 0, bytes.Length)
					End If
				End If

			End If
		ElseIf request.AbsolutePath.Equals(_baseURL & "/get", StringComparison.OrdinalIgnoreCase) Then

			result = CheckAuthToken(caller, requestHeaders, contentType)
			If result <> Net.HttpStatusCode.OK Then Return New ProcessRequestReturn(contentType, Nothing)
			ThawRequestData(data, frozen, objParaOut)

			' Time returns the server's local Now as its 8 Ticks bytes in machine byte order.
			If objectName.Equals("Time", StringComparison.OrdinalIgnoreCase) Then
				contentType = "int64/datetime"
				returnData.Write(BitConverter.GetBytes(Now.Ticks), 0, 8)
				result = Net.HttpStatusCode.OK
			Else
				Dim accept As Boolean
				Dim exception As Exception = Nothing
				Dim returnObject As Object = Nothing
				If Not Single.TryParse(query.Item("utcOffset"), utcOffset) Then result = Net.HttpStatusCode.BadRequest : Return New ProcessRequestReturn(contentType, Nothing)
				OnGetDataRequest(utcOffset,
								 objectName, objParaOut,
								 accept, exception, returnObject)
				If accept Then
					result = Net.HttpStatusCode.OK
					' An accepted request that returned Nothing is told apart from a value by the
					' object/null type and an empty body.
					If returnObject IsNot Nothing Then
						contentType = "object/binary"
						StreamHelper.CopyTo(FZ.Freeze(returnObject, True, Nothing), returnData)
					Else
						contentType = "object/null"
					End If
				Else
					result = Net.HttpStatusCode.BadRequest
					If exception IsNot Nothing Then
						contentType = "object/exception"
						Dim bytes() As Byte = FZ.Freeze(exception, True, Nothing).ToArray
						returnData.Write(bytes, 0, bytes.Length)
					End If
				End If
			End If

		ElseIf request.AbsolutePath.Equals(_baseURL & "/set", StringComparison.OrdinalIgnoreCase) Then

			result = CheckAuthToken(caller, requestHeaders, contentType)
			If result <> Net.HttpStatusCode.OK Then Return New ProcessRequestReturn(contentType, Nothing)
			ThawRequestData(data, frozen, objParaOut)

			Dim exception As Exception = Nothing
			Dim valueToSet As Object
			' A set body is a frozen array whose element 0 is the parameter dictionary and element
			' 1 the value; with fewer elements valueToSet stays Nothing.
			If frozen IsNot Nothing AndAlso frozen.Length > 1 Then valueToSet = frozen(1)
			Dim success As Boolean
			If Not Single.TryParse(query.Item("utcOffset"), utcOffset) Then result = Net.HttpStatusCode.BadRequest : Return New ProcessRequestReturn(contentType, Nothing)
			OnSetDataRequest(utcOffset,
							 objectName, objParaOut,
							 valueToSet,
							 success, exception)
			If success Then
				result = Net.HttpStatusCode.OK
			Else
				result = Net.HttpStatusCode.BadRequest
				If exception IsNot Nothing Then
					contentType = "object/exception"
					Dim bytes() As Byte = FZ.Freeze(exception, True, Nothing).ToArray
					returnData.Write(bytes, 0, bytes.Length)
				End If
			End If
		End If
		' Rewinds so OnContextReceived reads the body from the start.
		returnData.Position = 0
		Return New ProcessRequestReturn(contentType, returnData)
	End Function

	''' <summary>
	''' Thaws the whole body with FZ; the first element must be a Dictionary(Of String, Object) or
	''' DirectCast throws. An empty stream leaves both outputs as they were passed in.
	''' </summary>
	Private Sub ThawRequestData(ByVal data As MemoryStream,
								ByRef frozen() As Object,
								ByRef parameters As Dictionary(Of String, Object))
		If data IsNot Nothing AndAlso data.Length Then
			frozen = FZ.Thaw(data)
			If frozen IsNot Nothing AndAlso frozen.Length Then parameters = DirectCast(frozen(0), Dictionary(Of String, Object))
		End If
	End Sub

	''' <summary>
	''' Normalizes the base path to either empty or one leading slash with no trailing slash.
	''' Nothing or "/" give "", "api/" gives "/api", and "/a/b//" gives "/a/b".
	''' </summary>
	Private Sub SetBaseUrl(ByVal baseUrl As String)
		Me._baseURL = baseUrl
		If String.IsNullOrEmpty(Me._baseURL) OrElse Me._baseURL = "/" Then
			Me._baseURL = ""
			Return
		End If
		If Me._baseURL.EndsWith("/") Then Me._baseURL = Me._baseURL.TrimEnd("/"c)
		If Not Me._baseURL.StartsWith("/") Then Me._baseURL = "/" & Me._baseURL
	End Sub

	Public Sub AddException(ByVal Message As String,
							ByVal MethodName As String,
							ByVal ex As Exception)
		Me.AddException(New RpcException(Message, ex, MethodName))
	End Sub
	Public Sub AddException(ByVal Message As String,
							ByVal ex As Exception)
		Me.AddException(New RpcException(Message, ex))
	End Sub
	''' <summary>
	''' Keeps the log newest-first with the latest at index 0. Once the count passes 255 the oldest
	''' entry is dropped, and Nothing is ignored.
	''' </summary>
	Public Sub AddException(ByVal ex As RpcException)
		If ex IsNot Nothing Then
			SyncLock _exceptions
				_exceptions.Insert(0, ex)
			End SyncLock
			If _exceptions.Count > 255 Then
				SyncLock _exceptions
					_exceptions.RemoveAt(_exceptions.Count - 1)
				End SyncLock
			End If
		End If
	End Sub
	Public Sub ClearExceptions()
		SyncLock _exceptions
			_exceptions.Clear()
		End SyncLock
	End Sub

	''' <summary>
	''' These hooks raise the matching events. Handlers answer through the ByRef accept, success,
	''' exception and returnData. With no handler attached they keep their defaults (False,
	''' Nothing), so the request is refused.
	''' </summary>
	Protected Overridable Sub OnConnectionRequest(ByVal clientTimeOffset As Single, ByVal caller As IPAddress, ByVal authID As String, ByRef accept As Boolean, ByRef exception As System.Exception)
		RaiseEvent ConnectionRequest(clientTimeOffset, caller, authID, accept, exception)
	End Sub
	Public Event ConnectionRequest(ByVal clientTimeOffset As Single, ByVal caller As IPAddress, ByVal authID As String, ByRef accept As Boolean, ByRef exception As System.Exception)
	Protected Overridable Sub OnDisconnected(ByVal caller As System.Net.IPAddress)
		RaiseEvent Disconnected(caller)
	End Sub
	Public Event Disconnected(ByVal caller As System.Net.IPAddress)
	Protected Overridable Sub OnDoActionRequest(ByVal clientTimeOffset As Single, ByVal actionName As String, ByVal parameters As Generic.Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As System.Exception)
		RaiseEvent DoActionRequest(clientTimeOffset, actionName, parameters, success, exception)
	End Sub
	Public Event DoActionRequest(ByVal clientTimeOffset As Single, ByVal actionName As String, ByVal parameters As Generic.Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As System.Exception)
	Protected Overridable Sub OnGetDataRequest(ByVal clientTimeOffset As Single, ByVal getDataName As String, ByVal parameters As Generic.Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As System.Exception, ByRef returnData As Object)
		RaiseEvent GetDataRequest(clientTimeOffset, getDataName, parameters, success, exception, returnData)
	End Sub
	Public Event GetDataRequest(ByVal clientTimeOffset As Single, ByVal getDataName As String, ByVal parameters As Generic.Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As System.Exception, ByRef returnData As Object)
	Protected Overridable Sub OnSetDataRequest(ByVal clientTimeOffset As Single, ByVal setDataName As String, ByVal parameters As Generic.Dictionary(Of String, Object), ByVal valueToSet As Object, ByRef success As Boolean, ByRef exception As System.Exception)
		RaiseEvent SetDataRequest(clientTimeOffset, setDataName, parameters, valueToSet, success, exception)
	End Sub
	Public Event AuthTokenExpired(ByVal caller As IPAddress, ByVal lastAuthID As String)
	Public Event SetDataRequest(ByVal clientTimeOffset As Single, ByVal setDataName As String, ByVal parameters As Generic.Dictionary(Of String, Object), ByVal valueToSet As Object, ByRef success As Boolean, ByRef exception As System.Exception)


	''' <summary>
	''' A second call while started returns at once. Two accepts are queued so one request in
	''' progress does not block the next. The expiry thread is a background thread and does not keep
	''' the process alive.
	''' </summary>
	Public Sub Start()
		SyncLock Me._startLocker
			If Me._started Then Return
			Me._http.Start()
			Me._http.BeginGetContext(AddressOf OnContextReceived, Nothing)
			Me._http.BeginGetContext(AddressOf OnContextReceived, Nothing)
			With New System.Threading.Thread(AddressOf Me.CheckExpiredAuthTokens) With
 {.Name = "HttpRPC.HttpRpc.CheckExpiredAuthTokens", .IsBackground = True}
				.Start()
			End With
			Me._started = True
		End SyncLock
	End Sub
	''' <summary>
	''' Stopping makes pending EndGetContext calls fail, and OnContextReceived then returns quietly;
	''' the expiry thread keeps running until Dispose.
	''' </summary>
	Public Sub [Stop]()
		SyncLock Me._startLocker
			If Not Me._started Then Return
			Me._http.Stop()
			Me._started = False
		End SyncLock
	End Sub

	Private ReadOnly _http As HttpListener
	Private ReadOnly lockerCheckExpiredAuthTokensDelay As New System.Object

	Private _allowLocalHostConnect As Boolean
	''' <summary>
	''' Token lifetime in seconds, compared with TotalSeconds in the expiry sweep and exposed as
	''' AuthTokenExpireAfterS.
	''' </summary>
	Private _authTokenExpireAfterS As Object = 3600
	Private _baseURL As String = "/"
	''' <summary>
	''' Maps each caller IP to the tokens issued to it and their issue times.
	''' </summary>
	Private _connectionTokens As Generic.Dictionary(Of System.Net.IPAddress, System.Collections.Generic.Dictionary(Of String, DateTime))
	Private _exceptions As New Generic.List(Of RpcException)
	Private _quitRequested As Boolean
	Private _started As Boolean
	Private _port As UInt16
	Private _acceptedCallers As Generic.List(Of IPAddress)
	Public Property AcceptAnyCaller As Boolean
	Public ReadOnly Property AcceptedCallers As Generic.List(Of IPAddress)
		Get
			Return _acceptedCallers
		End Get
	End Property
	Public Property AuthTokenExpireAfterS As Int32
		Get
			Return CInt(Me._authTokenExpireAfterS)
		End Get
		Set(ByVal value As Int32)
			Me._authTokenExpireAfterS = value
		End Set
	End Property
	Public ReadOnly Property LastException As RpcException
		Get
			SyncLock _exceptions
				If Me._exceptions.Count = 0 Then Return Nothing
				Return Me._exceptions.Item(0)
			End SyncLock
		End Get
	End Property
	''' <summary>
	''' Returns up to count entries, newest first; a count above the log size returns them all.
	''' </summary>
	Public ReadOnly Property LastExceptions(ByVal count As Byte) As RpcException()
		Get
			Return Me._exceptions.Take(count).ToArray
		End Get
	End Property
	Public ReadOnly Property Started As Boolean
		Get
			Return Me._started
		End Get
	End Property

	Private ReadOnly _startLocker As New System.Object

#Region " IDisposable Support "

	Private disposedValue As Boolean		' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' _quitRequested is set before Stop and Pulse, so the woken expiry thread sees it
				' and exits; Abort then releases the listener, and its errors are ignored.
				Me._quitRequested = True
				Me.[Stop]()
				SyncLock Me.lockerCheckExpiredAuthTokensDelay
					Monitor.Pulse(Me.lockerCheckExpiredAuthTokensDelay)
				End SyncLock
				Try
					Me._http.Abort()
				Catch
				End Try
			End If
		End If
		Me.disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Me.Dispose(True)
	End Sub

#End Region

End Class
