' Client side of a request/reply link to a separate proxy process over mailslots. The constructor
' makes sure the proxy's inbound slot exists, launching this assembly's own file as the proxy if
' needed, then opens a writer to that slot and a reader on a slot named after CallerID. Each
' public call builds a Method, and DoMethodCall writes it and blocks on a per-call monitor until
' _in_DataArrived stores the matching [Return] by MethodID and pulses that monitor. A background
' watcher and the process Exited event both lead into _proxyProcess_Exited, which sets _exiting
' and wakes every waiting call so it returns a ServiceUnavailable reply.
Imports Ellerix.Proxies.ЛИСЭНСЬ
Imports System.Net
Imports Microsoft.Win32
Imports System.Reflection

Namespace Powershell
	Public Class ProxyClient

		''' <summary>
		''' Signature of ProxyExited; it carries no arguments, so handlers learn only that the link
		''' ended.
		''' </summary>
		Public Delegate Sub ProxyExitedEventHandler()
		''' <summary>
		''' Raised once from _proxyProcess_Exited, either when a started proxy process ends or when
		''' the watcher thread finds the proxy slot gone.
		''' </summary>
		Public Event ProxyExited As ProxyExitedEventHandler


		''' <summary>
		''' Fresh per instance; it names this client's reply slot and is passed into every Method,
		''' so each client has its own reply channel.
		''' </summary>
		Public ReadOnly CallerID As Guid = Guid.NewGuid

		''' <summary>
		''' Reply channel; its DataArrived event drives _in_DataArrived.
		''' </summary>
		Private WithEvents _in As MailSlotReader
		Private _out As MailSlotWriter
		''' <summary>
		''' Set only when this client had to launch the proxy itself; it stays Nothing when a proxy
		''' slot already existed, so no Exited event comes in that case.
		''' </summary>
		Private WithEvents _proxyProcess As Process
		''' <summary>
		''' MethodID to the monitor object a waiting DoMethodCall sleeps on; entries live only while
		''' a call is waiting.
		''' </summary>
		Private ReadOnly _methodCallLockers As New Dictionary(Of Guid, Object)
		''' <summary>
		''' Replies parked by _in_DataArrived until the waiting call takes and removes them.
		''' </summary>
		Private ReadOnly _methodCallReturns As New Dictionary(Of Guid, [Return])
		''' <summary>
		''' Set once by _proxyProcess_Exited and never cleared; after that, waits and failed writes
		''' end with the shutdown reply.
		''' </summary>
		Private _exiting As Boolean
		''' <summary>
		''' Replaced on each ConnectToProxy call; keyed by simple assembly name, ignoring case.
		''' </summary>
		Private _loadedAssemblies As New Dictionary(Of String, Reflection.Assembly)(StringComparer.OrdinalIgnoreCase)


		''' <summary>
		''' Blocks until the proxy slot exists or the startup wait runs out twice. Pass False to
		''' delay the reply listener and call StartListener later.
		''' </summary>
		Sub New(Optional ByVal StartCallbackListener As Boolean = True)

			Dim key As RegistryKey
			' CreateSubKey opens the key or creates it, so the timeout setting can be read and
			' then written back.
			key = Registry.CurrentUser.CreateSubKey("Software\Ellerix\PowershellProxy", RegistryKeyPermissionCheck.ReadWriteSubTree)

			Dim timeout As Integer = 20
			If key IsNot Nothing Then
				' Defaults to 20 seconds; writing it back makes the value appear in the registry
				' for later editing.
				timeout = CInt(key.GetValue("StartupTimeoutSeconds", 20))
				key.SetValue("StartupTimeoutSeconds", timeout)
			End If

			' Skipped entirely if the proxy slot already exists. Otherwise the first pass waits,
			' then launches the proxy; the second pass waits again and leaves because
			' _proxyProcess is now set.
			Do Until MailSlotWriter.SlotExists("Powershell.Proxy.SlotIn.v1.0.0.0")
				' Polls every 100 ms, so 10 polls per second; with the default 20 s that is up to
				' 200 polls.
				For i As Integer = 1 To 10 * timeout
					Threading.Thread.Sleep(100)
					If MailSlotWriter.SlotExists("Powershell.Proxy.SlotIn.v1.0.0.0") Then
						Exit For
					End If
				Next

				If MailSlotWriter.SlotExists("Powershell.Proxy.SlotIn.v1.0.0.0") OrElse _proxyProcess IsNot Nothing Then
					Exit Do
				End If

				' Launches this very assembly's file as the proxy executable.
				_proxyProcess = Process.Start(Me.GetType().Assembly.Location)
				' Needed so the Exited event fires and reaches _proxyProcess_Exited.
				_proxyProcess.EnableRaisingEvents = True

				Threading.Thread.Sleep(100)
			Loop

			' Throws only when a proxy was launched here and its slot still never appeared; with
			' no launch, the writer below is opened anyway.
			If Not MailSlotWriter.SlotExists("Powershell.Proxy.SlotIn.v1.0.0.0") AndAlso _proxyProcess IsNot Nothing Then
				Throw New ApplicationException("Unable to connect or start the Proxy.  The connection name 'Powershell.Proxy.SlotIn.v1.0.0.0' never became available.")
			End If

			_out = New MailSlotWriter("Powershell.Proxy.SlotIn.v1.0.0.0", 0)

			' Watcher thread: every 2 s it checks that the proxy slot still exists; if it is gone,
			' it polls 20 more times at 100 ms (about 2 s) for it to return before treating the
			' proxy as exited.
			Dim t As New Threading.Thread(
				Sub()
					While Not _exiting
						If Not _out.SlotExists Then
							Dim i As Integer = 0
							For i = 1 To 20
								Threading.Thread.Sleep(100)
								If _out.SlotExists Then
									Exit For
								End If
							Next
							If i >= 20 Then
								' Called directly with Nothing arguments; the handler ignores them
								' and is guarded by _exiting, so a later real Exited event does
								' nothing more.
								_proxyProcess_Exited(Nothing, Nothing)
								Exit While
							End If
						End If
						Threading.Thread.Sleep(2000)
					End While
				End Sub
			)
			' Background, so this thread does not keep the host process alive.
			t.IsBackground = True
			t.Name = "ProxyWatcher"
			t.Start()
			t = Nothing

			' Replies come back on a slot named by this client's CallerID string.
			_in = New MailSlotReader(CallerID.ToString)
			If StartCallbackListener Then _in.Start()
		End Sub

		''' <summary>
		''' Starts the reply listener if the constructor was told not to; harmless when it is
		''' already running.
		''' </summary>
		Sub StartListener()
			If Not _in.Started Then _in.Start()
		End Sub

		Function SetProxyLogLevel(ByVal LogLevel As TraceLevel) As Object
			' SetProxyLogPath below builds the same SetProxyConfig method; only the parameter key
			' differs.
			Dim m As New Method(Method.Methods.SetProxyConfig, CallerID, True)
			m.MethodParameters("LogLevel") = LogLevel
			Return DoMethodCall(m)
		End Function

		Function SetProxyLogPath(ByVal path As String) As Object
			Dim m As New Method(Method.Methods.SetProxyConfig, CallerID, True)
			m.MethodParameters("logpath") = path
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' DoMethodCall answers this at once with a ServiceUnavailable reply and does not wait for
		''' the proxy.
		''' </summary>
		Function DisconnectFromProxy() As [Return]
			Dim m As New Method(Method.Methods.ClientDisconnect, CallerID, True)
			Return DoMethodCall(m)
		End Function

		Function MSOLSessionExists(ByVal forUser As String) As [Return]
			Dim m As New Method(Method.Methods.CheckForMSOLSession, CallerID, True)
			m.MethodParameters("user") = forUser
			Return DoMethodCall(m)
		End Function

		Function ExchangePSSessionExists(ByVal forUser As String, ByVal atServer As String) As [Return]
			Dim m As New Method(Method.Methods.CheckForExchangePSSession, CallerID, True)
			m.MethodParameters("user") = forUser
			m.MethodParameters("server") = atServer
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' Sends the simple names of all assemblies now loaded in this AppDomain as
		''' acceptedAssemblies, and keeps them in _loadedAssemblies.
		''' </summary>
		Function ConnectToProxy() As [Return]
			Dim m As New Method(Method.Methods.ClientConnect, CallerID, True)
			' Of loaded assemblies that share a simple name, the first is kept.
			_loadedAssemblies = AppDomain.CurrentDomain.GetAssemblies.GroupBy(Function(__) __.GetName().Name, StringComparer.OrdinalIgnoreCase).ToDictionary(Function(__) __.Key, Function(__) __.First(), StringComparer.OrdinalIgnoreCase)
			m.MethodParameters("acceptedAssemblies") = _loadedAssemblies.Keys.ToArray
			Return DoMethodCall(m)
		End Function

		Function ConnectToMSOLPowershell(ByVal username As String, ByVal password As String) As [Return]
			Dim m As New Method(Method.Methods.ConnectMSOnline, CallerID, True)
			m.MethodParameters("username") = username
			m.MethodParameters("password") = password
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' With ReturnProperties True and no property list, no propstoget entry is sent.
		''' </summary>
		Function CallMSOLPowershellScript(ByVal SessionID As Guid, ByVal script As String, Optional ByVal ReturnProperties As Boolean = True) As [Return]
			Dim m As New Method(Method.Methods.RunMSOnlinePowershellScript, CallerID, False)
			With m
				.MethodParameters("script") = script
				.MethodParameters("returnproperties") = ReturnProperties
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)

		End Function

		''' <summary>
		''' Supplying names forces returnproperties to True. Names go into a case-insensitive set,
		''' so "DisplayName" and "displayname" become one entry.
		''' </summary>
		Function CallMSOLPowershellScript(ByVal SessionID As Guid, ByVal script As String, ByVal ParamArray PropertyNamesToReturn As String()) As [Return]
			Dim m As New Method(Method.Methods.RunMSOnlinePowershellScript, CallerID, False)
			With m
				.MethodParameters("script") = script
				.SessionID = SessionID
				.MethodParameters("returnproperties") = True
				.MethodParameters("propstoget") = New HashSet(Of String)(PropertyNamesToReturn, StringComparer.OrdinalIgnoreCase)
			End With
			Return DoMethodCall(m)
		End Function


		''' <summary>
		''' The same two-overload pattern (a flag, or a forced-True flag with a case-insensitive
		''' property name set) repeats for the cmdlet, cmdlets and script calls below.
		''' </summary>
		Function CallMSOLPowershellCmdlet(ByVal SessionID As Guid, ByVal cmdlet As CmdLet, Optional ByVal ReturnProperties As Boolean = True) As [Return]
			Dim m As New Method(Method.Methods.RunMSOnlinePowershellCmdlet, CallerID, False)
			With m
				.MethodParameters("cmdlet") = cmdlet
				.MethodParameters("returnproperties") = ReturnProperties
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function CallMSOLPowershellCmdlet(ByVal SessionID As Guid, ByVal cmdlet As CmdLet, ByVal ParamArray PropertyNamesToReturn As String()) As [Return]
			Dim m As New Method(Method.Methods.RunMSOnlinePowershellCmdlet, CallerID, False)
			With m
				.MethodParameters("cmdlet") = cmdlet
				.SessionID = SessionID
				.MethodParameters("returnproperties") = True
				.MethodParameters("propstoget") = New HashSet(Of String)(PropertyNamesToReturn, StringComparer.OrdinalIgnoreCase)
			End With
			Return DoMethodCall(m)
		End Function

		Function CallMSOLPowershellCmdlets(ByVal SessionID As Guid, ByVal cmdlets As CmdLets, Optional ByVal ReturnProperties As Boolean = True) As [Return]
			Dim m As New Method(Method.Methods.RunMSOnlinePowershellCmdlets, CallerID, False)
			With m
				.MethodParameters("cmdlets") = cmdlets
				.MethodParameters("returnproperties") = ReturnProperties
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function CallMSOLPowershellCmdlets(ByVal SessionID As Guid, ByVal cmdlets As CmdLets, ByVal ParamArray PropertyNamesToReturn As String()) As [Return]
			Dim m As New Method(Method.Methods.RunMSOnlinePowershellCmdlets, CallerID, False)
			With m
				.MethodParameters("cmdlets") = cmdlets
				.MethodParameters("returnproperties") = True
				.MethodParameters("propstoget") = New HashSet(Of String)(PropertyNamesToReturn, StringComparer.OrdinalIgnoreCase)
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function CloseMSOLPowershellSession(ByVal username As String) As [Return]
			Dim m As New Method(Method.Methods.DisconnectMSOnline, CallerID, True)
			' Identifies the session by user name; the overload below uses SessionID instead.
			m.MethodParameters.Add("username", username)

			Return DoMethodCall(m)
		End Function

		Function CloseMSOLPowershellSession(ByVal SessionID As Guid) As [Return]
			Dim m As New Method(Method.Methods.DisconnectMSOnline, CallerID, True)
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		Function CloseExchangePowershellSession(ByVal SessionID As Guid) As [Return]
			Dim m As New Method(Method.Methods.DisconnectExchangePowershell, CallerID, True)
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' Unlike ConnectToExchangePowershell, no usessl or authtype parameters are sent.
		''' </summary>
		Function ConnectToOffice365ExchangePowershell(ByVal username As String, ByVal password As String, ByVal office365Hostname As String, ByVal ParamArray CmdletsToImport() As String) As [Return]
			Dim m As New Method(Method.Methods.ConnectOffice365Powershell, CallerID, False)
			m.MethodParameters("exchangeserver") = office365Hostname
			m.MethodParameters("username") = username
			m.MethodParameters("password") = password
			m.MethodParameters("cmdlets") = CmdletsToImport
			Return DoMethodCall(m)
		End Function

		Function ConnectToExchangePowershell(ByVal username As String, ByVal password As String, ByVal exchangeServer As String, ByVal UseSSL As Boolean, ByVal AuthType As ExchangePowershellProxy.PowershellAuthTypes, ByVal ParamArray CmdletsToImport() As String) As [Return]
			Dim m As New Method(Method.Methods.ConnectExchangePowershell, CallerID, False)
			m.MethodParameters("exchangeserver") = exchangeServer
			m.MethodParameters("usessl") = UseSSL
			m.MethodParameters("authtype") = AuthType
			m.MethodParameters("username") = username
			m.MethodParameters("password") = password
			m.MethodParameters("cmdlets") = CmdletsToImport
			Return DoMethodCall(m)
		End Function

		Function CallExchangePowershellCmdlets(ByVal SessionID As Guid, ByVal cmdlets As CmdLets, Optional ByVal ReturnProperties As Boolean = True) As [Return]
			Dim m As New Method(Method.Methods.RunExchangePowershellCmdlets, CallerID, False)
			With m
				.MethodParameters("cmdlets") = cmdlets
				.MethodParameters("returnproperties") = ReturnProperties
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function CallExchangePowershellCmdlets(ByVal SessionID As Guid, ByVal cmdlets As CmdLets, ByVal ParamArray PropertyNamesToReturn As String()) As [Return]
			Dim m As New Method(Method.Methods.RunExchangePowershellCmdlets, CallerID, False)
			With m
				.MethodParameters("cmdlets") = cmdlets
				.MethodParameters("returnproperties") = True
				.MethodParameters("propstoget") = New HashSet(Of String)(PropertyNamesToReturn, StringComparer.OrdinalIgnoreCase)
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function CallExchangePowershellCmdlet(ByVal SessionID As Guid, ByVal cmdlet As CmdLet, Optional ByVal ReturnProperties As Boolean = True) As [Return]
			Dim m As New Method(Method.Methods.RunExchangePowershellCmdlet, CallerID, False)
			With m
				.MethodParameters("cmdlet") = cmdlet
				.MethodParameters("returnproperties") = ReturnProperties
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function CallExchangePowershellCmdlet(ByVal SessionID As Guid, ByVal cmdlet As CmdLet, ByVal ParamArray PropertyNamesToReturn As String()) As [Return]
			Dim m As New Method(Method.Methods.RunExchangePowershellCmdlet, CallerID, False)
			With m
				.MethodParameters("cmdlet") = cmdlet
				.MethodParameters("returnproperties") = True
				.MethodParameters("propstoget") = New HashSet(Of String)(PropertyNamesToReturn, StringComparer.OrdinalIgnoreCase)
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)
		End Function

		Function SetVariable(ByVal SessionID As Guid, ByVal name As String, ByVal value As Object) As [Return]
			Dim m As New Method(Method.Methods.SetVariable, CallerID, False)
			m.MethodParameters("varname") = name
			m.MethodParameters("value") = value
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' defaultValue is sent along under "default" even when it is Nothing.
		''' </summary>
		Function GetVariable(ByVal SessionID As Guid, ByVal name As String, Optional ByVal defaultValue As Object = Nothing) As [Return]
			Dim m As New Method(Method.Methods.GetVariable, CallerID, False)
			m.MethodParameters("varname") = name
			m.MethodParameters("default") = defaultValue
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' All names go as one array under "varnames" in a single call, unlike ClearVariable.
		''' </summary>
		Function ClearVariables(ByVal SessionID As Guid, ByVal ParamArray name() As String) As [Return]
			Dim m As New Method(Method.Methods.ClearVariables, CallerID, False)
			m.MethodParameters("varnames") = name
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		Function ClearVariable(ByVal SessionID As Guid, ByVal name As String) As [Return]
			Dim m As New Method(Method.Methods.ClearVariable, CallerID, False)
			m.MethodParameters("varname") = name
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		Function RemoveVariable(ByVal SessionID As Guid, ByVal name As String) As [Return]
			Dim m As New Method(Method.Methods.RemoveVariable, CallerID, False)
			m.MethodParameters("varname") = name
			m.SessionID = SessionID
			Return DoMethodCall(m)
		End Function

		Function CallExchangePowershellScript(ByVal SessionID As Guid, ByVal script As String, Optional ByVal ReturnProperties As Boolean = True) As [Return]
			Dim m As New Method(Method.Methods.RunExchangePowershellScript, CallerID, False)
			With m
				.MethodParameters("script") = script
				.MethodParameters("returnproperties") = ReturnProperties
				.SessionID = SessionID
			End With
			Return DoMethodCall(m)

		End Function

		Function CallExchangePowershellScript(ByVal SessionID As Guid, ByVal script As String, ByVal ParamArray PropertyNamesToReturn As String()) As [Return]
			Dim m As New Method(Method.Methods.RunExchangePowershellScript, CallerID, False)
			With m
				.MethodParameters("script") = script
				.SessionID = SessionID
				.MethodParameters("returnproperties") = True
				.MethodParameters("propstoget") = New HashSet(Of String)(PropertyNamesToReturn, StringComparer.OrdinalIgnoreCase)
			End With
			Return DoMethodCall(m)
		End Function

		''' <summary>
		''' Builds a T from a name-to-value map: every instance field and property of T, public or
		''' not, is matched to a key ignoring case. Nothing values and members that throw while
		''' being set are skipped, keeping their defaults. T must not have two fields (or two
		''' properties) whose names differ only by case, or ToDictionary throws.
		''' </summary>
		Private Function ConvertTo(Of T As New)(ByVal sourceValue As Dictionary(Of String, Object)) As T
			Dim result As New T()
			Dim sourceType As Type = CType(sourceValue, Object).GetType()

			Dim fields = GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

			For Each f As KeyValuePair(Of String, System.Reflection.FieldInfo) In fields
				If sourceValue.ContainsKey(f.Key) Then
					Dim v As Object = sourceValue(f.Key)
					If v Is Nothing Then Continue For
					Dim valueType As Type = v.GetType()
					Try
						' Array value into array field, assigned as is.
						If f.Value.FieldType.IsArray AndAlso valueType.IsArray Then
							If f.Value.FieldType.GetElementType Is valueType.GetElementType Then
								f.Value.SetValue(result, v)
							ElseIf f.Value.FieldType.GetElementType.IsAssignableFrom(valueType) Then
								f.Value.SetValue(result, v)
							End If
						ElseIf f.Value.FieldType.IsArray AndAlso TypeOf v Is IEnumerable AndAlso Not TypeOf v Is String Then
							Dim allGood As Boolean = True
							Dim x As Integer = 0
							For Each i In CType(v, IEnumerable)
								If Not f.Value.FieldType.GetElementType.IsAssignableFrom(i.GetType) Then allGood = False
								x += 1
							Next
							If allGood Then
								Dim arr As Array = Array.CreateInstance(f.Value.FieldType.GetElementType, x)
								Dim j As Integer = 0
								For Each i In CType(v, IEnumerable)
									arr(j) = i
									j += 1
								Next
								f.Value.SetValue(result, arr)
							End If
						ElseIf f.Value.FieldType.IsArray AndAlso f.Value.FieldType.HasElementType AndAlso f.Value.FieldType.GetElementType.IsAssignableFrom(v.GetType) Then
							Dim arr As Array = Array.CreateInstance(f.Value.FieldType.GetElementType, 1)
							arr(0) = v
							f.Value.SetValue(result, arr)
						ElseIf f.Value.FieldType.Name = "System.Object" Then
							f.Value.SetValue(result, v)
						ElseIf f.Value.FieldType Is valueType Then
							f.Value.SetValue(result, v)
						ElseIf GetType(IList).IsAssignableFrom(f.Value.FieldType) Then
							Dim list = DirectCast(Activator.CreateInstance(f.Value.FieldType), IList)
							If f.Value.FieldType.IsGenericType Then
								Dim types = f.Value.FieldType.GetGenericArguments
								If types.Length Then
									If types(0).IsAssignableFrom(valueType) AndAlso Not valueType.IsArray AndAlso Not GetType(IList).IsAssignableFrom(valueType) Then
										list.Add(v)
									ElseIf types.Length Then
										If valueType.HasElementType AndAlso types(0).IsAssignableFrom(valueType.GetElementType) Then
											For Each i In CType(v, IEnumerable)
												list.Add(i)
											Next
										ElseIf types.Length AndAlso GetType(IList).IsAssignableFrom(valueType) Then
											Dim allGood As Boolean = True
											For Each i In CType(v, IEnumerable)
												If Not types(0).IsAssignableFrom(i.GetType) Then
													allGood = False
													Exit For
												End If
											Next
											If allGood Then
												For Each i In CType(v, IEnumerable)
													list.Add(i)
												Next
											End If
										End If
									End If
								End If
							ElseIf f.Value.FieldType.HasElementType AndAlso f.Value.FieldType.GetElementType.IsAssignableFrom(valueType) Then
								list.Add(v)
							ElseIf f.Value.FieldType.HasElementType AndAlso valueType.HasElementType AndAlso f.Value.FieldType.GetElementType.IsAssignableFrom(valueType.GetElementType) Then
								For Each i In CType(v, IEnumerable)
									list.Add(i)
								Next
							End If
							f.Value.SetValue(result, list)
						End If
					Catch ex As Exception
					End Try
				End If
			Next

			' For properties, only the array-to-array checks and the Object-name check are tried.
			Dim props = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

			For Each p As KeyValuePair(Of String, System.Reflection.PropertyInfo) In props
				If sourceValue.ContainsKey(p.Key) Then
					Dim v As Object = sourceValue(p.Key)
					If v Is Nothing Then Continue For
					Dim valueType As Type = v.GetType()
					Try
						If p.Value.PropertyType.IsArray AndAlso valueType.IsArray Then
							If p.Value.PropertyType.GetElementType Is valueType.GetElementType Then
								p.Value.SetValue(result, v, Nothing)
							ElseIf p.Value.PropertyType.GetElementType.IsAssignableFrom(valueType) Then
								p.Value.SetValue(result, v, Nothing)
							End If
						ElseIf p.Value.PropertyType.Name = "System.Object" Then
							p.Value.SetValue(result, v, Nothing)
						End If
					Catch ex As Exception
					End Try
				End If
			Next

			Return result
		End Function

		''' <summary>
		''' Dictionaries are passed to the overload above; any other source copies same-named fields
		''' and properties of its runtime type. sourceValue must not be Nothing, because GetType is
		''' called on it.
		''' </summary>
		Private Function ConvertTo(Of T As New)(ByVal sourceValue As Object) As T
			If TypeOf sourceValue Is Dictionary(Of String, Object) Then
				Return ConvertTo(Of T)(DirectCast(sourceValue, Dictionary(Of String, Object)))
			End If

			Dim result As New T()
			Dim sourceType As Type = sourceValue.GetType()

			Dim fields = GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
			Dim sourceFields = sourceType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

			For Each f As KeyValuePair(Of String, System.Reflection.FieldInfo) In fields
				If sourceFields.ContainsKey(f.Key) Then
					Try
						If f.Value.FieldType.IsArray AndAlso sourceFields(f.Key).FieldType.IsArray Then
							If f.Value.FieldType.GetElementType Is sourceFields(f.Key).FieldType.GetElementType Then
								f.Value.SetValue(result, sourceFields(f.Key).GetValue(sourceValue))
							ElseIf f.Value.FieldType.GetElementType.IsAssignableFrom(sourceFields(f.Key).FieldType.GetElementType) Then
								f.Value.SetValue(result, sourceFields(f.Key).GetValue(sourceValue))
							End If
						ElseIf f.Value.FieldType.Name = "System.Object" Then
							f.Value.SetValue(result, sourceFields(f.Key).GetValue(sourceValue))
						End If
					Catch ex As Exception
					End Try
				End If
			Next

			Dim props = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
			Dim sourceProps = sourceType.GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

			For Each p As KeyValuePair(Of String, System.Reflection.PropertyInfo) In props
				If sourceProps.ContainsKey(p.Key) Then
					Try
						If p.Value.PropertyType.IsArray AndAlso sourceProps(p.Key).PropertyType.IsArray Then
							If p.Value.PropertyType.GetElementType Is sourceProps(p.Key).PropertyType.GetElementType Then
								p.Value.SetValue(result, sourceProps(p.Key).GetValue(sourceValue, Nothing), Nothing)
							ElseIf p.Value.PropertyType.GetElementType.IsAssignableFrom(sourceProps(p.Key).PropertyType.GetElementType) Then
								p.Value.SetValue(result, sourceProps(p.Key).GetValue(sourceValue, Nothing), Nothing)
							End If
						ElseIf p.Value.PropertyType.Name = "System.Object" Then
							p.Value.SetValue(result, sourceProps(p.Key).GetValue(sourceValue, Nothing), Nothing)
						End If
					Catch ex As Exception
					End Try
				End If
			Next

			Return result
		End Function

		''' <summary>
		''' Sends one Method and blocks until its reply, a shutdown, or a lost proxy slot. The
		''' call's monitor is held from before the write until Wait, so a fast reply makes
		''' _in_DataArrived block on that monitor until Wait releases it, and the Pulse cannot be
		''' lost.
		''' </summary>
		Private Function DoMethodCall(ByVal m As Method) As [Return]

			Dim lock As Object

			SyncLock _methodCallLockers
				' A fresh monitor per MethodID, registered under the dictionary lock because calls
				' may run on several threads at once.
				_methodCallLockers(m.MethodID) = New Object
			End SyncLock

			lock = _methodCallLockers(m.MethodID)

			SyncLock lock

				Try
					_out.WriteData(CType(m, Byte()), False)
				Catch ex As Exception
					' A failed write becomes a reply at once, as nothing was sent to answer; once
					' the client is exiting it is the shutdown reply.
					If _exiting Then
						Return New [Return](Nothing, HttpStatusCode.ServiceUnavailable, Guid.Empty, Guid.Empty, Nothing)
					End If
					Return New [Return](GetType(Exception), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(ex, CoreType))
				End Try

				If m.MethodType = Method.Methods.ClientDisconnect Then
					Return New [Return](Nothing, HttpStatusCode.ServiceUnavailable, Guid.Empty, Guid.Empty, Nothing)
				End If

				' Monitor.Wait gives up the lock while sleeping and returns False after 300000 ms
				' (5 minutes) with no pulse. If the proxy slot still exists the wait repeats with
				' no limit; if it is gone, a timeout error reply is returned.
				Do While Not Threading.Monitor.Wait(_methodCallLockers(m.MethodID), 300000)
					If Not _out.SlotExists Then
						Return New [Return](GetType(Exception), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, CType(New TimeoutException("Failed to get a response from the proxy in a timely manner.  It may have been restarted."), CoreType))
					End If
				Loop

				' A pulse from _proxyProcess_Exited, not from a reply, ends up here; nothing was
				' stored in _methodCallReturns for it.
				If _exiting Then Return New [Return](Nothing, HttpStatusCode.ServiceUnavailable, Guid.Empty, Guid.Empty, Nothing)

				SyncLock _methodCallLockers
					_methodCallLockers(m.MethodID) = Nothing
					' The entry is removed so the dictionary does not grow with finished calls.
					_methodCallLockers.Remove(m.MethodID)
				End SyncLock

				SyncLock _methodCallReturns
					Try
						Return _methodCallReturns(m.MethodID)
					Finally
						' Finally runs after the reply is read, so the parked reply is removed on
						' the way out.
						_methodCallReturns.Remove(m.MethodID)
					End Try
				End SyncLock

			End SyncLock

		End Function

		''' <summary>
		''' Reply handler on the listener's thread: it parks the [Return] under its OriginalMethodID
		''' and wakes the matching waiter. Data that does not yield a [Return] is ignored. A reply
		''' with no waiting entry throws on the lookup and is dropped by the empty Catch.
		''' </summary>
		Private Sub _in_DataArrived(ByVal Data As Byte()) Handles _in.DataArrived
			Try
				Dim thawed = FZ.Thaw(Data)

				If TypeOf thawed Is [Return] Then
					Dim ret As [Return] = DirectCast(thawed, [Return])

					' Taking the call's monitor is required before Pulse; it also waits until
					' DoMethodCall has reached Wait.
					SyncLock _methodCallLockers(ret.OriginalMethodID)
						SyncLock _methodCallReturns
							_methodCallReturns(ret.OriginalMethodID) = ret
						End SyncLock
						' Stored before the pulse, so the woken caller finds its reply at once.
						Threading.Monitor.Pulse(_methodCallLockers(ret.OriginalMethodID))
					End SyncLock
				End If

			Catch ex As Exception

			End Try
		End Sub


		''' <summary>
		''' Reached from the process Exited event and from the watcher thread; the _exiting check
		''' makes only the first arrival act.
		''' </summary>
		Private Sub _proxyProcess_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles _proxyProcess.Exited
			If _exiting Then Return

			_exiting = True

			' Wakes each waiting call; each one then sees _exiting and returns the shutdown reply
			' instead of a result.
			For Each lock As Object In _methodCallLockers.Values()
				SyncLock lock
					Threading.Monitor.Pulse(lock)
				End SyncLock
			Next

			RaiseEvent ProxyExited()
		End Sub

	End Class
End Namespace
