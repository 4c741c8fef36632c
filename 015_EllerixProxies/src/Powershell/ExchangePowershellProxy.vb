' Wraps one local PowerShell runspace that opens a remote PSSession, imports its commands, and
' then runs cmdlets, scripts and variable operations against it. Every call shares the single
' `_ps` instance, so calls are serialized by locking on it. A background idle monitor counts
' `_idleTimeLeftSeconds` down in 10-second steps; near expiry, or after a transport error, it
' rebuilds the session. To rebuild, it resets `_sessionRestartEvent` to block new callers, waits
' for `_activeCallCount` to reach zero, closes the session and reconnects using the parameters
' saved at connect time, then releases the callers. If no references are held
' (`AddRef`/`ReleaseRef`), it closes the session and waits on `_sessionReactivationEvent` before
' rebuilding. The order of use is: construct, then call one connect method while `Ready` is false,
' then make calls.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Threading
Imports Ellerix.Proxies.Powershell

Namespace Powershell
Public Class ExchangePowershellProxy : Implements IDisposable

#Region "Private Variables"
    ''' <summary>
    ''' Built once in the constructor and reused for every `New-PSSession` and for each `ProxyHost`,
    ''' so a rebuilt session signs in as the same user.
    ''' </summary>
    Private _creds As PSCredential
    ''' <summary>
    ''' Session object taken from the first output of `New-PSSession`; it is handed to
    ''' `Import-PSSession` and later to `remove-pssession`.
    ''' </summary>
    Private _sess As PSSession
    ''' <summary>
    ''' `RecreateSession` replaces this instance, so callers first wait on `_sessionRestartEvent`
    ''' and only then lock on it.
    ''' </summary>
    Private _ps As Global.System.Management.Automation.PowerShell
    Private _runspace As Runspace
    Private disposedValue As Boolean                ' To detect redundant calls
    ''' <summary>
    ''' In seconds. It is multiplied by 1000 for the `-IdleTimeout` option, which takes
    ''' milliseconds; for example, 43200 becomes 43200000.
    ''' </summary>
    Private ReadOnly _idleTimeoutSeconds As Integer
    ''' <summary>
    ''' Countdown shared with the monitor thread. It returns to the full timeout after each
    ''' `CallCmdlet`/`CallScript` invoke, and is forced to 0 on a transport error so the monitor
    ''' restarts the session at its next 10-second check.
    ''' </summary>
    Private _idleTimeLeftSeconds As Integer
    ''' <summary>
    ''' In KB. A value of 0 or less is sent as `Integer.MaxValue` bytes.
    ''' </summary>
    Private ReadOnly _maxCmdletResultSizeKB As Integer
    ''' <summary>
    ''' In KB, with the same rule: 0 or less means `Integer.MaxValue` bytes.
    ''' </summary>
    Private ReadOnly _maximumReceivedObjectSizeKB As Integer
    ''' <summary>
    ''' Starts signaled so calls run freely. The monitor resets it for the whole close-and-rebuild
    ''' cycle and sets it again afterwards.
    ''' </summary>
    Private ReadOnly _sessionRestartEvent As New ManualResetEvent(True)
    ''' <summary>
    ''' Signaled on the 0→1 reference transition; the monitor waits on it after closing a session
    ''' that nobody references.
    ''' </summary>
    Private ReadOnly _sessionReactivationEvent As New ManualResetEvent(True)
    ''' <summary>
    ''' Number of calls past the restart gate. The monitor polls this until it reaches zero before
    ''' closing the session.
    ''' </summary>
    Private _activeCallCount As Integer
    ''' <summary>
    ''' Parameters of the last `New-PSSession` built by a connect method. They are keyed
    ''' case-insensitively and replayed as-is by `RecreateSession`.
    ''' </summary>
    Private _sessionParameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Command names that limit `Import-PSSession`; an empty list imports every command.
    ''' </summary>
    Private _sessionCmdletsImported As New List(Of String)()
    Private _sessionType As SessionTypes
    ''' <summary>
    ''' Runs `IdleExpireRecreate`. It is a background thread, so it does not keep the process alive.
    ''' </summary>
    Private _thIdleChecker As Thread
#End Region

#Region "Properties"
    ''' <summary>
    ''' The constructor calls `AddRef`, so a new instance starts at 1.
    ''' </summary>
    Private _refCount As Integer = 0

    Private _sessionRestartPending As Integer
    Private ReadOnly _readyCheckLocker As New Object
    ''' <summary>
    ''' Set when a call sees a transport exception; the monitor reads and clears it only to choose
    ''' its log message.
    ''' </summary>
    Private _sessionRestartDueToException As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property

    Public ReadOnly Property ReferenceCount() As Integer
        Get
            Return _refCount
        End Get
    End Property

    ''' <summary>
    ''' Only the 0→1 transition signals reactivation, which lets a monitor parked after closing an
    ''' unreferenced session rebuild it when the first new holder appears.
    ''' </summary>
    Public Sub AddRef()
        If Interlocked.Increment(_refCount) = 1 Then _sessionReactivationEvent.Set()
    End Sub

    ''' <summary>
    ''' The compare-and-swap loop keeps the count from dropping below zero. If another thread
    ''' changes the count between the read and the exchange, the exchange fails and the loop
    ''' retries. For example, with a read of 2, 1 is written only if the count is still 2.
    ''' </summary>
    Public Sub ReleaseRef()
        Dim cur As Integer
        Do
            cur = Thread.VolatileRead(_refCount)
            If cur <= 0 Then Exit Sub
        Loop While Interlocked.CompareExchange(_refCount, cur - 1, cur) <> cur
    End Sub

    Private _serverName As String
    Private _username As String
    Private _sessionID As Guid = Guid.NewGuid()

    Public Enum PowershellAuthTypes
        [Default] = 0
        Basic = 1
        Credssp = 4
        Digest = 5
        Kerberos = 6
        Negotiate = 2
        NegotiateWithImplicitCredential = 3
    End Enum

    ''' <summary>
    ''' Set by the connect methods to record which kind of endpoint the session was opened against.
    ''' </summary>
    Public Enum SessionTypes
        Unknown
        ExchangeOnPrem
        Office365
    End Enum

    Public ReadOnly Property ServerName() As String
        Get
            Return _serverName
        End Get
    End Property

    Public ReadOnly Property Username() As String
        Get
            Return _username
        End Get
    End Property

    Public ReadOnly Property SessionID As Guid
        Get
            Return _sessionID
        End Get
    End Property

    Private _ready As Boolean

    ''' <summary>
    ''' Read under the same lock that `CloseSession` and `RecreateSession` hold, so this blocks
    ''' while either is changing the session.
    ''' </summary>
    Public ReadOnly Property Ready() As Boolean
        Get
            SyncLock _readyCheckLocker
                Return _ready
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Reports the state of the local runspace attached to `_ps`, not of the remote session.
    ''' </summary>
    Public ReadOnly Property SessionState() As String
        Get
            Return _ps.Runspace.RunspaceStateInfo.State.ToString()
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' The default idle timeout of 43200 s is 12 hours, and size limits of 0 mean no limit. Only a
    ''' local runspace is opened here; `Ready` stays false until a connect method succeeds.
    ''' </summary>
    Public Sub New(ByVal username As String, _
                   ByVal password As String, _
                   Optional IdleTimeoutSeconds As Integer = 43200, _
                   Optional MaximumReceivedDataSizePerCommandKB As Integer = 0, _
                   Optional MaximumReceivedObjectSizeKB As Integer = 0)

        _maximumReceivedObjectSizeKB = MaximumReceivedObjectSizeKB
        _maxCmdletResultSizeKB = MaximumReceivedDataSizePerCommandKB
        _idleTimeoutSeconds = IdleTimeoutSeconds

        ' Sets the execution policy before any imported command scripts run; the Process scope
        ' applies to the current process rather than to a single runspace.
        _ps = Global.System.Management.Automation.PowerShell.Create
        _ps.AddScript("set-executionpolicy unrestricted -force -scope process")
        _ps.Invoke()
        ' Clears the commands and streams so the setup script's commands and output do not leak
        ' into the next pipeline.
        _ps.Commands.Clear()
        _ps.Streams.ClearStreams()

        ' `PSCredential` needs a `SecureString`, so the plain password is copied in one character
        ' at a time; a null password fails in the `For Each`.
        Dim sStringPass As Security.SecureString = New Security.SecureString()
        For Each c As Char In password
            sStringPass.AppendChar(c)
        Next
        _creds = New PSCredential(username, sStringPass)

        ' The runspace is created with a host built from the same credentials.
        _runspace = RunspaceFactory.CreateRunspace(New ProxyHost(_creds))
        _runspace.Open()
        _ps.Runspace = _runspace

        _username = _creds.UserName
        ' Counts the creator as the first reference.
        Me.AddRef()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' With `PipeTogether` set, all cmdlets form one pipeline, each feeding the next; the final
    ''' output is returned and stream errors are thrown. Otherwise each cmdlet runs alone through
    ''' `CallCmdlet`, and the results are flattened: a header `PSObject` wrapping (cmdlet text,
    ''' output count), then that cmdlet's outputs, or a `PSObject` wrapping its exception. Example:
    ''' cmdlets A (3 results) and B (fails) give `[hdr(A,3), a1, a2, a3, exB]`.
    ''' </summary>
    Public Function CallCmdlets(ByVal cmdlets As CmdLets, ByVal PipeTogether As Boolean) As Collection(Of PSObject)
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()

        Try
            Dim res As New Collection(Of PSObject)

            If PipeTogether Then
                ' Only this branch counts itself, because the other branch goes through
                ' `CallCmdlet`, which counts on its own; the `Finally` decrements under the same
                ' condition, so the count stays balanced.
                Interlocked.Increment(_activeCallCount)
                SyncLock _ps
                    _ps.Commands.Clear()
                    _ps.Streams.ClearStreams()

                    For Each s In cmdlets
                        _ps.AddCommand(s.Name)
                        If s.Arguments IsNot Nothing Then
                            For Each arg In s.Arguments
                                If arg.Value Is Nothing Then
                                    ' A null value adds the parameter as a switch with no
                                    ' argument.
                                    _ps.AddParameter(arg.Key)
                                Else
                                    _ps.AddParameter(arg.Key, arg.Value)
                                End If
                            Next
                        End If
                    Next

                    res = _ps.Invoke
                    If (_ps.Streams.Warning.Count <> 0) Then
                        For Each e In _ps.Streams.Warning
                            System.Diagnostics.Trace.TraceWarning(e.Message)
                        Next
                    End If

                    If (_ps.Streams.Error.Count <> 0) Then
                        If _ps.Streams.Error.Count = 1 Then
                            ' A single error is rethrown as its own exception, while several are
                            ' wrapped together so none is lost.
                            Throw _ps.Streams.Error(0).Exception
                        Else
                            Throw New MultipleErrorsException("Multiple Errors exist from script call.", _ps.Streams.Error.Select(Function(__) __.Exception))
                        End If
                    End If
                    Return res
                End SyncLock

            Else
                ' No lock or count is taken here; each `CallCmdlet` takes its own, so the session
                ' may restart between two cmdlets.
                For Each s In cmdlets
                    Try
                        Dim px As Collection(Of PSObject) = Me.CallCmdlet(s)
                        ' Header entry: the cmdlet's text paired with the number of outputs that
                        ' follow it.
                        res.Add(New PSObject(New KeyValuePair(Of String, Integer)(s.ToString(), px.Count)))
                        For Each it In px
                            res.Add(it)
                        Next
                    Catch ex As Exception
                        res.Add(New PSObject(ex))
                    End Try
                Next

                Return res
            End If
        Finally
            If PipeTogether Then Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Runs one cmdlet with its arguments on the shared instance, then logs warnings and turns
    ''' stream errors into exceptions.
    ''' </summary>
    Public Function CallCmdlet(ByVal cmdlet As CmdLet) As Collection(Of PSObject)
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()
        Interlocked.Increment(_activeCallCount)
        Try

            SyncLock _ps
                _ps.Commands.Clear()
                _ps.Streams.ClearStreams()

                ' Retries `AddCommand` every 200 ms while the instance reports an invalid state,
                ' with no retry limit.
                Do
                    Try
                        _ps.AddCommand(cmdlet.Name)
                        Exit Do
                    Catch e As InvalidPowerShellStateException
                        Thread.Sleep(200)
                    End Try
                Loop

                If cmdlet.Arguments IsNot Nothing Then
                    For Each arg In cmdlet.Arguments
                        If arg.Value Is Nothing Then
                            _ps.AddParameter(arg.Key)
                        Else
                            ' A string argument starting with "$" is resolved as a runspace
                            ' variable. For example, "$mbx" passes the value of variable `mbx`,
                            ' set earlier through `SetVariable`, instead of the literal text.
                            If TypeOf arg.Value Is String AndAlso arg.Value.ToString().StartsWith("$") Then
                                _ps.AddParameter(arg.Key, _ps.Runspace.SessionStateProxy.GetVariable(arg.Value.ToString().Substring(1)))
                            Else
                                _ps.AddParameter(arg.Key, arg.Value)
                            End If
                        End If
                    Next
                End If

                Dim result As New Collection(Of PSObject)
                result = _ps.Invoke
                ' The countdown resets before the error check, so a completed call counts as
                ' activity even when it reports errors.
                _idleTimeLeftSeconds = _idleTimeoutSeconds

                'Status handling
                If (_ps.Streams.Warning.Count <> 0) Then
                    For Each e As WarningRecord In _ps.Streams.Warning
                        System.Diagnostics.Trace.TraceWarning(e.Message)
                    Next
                End If

                ' Only a single transport error flags a restart; when there are multiple errors,
                ' no restart is flagged.
                If (_ps.Streams.Error.Count <> 0) Then
                    System.Diagnostics.Trace.TraceInformation("Error calling CmdLet: " + cmdlet.ToString())
                    If _ps.Streams.Error.Count = 1 Then
                        '' Check for remote powershell disconnect errors
                        If TypeOf (_ps.Streams.Error(0).Exception) Is Remoting.PSRemotingTransportException Then
                            System.Diagnostics.Trace.TraceWarning("A transport exception has occurred with the remote powershell session.  Session will be recreated.")
                            _sessionRestartDueToException = True
                            _idleTimeLeftSeconds = 0
                        End If

                        Throw _ps.Streams.Error(0).Exception
                    Else
                        Throw New MultipleErrorsException("Multiple Errors exist from script call.", _ps.Streams.Error.Select(Function(__) __.Exception))
                    End If
                End If

                Return result
            End SyncLock
        Finally
            Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as `CallCmdlet`, but the text is added as a script and no "$" argument
    ''' substitution happens.
    ''' </summary>
    Public Function CallScript(ByVal script As String) As Collection(Of PSObject)
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()

        Interlocked.Increment(_activeCallCount)
        Try
            SyncLock _ps
                _ps.Commands.Clear()
                _ps.Streams.ClearStreams()

                Do
                    Try
                        _ps.AddScript(script)
                        Exit Do
                    Catch e As InvalidPowerShellStateException
                        Thread.Sleep(200)
                    End Try
                Loop

                Dim result As New Collection(Of PSObject)
                result = _ps.Invoke
                _idleTimeLeftSeconds = _idleTimeoutSeconds

                'Status handling
                If (_ps.Streams.Warning.Count <> 0) Then
                    For Each e As WarningRecord In _ps.Streams.Warning
                        System.Diagnostics.Trace.TraceWarning(e.Message)
                    Next
                End If

                If (_ps.Streams.Error.Count <> 0) Then
                    If _ps.Streams.Error.Count = 1 Then
                        System.Diagnostics.Trace.TraceInformation("Error calling script: " + script)
                        '' Check for remote powershell disconnect errors
                        If TypeOf (_ps.Streams.Error(0).Exception) Is Remoting.PSRemotingTransportException Then
                            System.Diagnostics.Trace.TraceWarning("A transport exception has occurred with the remote powershell session.  Session will be recreated.")
                            _sessionRestartDueToException = True
                            _idleTimeLeftSeconds = 0
                        End If

                        Throw _ps.Streams.Error(0).Exception
                    Else
                        Throw New MultipleErrorsException("Multiple Errors exist from script call.", _ps.Streams.Error.Select(Function(__) __.Exception))
                    End If
                End If

                Return result
            End SyncLock
        Finally
            Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Sets a variable in the local runspace, visible to later scripts and "$" arguments.
    ''' `RecreateSession` opens a new runspace, so values set here do not carry over a restart.
    ''' </summary>
    Public Function SetVariable(ByVal name As String, ByVal value As Object) As Boolean
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()
        Interlocked.Increment(_activeCallCount)
        Try
            _ps.Runspace.SessionStateProxy.SetVariable(name, value)
            Return True
        Finally
            Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' A `PSObject` is unwrapped to its base object unless that base is null or a `PSCustomObject`,
    ''' which would lose its properties. Any exception returns `Nothing`, not `DefaultValue`.
    ''' </summary>
    Public Function GetVariable(ByVal name As String, ByVal DefaultValue As Object) As Object
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()
        Interlocked.Increment(_activeCallCount)
        Try
            Dim val = _ps.Runspace.SessionStateProxy.PSVariable.GetValue(name, DefaultValue)
            If TypeOf val Is PSObject Then
                If (DirectCast(val, PSObject).BaseObject IsNot Nothing) AndAlso (Not TypeOf DirectCast(val, PSObject).BaseObject Is PSCustomObject) Then
                    Return (DirectCast(val, PSObject)).BaseObject
                Else
                    Return val
                End If
            End If
            Return val
        Catch e As Exception
            Return Nothing
        Finally
            Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Keeps the variable but sets its value to `Nothing`, unlike `RemoveVariable`, which deletes
    ''' it.
    ''' </summary>
    Public Function ClearVariable(ByVal name As String) As Boolean
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()
        Interlocked.Increment(_activeCallCount)
        Try
            _ps.Runspace.SessionStateProxy.SetVariable(name, Nothing)
            Return True
        Finally
            Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    Public Function RemoveVariable(ByVal name As String) As Boolean
        '' Wait for the current session to become free
        ''    this is an insurence method in case the session 
        ''    gets restarted while the client holds a reference
        ''    to it
        _sessionRestartEvent.WaitOne()
        Interlocked.Increment(_activeCallCount)
        Try
            _ps.Runspace.SessionStateProxy.PSVariable.Remove(name)
            Return True
        Finally
            Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when not ready. Otherwise it removes the remote session, then disposes `_ps`
    ''' and the local runspace. It does not wait for the restart gate or for active calls, so
    ''' `IdleExpireRecreate` drains calls before calling it.
    ''' </summary>
    Public Sub CloseSession()
        '' Close the currently active session
        SyncLock _readyCheckLocker
            If Not _ready Then Exit Sub

            _ps.Commands.Clear()
            _ps.Streams.ClearStreams()
            _ps.AddCommand("remove-pssession")
            _ps.AddParameter("session", _sess)
            _ps.Invoke()

            For Each e As WarningRecord In _ps.Streams.Warning
                System.Diagnostics.Trace.TraceWarning(e.Message)
            Next

            ' The first error is thrown after warnings are logged, leaving `_ready` true and
            ' nothing disposed.
            For Each e As ErrorRecord In _ps.Streams.Error
                Throw e.Exception
            Next

            _ps.Dispose()
            _runspace.Dispose()
            _ready = False
        End SyncLock
    End Sub

    '' Does the idle actions for keeping the session alive
    Private Sub IdleExpireRecreate()
        ' Each cycle sleeps in 10-second steps while more than 10% of the timeout remains. With
        ' 43200 s, that is 3888 steps (38880 s) of inactivity before the remaining 4320 s trips
        ' the restart. The `/` operator divides as `Double`, so the ratio is not truncated. The
        ' monitor exits once `Ready` is false.
        Do
            '' Update the idle timeout
            Do While (_idleTimeLeftSeconds / _idleTimeoutSeconds) > 0.1
                '' Decrement by 10 seconds
                _idleTimeLeftSeconds -= 10

                '' Pause for 10 seconds
                Thread.Sleep(10000)
            Loop

            '' Check for a closed session
            If Not Me.Ready Then Exit Sub

            ' Chooses between closing and waiting for a new reference, or rebuilding straight
            ' away.
            Dim forceTerminate As Boolean = False
            ' Reset before reading the reference count, so an `AddRef` that lands after the read
            ' still signals the event and the later `WaitOne` cannot miss it.
            _sessionReactivationEvent.Reset()
            If Thread.VolatileRead(_refCount) = 0 Then
                '' Flag the session for terminating
                forceTerminate = True

                System.Diagnostics.Trace.TraceInformation("The current powershell session '" + _serverName + "' has nearly timed out due to being idle.  There are no active connections to this instance and the session will be closed.")
            Else
                If _sessionRestartDueToException Then
                    _sessionRestartDueToException = False
                    System.Diagnostics.Trace.TraceInformation("The current powershell session '" + _serverName + "' threw an exception.  Recreating the session in order recover from the issue.")
                Else
                    System.Diagnostics.Trace.TraceInformation("The current powershell session '" + _serverName + "' has nearly timed out due to being idle.  Recreating the session in order reset all the timeouts.")
                End If
                forceTerminate = False
            End If

            '' Uncontested - reset the event so incoming cmdlet calls are blocked
            _sessionRestartEvent.Reset()

            ' `CompareExchange(x, 0, 0)` is an atomic read. Callers already past the gate finish
            ' while new ones block, and polling every 100 ms waits for the in-flight count to
            ' reach zero.
            System.Diagnostics.Trace.TraceInformation("Waiting for " & Interlocked.CompareExchange(_activeCallCount, 0, 0) & " commands to complete...")
            '' Check for any active request threads
            While Interlocked.CompareExchange(_activeCallCount, 0, 0) <> 0
                '' Sleep for 100 msec to reduce active waiting
                Thread.Sleep(100)
            End While

            System.Diagnostics.Trace.TraceInformation("Closing current session: " + _serverName)

            '' Close the session
            Try
                ' A failed close is only logged; the rebuild still follows.
                CloseSession()
            Catch ex As Exception
                System.Diagnostics.Trace.TraceWarning("Error closing session on " + _serverName + ": " + ex.Message)
            End Try

            ' Waits with no timeout, while calls stay blocked because the restart gate is still
            ' reset.
            If forceTerminate Then
                System.Diagnostics.Trace.TraceInformation("Session closed on " + _serverName + ".  Waiting for reactivation...")
                '' Wait for the reactivation

                _sessionReactivationEvent.WaitOne()
            End If

            '' Recreate the session
            System.Diagnostics.Trace.TraceInformation("Creating new session: " + _serverName)

            Try
                ' A failed rebuild is only logged. The gate is still set below, so blocked callers
                ' proceed against whatever `_ps` then holds.
                RecreateSession()
                System.Diagnostics.Trace.TraceInformation("New session created: " + _serverName)
            Catch ex As Exception
                System.Diagnostics.Trace.TraceError("Error creating new session on " + _serverName + ": " + ex.Message)
            End Try
            ' Restores the full countdown so the next cycle starts fresh.
            _idleTimeLeftSeconds = _idleTimeoutSeconds

            '' Set the event so commands can proceed
            System.Diagnostics.Trace.TraceInformation("Releasing blocked command threads, if any: " + _serverName)
            _sessionRestartEvent.Set()
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds everything under `_readyCheckLocker`: a new PowerShell instance and runspace,
    ''' `$sessOpts` re-created, `New-PSSession` called with exactly the parameters saved by the
    ''' connect method (including the `SessionOption` object captured then), the same command list
    ''' imported, and the connection details logged.
    ''' </summary>
    Private Sub RecreateSession()
        Try
            SyncLock _readyCheckLocker
                _ps = Global.System.Management.Automation.PowerShell.Create
                _ps.AddScript("set-executionpolicy unrestricted -force -scope process")
                _ps.Invoke()
                _ps.Commands.Clear()
                _ps.Streams.ClearStreams()

                _runspace = RunspaceFactory.CreateRunspace(New ProxyHost(_creds))
                _runspace.Open()
                _ps.Runspace = _runspace

                Dim cmdSize As String = ""

                If _maxCmdletResultSizeKB > 0 Then
                    ' Converts KB to bytes, with a leading space for the script text. For example,
                    ' 512 becomes " 524288".
                    cmdSize = " " & (_maxCmdletResultSizeKB * 1024)
                Else
                    cmdSize = " " & Integer.MaxValue
                End If

                Dim objSize As String = ""
                If _maximumReceivedObjectSizeKB > 0 Then
                    objSize = " " & (_maximumReceivedObjectSizeKB * 1024)
                Else
                    objSize = " " & Integer.MaxValue
                End If

                ' With the defaults, this produces `-IdleTimeout 43200000
                ' -MaximumReceivedDataSizePerCommand  2147483647`, and the same value for object
                ' size. The doubled space is harmless to the parser.
                _ps.AddScript("$sessOpts = New-PSSessionOption -IdleTimeout " & (_idleTimeoutSeconds * 1000) & " -MaximumReceivedDataSizePerCommand " & cmdSize & " -MaximumReceivedObjectSize " & objSize & "")

                Dim res = _ps.Invoke

                'Status handling
                If (_ps.Streams.Warning.Count) <> 0 Then
                    For Each e As WarningRecord In _ps.Streams.Warning
                        System.Diagnostics.Trace.TraceWarning(e.Message)
                    Next
                End If

                'Status handling
                If (_ps.Streams.Error.Count) <> 0 Then
                    ' Only the first error is thrown.
                    Throw _ps.Streams.Error(0).Exception
                End If

                _ps.Commands.Clear()
                _ps.Streams.ClearStreams()
                _ps.AddCommand("New-PSSession")
                ' Replays every saved parameter, including switches stored with no value.
                For Each pr In _sessionParameters
                    _ps.AddParameter(pr.Key, pr.Value)
                Next

                res = _ps.Invoke

                If (_ps.Streams.Warning.Count <> 0) Then
                    For Each e As WarningRecord In _ps.Streams.Warning
                        System.Diagnostics.Trace.TraceWarning(e.Message)
                    Next
                End If

                For Each e As ErrorRecord In _ps.Streams.Error
                    Console.WriteLine(e.ToString())
                    Throw e.Exception
                Next

                ' The first output is taken as the session; an empty result throws on the index.
                _sess = res(0).ImmediateBaseObject

                _ps.Commands.Clear()
                _ps.Streams.ClearStreams()

                _ps.AddCommand("Import-PSSession")
                _ps.AddParameter("AllowClobber")
                If _sessionCmdletsImported.Count <> 0 Then
                    ' Limits the import to the names given at connect time.
                    _ps.AddParameter("CommandName", _sessionCmdletsImported.ToArray())
                End If
                _ps.AddParameter("Session", _sess)

                Dim mSess = _ps.Invoke()

                If (_ps.Streams.Warning.Count <> 0) Then
                    For Each e As WarningRecord In _ps.Streams.Warning
                        System.Diagnostics.Trace.TraceWarning(e.Message)
                    Next
                End If

                If _ps.Streams.Error.Count > 0 Then
                    Throw _ps.Streams.Error(0).Exception
                End If

                _ps.Commands.Clear()
                _ps.Streams.ClearStreams()

                'Display Connection Info
                _ps.Runspace.SessionStateProxy.SetVariable("sess", _sess)
                ' `$sess` is set only so the script can read the connection info, formatted as a
                ' list and rendered at width 1024; it is cleared afterwards.
                _ps.AddScript("$sess.Runspace.ConnectionInfo|fl|out-string -width 1024")
                System.Diagnostics.Trace.TraceInformation("Powershell Runspace Details: " & _ps.Invoke()(0).ImmediateBaseObject)

                _ps.Runspace.SessionStateProxy.SetVariable("sess", Nothing)


                ' Assigns the property's own value, so the name recorded at connect time is kept.
                Me._serverName = Me.ServerName
                ' Set last, so any earlier failure leaves the instance not ready.
                _ready = True
            End SyncLock
        Catch e As Exception
            ' Logs the full exception and rethrows it with the original stack.
            Console.WriteLine("Error @ ConnectRemote: " & e.ToString())
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Connects over HTTPS to `serverName` under "/PowerShell-LiveID/" with Basic authentication
    ''' and redirection allowed. It saves the `New-PSSession` parameters and import list for
    ''' rebuilds, then imports the commands and logs the connection.
    ''' </summary>
    Public Sub ConnectOffice365Powershell(ByVal serverName As String, ParamArray CmdletsToImport As String())
        Try
            ' Checks `_ready` without taking `_readyCheckLocker`, unlike
            ' `ConnectExchangePowershell`.
            If _ready Then Throw New Management.Automation.InvalidPowerShellStateException("There is already an active session associated with this instance of this class.")

            Dim cmdSize As String = ""

            If _maxCmdletResultSizeKB > 0 Then
                cmdSize = " " & (_maxCmdletResultSizeKB * 1024)
            Else
                cmdSize = " " & Integer.MaxValue
            End If

            Dim objSize As String = ""
            If _maximumReceivedObjectSizeKB > 0 Then
                objSize = " " & (_maximumReceivedObjectSizeKB * 1024)
            Else
                objSize = " " & Integer.MaxValue
            End If


            _ps.AddScript("$sessOpts = New-PSSessionOption -IdleTimeout " & (_idleTimeoutSeconds * 1000) & " -MaximumReceivedDataSizePerCommand " & cmdSize & " -MaximumReceivedObjectSize " & objSize & "")

            ' The countdown is filled before the monitor starts, so its first check sees the full
            ' timeout.
            _idleTimeLeftSeconds = _idleTimeoutSeconds
            ' Keeps to one monitor per instance; a thread still alive from an earlier connect is
            ' reused. Here it starts before the options script runs, so a failed connect still
            ' leaves it running until its countdown ends and it sees `Ready` false.
            If _thIdleChecker Is Nothing OrElse Not _thIdleChecker.IsAlive Then
                _thIdleChecker = New System.Threading.Thread(AddressOf IdleExpireRecreate)
                _thIdleChecker.IsBackground = True
                _thIdleChecker.Name = "Session Idle Monitor"
                _thIdleChecker.Start()
            End If
            Dim res1 = _ps.Invoke()
            If (_ps.Streams.Error.Count <> 0) Then
                Throw _ps.Streams.Error(0).Exception
            End If

            _ps.Commands.Clear()
            _ps.Streams.ClearStreams()
            _ps.AddCommand("New-PSSession")
            _ps.AddParameter("ConfigurationName", "Microsoft.Exchange")
            _ps.AddParameter("ConnectionUri", "https://" & serverName & "/PowerShell-LiveID/")
            _ps.AddParameter("Credential", _creds)
            _ps.AddParameter("Authentication", "Basic")
            ' Passes the options object created by the preceding script in this runspace.
            _ps.AddParameter("SessionOption", _ps.Runspace.SessionStateProxy.GetVariable("sessOpts"))
            _ps.AddParameter("AllowRedirection")

            _sessionType = SessionTypes.Office365

            _sessionParameters.Clear()
            ' Copies the parameters of the single pending command before `Invoke`, so
            ' `RecreateSession` can issue the same `New-PSSession`.
            For Each pm In _ps.Commands.Commands(0).Parameters
                _sessionParameters.Item(pm.Name) = pm.Value
            Next

            '' Create the new session
            _sessionCmdletsImported.Clear()
            If Not (CmdletsToImport Is Nothing) AndAlso (CmdletsToImport.Length <> 0) Then
                _sessionCmdletsImported.AddRange(CmdletsToImport)
            End If

            Dim res = _ps.Invoke()
            If (_ps.Streams.Warning.Count <> 0) Then
                For Each e As WarningRecord In _ps.Streams.Warning
                    System.Diagnostics.Trace.TraceWarning(e.Message)
                Next
            End If

            ' The first error is thrown immediately.
            For Each e As ErrorRecord In _ps.Streams.Error
                Console.WriteLine(e.ToString())
                Throw e.Exception
            Next

            If _ps.Streams.Error.Count = 0 Then
                _sess = res(0).ImmediateBaseObject
            Else
                Throw _ps.Streams.Error(0).Exception
            End If

            _ps.Commands.Clear()
            _ps.Streams.ClearStreams()

            _ps.AddCommand("Import-PSSession")
            _ps.AddParameter("AllowClobber")
            ' The same names kept in `_sessionCmdletsImported` limit this import.
            If Not (CmdletsToImport Is Nothing) AndAlso (CmdletsToImport.Length <> 0) Then
                _ps.AddParameter("CommandName", CmdletsToImport)
            End If
            _ps.AddParameter("Session", _sess)
            Dim mSess = _ps.Invoke

            If (_ps.Streams.Warning.Count <> 0) Then
                For Each e As WarningRecord In _ps.Streams.Warning
                    System.Diagnostics.Trace.TraceWarning(e.Message)
                Next
            End If

            If _ps.Streams.Error.Count > 0 Then
                Throw _ps.Streams.Error(0).Exception
            End If

            _ps.Commands.Clear()
            _ps.Streams.ClearStreams()

            'Display Connection Info
            _ps.Runspace.SessionStateProxy.SetVariable("sess", _sess)
            _ps.AddScript("$sess.Runspace.ConnectionInfo|fl|out-string -width 1024")
            System.Diagnostics.Trace.TraceInformation("Powershell Runspace Details: " & _ps.Invoke()(0).ImmediateBaseObject)

            _ps.Runspace.SessionStateProxy.SetVariable("sess", Nothing)

            ' Recorded only after every step succeeds.
            _serverName = serverName
            _ready = True
        Catch e As Exception
            Console.WriteLine("Error @ ConnectRemote: " & e.ToString())
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as `ConnectOffice365Powershell`, with three differences: the scheme follows
    ''' `UseSSL`, the path is "/PowerShell/?serializationLevel=Full", and the authentication
    ''' mechanism comes from the caller. It checks `Ready` under the lock before anything runs, and
    ''' starts the monitor only after the options script succeeds.
    ''' </summary>
    Public Sub ConnectExchangePowershell(ByVal serverName As String, ByVal UseSSL As Boolean, ByVal authType As AuthenticationMechanism, ParamArray CmdletsToImport As String())
        If Ready Then Throw New Management.Automation.InvalidPowerShellStateException("There is already an active session associated with this instance of this class.")

        Try
            Dim cmdSize As String = ""

            If _maxCmdletResultSizeKB > 0 Then
                cmdSize = " " & (_maxCmdletResultSizeKB * 1024)
            Else
                cmdSize = " " & Integer.MaxValue
            End If

            Dim objSize As String = ""
            If _maximumReceivedObjectSizeKB > 0 Then
                objSize = " " & (_maximumReceivedObjectSizeKB * 1024)
            Else
                objSize = " " & Integer.MaxValue
            End If


            _ps.AddScript("$sessOpts = New-PSSessionOption -IdleTimeout " & (_idleTimeoutSeconds * 1000) & " -MaximumReceivedDataSizePerCommand " & cmdSize & " -MaximumReceivedObjectSize " & objSize & "")
            Dim res1 = _ps.Invoke()
            If (_ps.Streams.Error.Count <> 0) Then
                Throw _ps.Streams.Error(0).Exception
            End If

            _idleTimeLeftSeconds = _idleTimeoutSeconds
            If _thIdleChecker Is Nothing OrElse Not _thIdleChecker.IsAlive Then
                _thIdleChecker = New System.Threading.Thread(AddressOf IdleExpireRecreate)
                _thIdleChecker.IsBackground = True
                _thIdleChecker.Name = "Session Idle Monitor"
                _thIdleChecker.Start()
            End If

            _ps.Commands.Clear()
            _ps.AddCommand("New-PSSession")
            _ps.AddParameter("ConfigurationName", "Microsoft.Exchange")
            _ps.AddParameter("ConnectionUri", "http" & If(UseSSL, "s", "") & "://" & serverName & "/PowerShell/?serializationLevel=Full")
            _ps.AddParameter("Credential", _creds)
            ' Passes the enum member name, such as "Kerberos", which the cmdlet binds by name.
            _ps.AddParameter("Authentication", authType.ToString())
            _ps.AddParameter("SessionOption", _ps.Runspace.SessionStateProxy.GetVariable("sessOpts"))

            _sessionType = SessionTypes.ExchangeOnPrem

            '' Load the PSSession parameters into the dictonary
            _sessionParameters.Clear()
            ' Saves the pending `New-PSSession` parameters for replay by `RecreateSession`.
            For Each pm In _ps.Commands.Commands(0).Parameters
                _sessionParameters.Item(pm.Name) = pm.Value
            Next

            '' Create the new session
            _sessionCmdletsImported.Clear()
            If Not (CmdletsToImport Is Nothing) AndAlso (CmdletsToImport.Length <> 0) Then
                _sessionCmdletsImported.AddRange(CmdletsToImport)
            End If

            Dim res = _ps.Invoke()
            If (_ps.Streams.Warning.Count <> 0) Then
                For Each e As WarningRecord In _ps.Streams.Warning
                    System.Diagnostics.Trace.TraceWarning(e.Message)

                Next
            End If

            ' The first error is thrown immediately.
            For Each e As ErrorRecord In _ps.Streams.Error
                Console.WriteLine(e.ToString())
                Throw e.Exception
            Next


            If _ps.Streams.Error.Count = 0 Then
                _sess = res(0).ImmediateBaseObject
            Else
                Throw _ps.Streams.Error(0).Exception
            End If

            _ps.Commands.Clear()
            _ps.Streams.ClearStreams()

            _ps.AddCommand("Import-PSSession")
            _ps.AddParameter("AllowClobber")
            If Not (CmdletsToImport Is Nothing) AndAlso (CmdletsToImport.Length <> 0) Then
                _ps.AddParameter("CommandName", CmdletsToImport)

            End If
            _ps.AddParameter("Session", _sess)

            Dim mSess = _ps.Invoke()
            If (_ps.Streams.Warning.Count <> 0) Then
                For Each e As WarningRecord In _ps.Streams.Warning
                    System.Diagnostics.Trace.TraceWarning(e.Message)

                Next
            End If

            If _ps.Streams.Error.Count > 0 Then
                Throw _ps.Streams.Error(0).Exception
            End If

            _ps.Commands.Clear()
            _ps.Streams.ClearStreams()

            'Display Connection Info
            _ps.Runspace.SessionStateProxy.SetVariable("sess", _sess)
            _ps.AddScript("$sess.Runspace.ConnectionInfo|fl|out-string -width 1024")
            System.Diagnostics.Trace.TraceInformation("Powershell Runspace Details: " & _ps.Invoke()(0).ImmediateBaseObject)

            _ps.Runspace.SessionStateProxy.SetVariable("sess", Nothing)

            ' Set only after every step succeeds.
            _serverName = serverName
            _ready = True
        Catch e As Exception
            Console.WriteLine("Error @ ConnectRemote: " & e.ToString())
            Throw
        End Try
    End Sub


#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Closes the session only on explicit disposal. If `CloseSession` throws, the flag below
        ' is not reached, so a later `Dispose` tries again.
        If Not Me.disposedValue Then
            If disposing Then
                Me.CloseSession()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Nothing is left for a finalizer to do after an explicit `Dispose`.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
