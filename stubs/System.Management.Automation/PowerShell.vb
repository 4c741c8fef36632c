' Stand-in for Windows PowerShell (see Objects.vb): PowerShell, its commands, runspaces and
' remote sessions. A runspace over WSManConnectionInfo is a session with the Exchange stand-in
' (Exchange.vb) of the forest whose Exchange server the connection URI names, opened with the
' credential checked against that forest's directory. A local runspace runs the session cmdlets
' (New-PSSession, Import-PSSession, Remove-PSSession, New-PSSessionOption, Set-ExecutionPolicy),
' ConvertTo-SecureString, the commands of imported sessions, and scripts of the plain form
' "[$v =] Cmd -Name value | ..." and "$list | foreach {Cmd ... $_}".
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Management.Automation.Host
Imports System.Management.Automation.Remoting
Imports System.Management.Automation.Runspaces
Imports System.Text

Namespace System.Management.Automation.Runspaces

    Public Enum AuthenticationMechanism
        [Default] = 0
        Basic = 1
        Negotiate = 2
        NegotiateWithImplicitCredential = 3
        Credssp = 4
        Digest = 5
        Kerberos = 6
    End Enum

    Public Enum RunspaceState
        BeforeOpen = 0
        Opening = 1
        Opened = 2
        Closed = 3
        Closing = 4
        Broken = 5
        Disconnecting = 6
        Disconnected = 7
        Connecting = 8
    End Enum

    Public NotInheritable Class RunspaceStateInfo
        Private ReadOnly _state As RunspaceState

        Friend Sub New(state As RunspaceState)
            _state = state
        End Sub

        Public ReadOnly Property State As RunspaceState
            Get
                Return _state
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _state.ToString()
        End Function
    End Class

    Public MustInherit Class RunspaceConnectionInfo
        Public MustOverride ReadOnly Property ComputerName As String
        Public MustOverride ReadOnly Property Credential As PSCredential
        Public MustOverride Property AuthenticationMechanism As AuthenticationMechanism
    End Class

    Public NotInheritable Class WSManConnectionInfo
        Inherits RunspaceConnectionInfo

        Private ReadOnly _uri As Uri
        Private ReadOnly _shellUri As String
        Private ReadOnly _credential As PSCredential
        Private _mechanism As AuthenticationMechanism = AuthenticationMechanism.Default

        Public Sub New(uri As Uri, shellUri As String, credential As PSCredential)
            _uri = uri
            _shellUri = shellUri
            _credential = credential
        End Sub

        Public ReadOnly Property ConnectionUri As Uri
            Get
                Return _uri
            End Get
        End Property

        Public ReadOnly Property ShellUri As String
            Get
                Return _shellUri
            End Get
        End Property

        Public Overrides ReadOnly Property ComputerName As String
            Get
                Return _uri.Host
            End Get
        End Property

        Public Overrides ReadOnly Property Credential As PSCredential
            Get
                Return _credential
            End Get
        End Property

        Public Overrides Property AuthenticationMechanism As AuthenticationMechanism
            Get
                Return _mechanism
            End Get
            Set(value As AuthenticationMechanism)
                _mechanism = value
            End Set
        End Property
    End Class

    ''' <summary>Windows PowerShell's runspace configuration type; 018 keeps a field of this type.</summary>
    Public MustInherit Class RunspaceConfiguration
    End Class

    Public MustInherit Class Runspace
        Implements IDisposable

        Friend ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly Imported As New List(Of PSSession)
        Friend Exchange As ExchangeSession
        Private _state As RunspaceState = RunspaceState.BeforeOpen

        Public MustOverride ReadOnly Property ConnectionInfo As RunspaceConnectionInfo

        ''' <summary>A remote runspace connects to the Exchange stand-in when it opens.</summary>
        Public Overridable Sub Open()
            If ConnectionInfo IsNot Nothing Then Exchange = ExchangeSession.Connect(ConnectionInfo.ComputerName, ConnectionInfo.Credential)
            _state = RunspaceState.Opened
        End Sub

        Public Sub Close()
            _state = RunspaceState.Closed
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public ReadOnly Property RunspaceStateInfo As RunspaceStateInfo
            Get
                Return New RunspaceStateInfo(_state)
            End Get
        End Property

        Public ReadOnly Property SessionStateProxy As SessionStateProxy
            Get
                Return New SessionStateProxy(Variables)
            End Get
        End Property
    End Class

    Friend NotInheritable Class LocalRunspace
        Inherits Runspace

        Public Overrides ReadOnly Property ConnectionInfo As RunspaceConnectionInfo
            Get
                Return Nothing
            End Get
        End Property
    End Class

    Friend NotInheritable Class RemoteRunspace
        Inherits Runspace

        Private ReadOnly _info As RunspaceConnectionInfo

        Public Sub New(info As RunspaceConnectionInfo)
            _info = info
        End Sub

        Public Overrides ReadOnly Property ConnectionInfo As RunspaceConnectionInfo
            Get
                Return _info
            End Get
        End Property
    End Class

    Public NotInheritable Class RunspaceFactory
        Private Sub New()
        End Sub

        Public Shared Function CreateRunspace() As Runspace
            Return New LocalRunspace()
        End Function

        Public Shared Function CreateRunspace(host As PSHost) As Runspace
            Return New LocalRunspace()
        End Function

        Public Shared Function CreateRunspace(connectionInfo As RunspaceConnectionInfo) As Runspace
            Return New RemoteRunspace(connectionInfo)
        End Function
    End Class

    ''' <summary>A session made by New-PSSession, over a remote runspace.</summary>
    Public NotInheritable Class PSSession
        Private ReadOnly _runspace As Runspace

        Friend Sub New(runspace As Runspace)
            _runspace = runspace
        End Sub

        Public ReadOnly Property Runspace As Runspace
            Get
                Return _runspace
            End Get
        End Property

        Public ReadOnly Property ComputerName As String
            Get
                Return _runspace.ConnectionInfo.ComputerName
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "[PSSession]" & ComputerName
        End Function
    End Class

    Public NotInheritable Class CommandParameter
        Private ReadOnly _name As String
        Private ReadOnly _value As Object

        Public Sub New(name As String, value As Object)
            _name = name
            _value = value
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return _value
            End Get
        End Property
    End Class

    Public NotInheritable Class CommandParameterCollection
        Inherits Collection(Of CommandParameter)

        Public Overloads Sub Add(name As String, value As Object)
            Add(New CommandParameter(name, value))
        End Sub
    End Class

    Public NotInheritable Class Command
        Private ReadOnly _text As String
        Private ReadOnly _isScript As Boolean
        Private ReadOnly _parameters As New CommandParameterCollection

        Public Sub New(command As String)
            Me.New(command, False)
        End Sub

        Public Sub New(command As String, isScript As Boolean)
            _text = command
            _isScript = isScript
        End Sub

        Public ReadOnly Property CommandText As String
            Get
                Return _text
            End Get
        End Property

        Public ReadOnly Property IsScript As Boolean
            Get
                Return _isScript
            End Get
        End Property

        Public ReadOnly Property Parameters As CommandParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    Public NotInheritable Class CommandCollection
        Inherits Collection(Of Command)
    End Class

End Namespace

Namespace System.Management.Automation

    Public NotInheritable Class PSCommand
        Private ReadOnly _commands As New CommandCollection

        Public ReadOnly Property Commands As CommandCollection
            Get
                Return _commands
            End Get
        End Property

        Public Function AddCommand(command As String) As PSCommand
            _commands.Add(New Command(command))
            Return Me
        End Function

        Public Function AddScript(script As String) As PSCommand
            _commands.Add(New Command(script, True))
            Return Me
        End Function

        Public Function AddParameter(parameterName As String, value As Object) As PSCommand
            If _commands.Count = 0 Then Throw New InvalidPowerShellStateException("A command is required to add a parameter. A command must be added to the PowerShell instance before adding a parameter.")
            _commands(_commands.Count - 1).Parameters.Add(parameterName, value)
            Return Me
        End Function

        Public Sub Clear()
            _commands.Clear()
        End Sub
    End Class

    Public NotInheritable Class PowerShell
        Implements IDisposable

        Private _runspace As Runspace
        Private ReadOnly _commands As New PSCommand
        Private ReadOnly _streams As New PSDataStreams

        Private Sub New()
        End Sub

        Public Shared Function Create() As PowerShell
            Return New PowerShell()
        End Function

        Public Property Runspace As Runspace
            Get
                If _runspace Is Nothing Then
                    _runspace = RunspaceFactory.CreateRunspace()
                    _runspace.Open()
                End If
                Return _runspace
            End Get
            Set(value As Runspace)
                _runspace = value
            End Set
        End Property

        Public ReadOnly Property Commands As PSCommand
            Get
                Return _commands
            End Get
        End Property

        Public ReadOnly Property Streams As PSDataStreams
            Get
                Return _streams
            End Get
        End Property

        Public Function AddCommand(cmdlet As String) As PowerShell
            _commands.AddCommand(cmdlet)
            Return Me
        End Function

        Public Function AddScript(script As String) As PowerShell
            _commands.AddScript(script)
            Return Me
        End Function

        ''' <summary>A switch parameter.</summary>
        Public Function AddParameter(parameterName As String) As PowerShell
            _commands.AddParameter(parameterName, New SwitchParameter(True))
            Return Me
        End Function

        Public Function AddParameter(parameterName As String, value As Object) As PowerShell
            _commands.AddParameter(parameterName, value)
            Return Me
        End Function

        ''' <summary>Runs the commands as one pipeline. Errors of a command go to Streams.Error; a command that does not
        ''' exist, or a parameter it does not take, stops the pipeline with an exception (RemoteException when the
        ''' runspace is remote).</summary>
        Public Function Invoke() As Collection(Of PSObject)
            Dim rs = Runspace
            Dim input As New List(Of PSObject)
            Dim position = 1
            For Each c In _commands.Commands
                If c.IsScript Then
                    input = New ScriptRunner(rs, _streams).Run(c.CommandText, input)
                Else
                    Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For Each p In c.Parameters
                        parameters(p.Name) = p.Value
                    Next
                    input = CommandRunner.Run(rs, c.CommandText, parameters, input, _streams, New InvocationInfo(c.CommandText, c.CommandText, position, _commands.Commands.Count))
                End If
                position += 1
            Next
            Return New Collection(Of PSObject)(input)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Runs one command: a session cmdlet of the local runspace, a formatting cmdlet, or an Exchange
    ''' cmdlet of the runspace's session or of a session imported into it.</summary>
    Friend NotInheritable Class CommandRunner
        Private Sub New()
        End Sub

        Public Shared Function Run(rs As Runspace, name As String, parameters As Dictionary(Of String, Object), input As List(Of PSObject), streams As PSDataStreams, info As InvocationInfo) As List(Of PSObject)
            Dim remote = TypeOf rs Is RemoteRunspace
            Try
                If Not remote Then
                    Select Case name.ToLowerInvariant()
                        Case "set-executionpolicy"
                            Return New List(Of PSObject)
                        Case "new-pssessionoption"
                            Return New List(Of PSObject) From {PSObject.Deserialized("System.Management.Automation.Remoting.PSSessionOption", parameters.Select(Function(kv) New KeyValuePair(Of String, Object)(kv.Key, kv.Value)))}
                        Case "new-pssession"
                            Return New List(Of PSObject) From {New PSObject(NewSession(parameters))}
                        Case "import-pssession"
                            Dim session = TryCast(Unwrap(Value(parameters, "Session")), PSSession)
                            If session Is Nothing Then Throw New ArgumentException("Cannot validate argument on parameter 'Session'. The argument is null.")
                            rs.Imported.Add(session)
                            Return New List(Of PSObject) From {PSObject.Deserialized("System.Management.Automation.PSModuleInfo", {New KeyValuePair(Of String, Object)("Name", "tmp_" & session.ComputerName)})}
                        Case "remove-pssession"
                            Dim session = TryCast(Unwrap(Value(parameters, "Session")), PSSession)
                            If session IsNot Nothing Then
                                rs.Imported.Remove(session)
                                session.Runspace.Close()
                            End If
                            Return New List(Of PSObject)
                        Case "format-list", "fl"
                            Return input
                        Case "out-string"
                            Return New List(Of PSObject) From {New PSObject(FormatList(input))}
                        Case "convertto-securestring"
                            Dim secure As New Security.SecureString
                            For Each c In Convert.ToString(If(Value(parameters, "String"), Value(parameters, "__1")), CultureInfo.InvariantCulture)
                                secure.AppendChar(c)
                            Next
                            Return New List(Of PSObject) From {New PSObject(secure)}
                    End Select
                End If
                Dim exchange = rs.Exchange
                If exchange Is Nothing AndAlso rs.Imported.Count > 0 Then exchange = rs.Imported(rs.Imported.Count - 1).Runspace.Exchange
                If exchange Is Nothing OrElse Not exchange.Knows(name) Then
                    Throw New RuntimeException("The term '" & name & "' is not recognized as the name of a cmdlet, function, script file, or operable program. Check the spelling of the name, or if a path was included, verify that the path is correct and try again.")
                End If
                Dim errors As New List(Of KeyValuePair(Of String, String))
                Dim output = exchange.Run(name, parameters, errors)
                For Each failure In errors
                    Dim record As New ErrorRecord(New RemoteException(failure.Key), name, ErrorCategory.NotSpecified, Nothing) With {.Reason = failure.Value}
                    record.SetInvocation(info)
                    CType(record.Exception, RemoteException).SetErrorRecord(record)
                    streams.Error.Add(record)
                Next
                Return output
            Catch ex As RuntimeException When remote AndAlso Not TypeOf ex Is RemoteException AndAlso Not TypeOf ex Is PSRemotingTransportException
                Dim rex As New RemoteException(ex.Message)
                rex.ErrorRecord.SetInvocation(info)
                Throw rex
            End Try
        End Function

        Private Shared Function Value(parameters As Dictionary(Of String, Object), name As String) As Object
            Dim v As Object = Nothing
            parameters.TryGetValue(name, v)
            Return v
        End Function

        Friend Shared Function Unwrap(v As Object) As Object
            If TypeOf v Is PSObject Then Return CType(v, PSObject).BaseObject
            If TypeOf v Is Array AndAlso CType(v, Array).Length = 1 Then Return Unwrap(CType(v, Array).GetValue(0))
            Return v
        End Function

        ''' <summary>New-PSSession -ConnectionUri -Credential: a remote runspace to the Exchange stand-in.</summary>
        Private Shared Function NewSession(parameters As Dictionary(Of String, Object)) As PSSession
            Dim uri = New Uri(Convert.ToString(Unwrap(Value(parameters, "ConnectionUri")), CultureInfo.InvariantCulture))
            Dim credential = TryCast(Unwrap(Value(parameters, "Credential")), PSCredential)
            Dim info As New WSManConnectionInfo(uri, Convert.ToString(Value(parameters, "ConfigurationName")), credential)
            Dim rs = RunspaceFactory.CreateRunspace(info)
            rs.Open()
            Return New PSSession(rs)
        End Function

        ''' <summary>Format-List | Out-String: "Name : Value" lines for each object.</summary>
        Private Shared Function FormatList(input As List(Of PSObject)) As String
            Dim sb As New StringBuilder
            For Each o In input
                sb.AppendLine()
                For Each p In o.Properties
                    Dim v As Object
                    Try
                        v = p.Value
                    Catch ex As Exception
                        v = ""
                    End Try
                    sb.AppendLine(p.Name.PadRight(24) & ": " & Convert.ToString(v, CultureInfo.InvariantCulture))
                Next
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>Scripts of the plain form the programs send: statements separated by ";" or new lines, each an
    ''' optional "$name =" and a pipeline of commands with "-Name value" or "-Name:value" parameters; values are
    ''' numbers, quoted or bare text and "$variable.Property" references.</summary>
    Friend NotInheritable Class ScriptRunner
        Private ReadOnly _runspace As Runspace
        Private ReadOnly _streams As PSDataStreams

        Public Sub New(rs As Runspace, streams As PSDataStreams)
            _runspace = rs
            _streams = streams
        End Sub

        Public Function Run(script As String, input As List(Of PSObject)) As List(Of PSObject)
            Dim output As New List(Of PSObject)
            For Each statement In Split(script, New Char() {";"c, ControlChars.Lf, ControlChars.Cr})
                Dim text = statement.Trim()
                If text = "" Then Continue For
                Dim target As String = Nothing
                Dim m = RegularExpressions.Regex.Match(text, "^\$(\w+)\s*=\s*(.*)$", RegularExpressions.RegexOptions.Singleline)
                If m.Success Then
                    target = m.Groups(1).Value
                    text = m.Groups(2).Value
                End If
                Dim result = input
                Dim segments = Split(text, New Char() {"|"c})
                For i = 0 To segments.Count - 1
                    result = RunSegment(segments(i).Trim(), result, i + 1, segments.Count, text)
                Next
                If target IsNot Nothing Then
                    _runspace.Variables(target) = If(result.Count = 1, CObj(result(0)), result.ToArray())
                Else
                    output.AddRange(result)
                End If
            Next
            Return output
        End Function

        Private Function RunSegment(segment As String, input As List(Of PSObject), position As Integer, length As Integer, line As String) As List(Of PSObject)
            ' "foreach {block}" runs the block once for each input object, that object being $_.
            Dim block = RegularExpressions.Regex.Match(segment, "^foreach\s*\{(.*)\}$", RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.Singleline)
            If block.Success Then
                Dim output As New List(Of PSObject)
                For Each item In input
                    _runspace.Variables("_") = item
                    output.AddRange(Run(block.Groups(1).Value, New List(Of PSObject)))
                Next
                Return output
            End If
            Dim tokens = SplitTokens(segment)
            If tokens.Count = 0 Then Return input
            If tokens(0).StartsWith("$") Then
                ' A collection goes down the pipeline one element at a time.
                Dim v = Resolve(tokens(0))
                If TypeOf v Is IEnumerable AndAlso Not TypeOf v Is String Then Return CType(v, IEnumerable).Cast(Of Object).Select(Function(x) Wrap(x)).ToList()
                Return New List(Of PSObject) From {Wrap(v)}
            End If
            Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim i = 1
            While i < tokens.Count
                Dim colon = tokens(i).IndexOf(":"c)
                If tokens(i).StartsWith("-") AndAlso colon > 1 AndAlso colon < tokens(i).Length - 1 AndAlso Not Char.IsDigit(tokens(i)(1)) Then
                    ' -Name:value, one token
                    parameters(tokens(i).Substring(1, colon - 1)) = ValueOf(tokens(i).Substring(colon + 1))
                    i += 1
                ElseIf tokens(i).StartsWith("-") AndAlso tokens(i).Length > 1 AndAlso Not Char.IsDigit(tokens(i)(1)) Then
                    Dim name = tokens(i).Substring(1).TrimEnd(":"c)
                    If i + 1 < tokens.Count AndAlso Not (tokens(i + 1).StartsWith("-") AndAlso tokens(i + 1).Length > 1 AndAlso Not Char.IsDigit(tokens(i + 1)(1))) Then
                        parameters(name) = ValueOf(tokens(i + 1))
                        i += 2
                    Else
                        parameters(name) = New SwitchParameter(True)
                        i += 1
                    End If
                Else
                    parameters("__" & i.ToString(CultureInfo.InvariantCulture)) = ValueOf(tokens(i))
                    i += 1
                End If
            End While
            Return CommandRunner.Run(_runspace, tokens(0), parameters, input, _streams, New InvocationInfo(tokens(0), line, position, length))
        End Function

        Private Shared Function Wrap(v As Object) As PSObject
            If TypeOf v Is PSObject Then Return CType(v, PSObject)
            Return New PSObject(v)
        End Function

        Private Function ValueOf(token As String) As Object
            If token.StartsWith("$") Then Return Resolve(token)
            If token.Length >= 2 AndAlso SingleQuotes.Contains(token(0)) Then Return RegularExpressions.Regex.Replace(token.Substring(1, token.Length - 2), "([" & SingleQuotes & "])[" & SingleQuotes & "]", "$1")
            If token.Length >= 2 AndAlso token.StartsWith("""") Then Return token.Substring(1, token.Length - 2)
            Dim n As Long
            If Long.TryParse(token, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then Return If(n >= Integer.MinValue AndAlso n <= Integer.MaxValue, CObj(CInt(n)), CObj(n))
            Return token
        End Function

        ''' <summary>"$name" or "$name.Property.Property", properties read from note properties or .NET properties.</summary>
        Private Function Resolve(token As String) As Object
            Dim parts = token.Substring(1).Split("."c)
            Dim v As Object = Nothing
            If parts(0).Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
            If parts(0).Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
            _runspace.Variables.TryGetValue(parts(0), v)
            For Each p In parts.Skip(1)
                If v Is Nothing Then Return Nothing
                If TypeOf v Is PSObject Then
                    Dim member = CType(v, PSObject).Properties(p)
                    v = If(member Is Nothing, Nothing, member.Value)
                Else
                    Dim pi = v.GetType().GetProperty(p, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                    v = If(pi Is Nothing, Nothing, pi.GetValue(v, Nothing))
                End If
            Next
            Return v
        End Function

        ''' <summary>The characters PowerShell reads as a single quote; one doubled inside a single-quoted string stands for itself.</summary>
        Private Const SingleQuotes As String = "'‘’‚‛"

        ''' <summary>Splits outside quotes.</summary>
        Private Shared Function Split(text As String, separators As Char()) As List(Of String)
            Dim parts As New List(Of String)
            Dim sb As New StringBuilder
            Dim quote As Char = Nothing
            For Each c In text
                If quote <> Nothing Then
                    If c = quote OrElse (SingleQuotes.Contains(quote) AndAlso SingleQuotes.Contains(c)) Then quote = Nothing
                    sb.Append(c)
                ElseIf c = """"c OrElse SingleQuotes.Contains(c) Then
                    quote = c
                    sb.Append(c)
                ElseIf separators.Contains(c) Then
                    parts.Add(sb.ToString())
                    sb.Clear()
                Else
                    sb.Append(c)
                End If
            Next
            parts.Add(sb.ToString())
            Return parts
        End Function

        Private Shared Function SplitTokens(text As String) As List(Of String)
            Return Split(text, New Char() {" "c, ControlChars.Tab}).Where(Function(t) t <> "").ToList()
        End Function
    End Class

End Namespace
