Imports Ellerix.CommonClasses
Imports Ellerix.Proxies.ЛИСЭНСЬ
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Collections.ObjectModel

Namespace Powershell
Module modMain

#Region "Mutex and Inbound MailSlot Constants"
    ''' <summary>
    ''' Named mutex handle held in a module field so that it stays open for the whole life of the
    ''' process; while it is held, a second proxy started with the same MutexName finds createdNew
    ''' False in InitializeSingleInstance.
    ''' </summary>
    Private _mx As Mutex

    ''' <summary>
    ''' Name of the central inbound mailslot that SetupInboundMailslot opens, and into which callers
    ''' write their serialized Method objects. A caller and a proxy must agree on this exact text or
    ''' no method ever arrives.
    ''' </summary>
    Public Const PowershellProxySlotName As String = "Powershell.Proxy.SlotIn.v1.0.0.0"
    ''' <summary>
    ''' Machine-wide mutex name checked by InitializeSingleInstance; a process that finds it already
    ''' owned either waits (/waitclose) or exits at once.
    ''' </summary>
    Public Const MutexName As String = "Powershell-Proxy-Mutex-v1.0.0.0"
#End Region

#Region "Trace/Log service variables"
    ''' <summary>
    ''' Directory of the current log file; compared case-insensitively by DoSetProxyConfig to reject
    ''' a LogPath that would not change anything.
    ''' </summary>
    Private _logsPath As String
    ''' <summary>
    ''' Listener currently attached to Trace; DoSetProxyConfig swaps it for a listener on the new
    ''' file and closes this one.
    ''' </summary>
    Private _traceLog As Diagnostics.XmlWriterTraceListener
    ''' <summary>
    ''' Full path of the active .svclog file, opened by the tray's View Logs action and moved by
    ''' DoSetProxyConfig.
    ''' </summary>
    Private _logFile As String
#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Set only by ShutdownProxy. Once True, MonitorCallers and CheckCallers stop, queue processors
    ''' return on errors, and the exception handlers stop logging.
    ''' </summary>
    Private _shuttingDown As Boolean
    ''' <summary>
    ''' Central reader for the inbound slot; its DataArrived event is handled by _in_DataArrived,
    ''' which turns each message into a Method and queues it.
    ''' </summary>
    Private WithEvents _in As MailSlotReader
    ''' <summary>
    ''' Reply writer per connected caller, keyed by CallerID. DoMethod drops every method except
    ''' ClientConnect whose CallerID has no entry here, so this map decides who is connected.
    ''' </summary>
    Private _outs As New Dictionary(Of Guid, MailSlotWriter)
    Private WithEvents _trayIcon As TrayAppContext
    ''' <summary>
    ''' Declared as Object and starts as Nothing, which CBool reads as False, so cmdlet and script
    ''' logging is off until the tray toggles it.
    ''' </summary>
    Private _cmdletLoggingEnabled As Object
    ''' <summary>
    ''' Written by ClientConnect with the set sent by the newest connecting caller, replacing
    ''' whatever an earlier caller sent.
    ''' </summary>
    Private _acceptedAssemblies As HashSet(Of String)
    ''' <summary>
    ''' Lock that main holds for its whole life; its Monitor.Wait releases it so ShutdownProxy can
    ''' take it and pulse main awake.
    ''' </summary>
    Private ReadOnly _exitLocker As New Object
    ''' <summary>
    ''' Set by main once it has been woken for shutdown; queue processors return when they see it.
    ''' </summary>
    Private _exiting As Boolean = False
    ''' <summary>
    ''' Signalled by StartTrayIcon once _trayIcon exists; main waits on it before opening the
    ''' inbound mailslot because every arriving and finishing method touches _trayIcon.
    ''' </summary>
    Private _trayIconEvent As ManualResetEvent
    ''' <summary>
    ''' One queue per processor thread. Each queue object is also the lock and Monitor signal that
    ''' AddMethodToQueue and its processor share.
    ''' </summary>
    Private _methodQueues As New List(Of Queue(Of Method))
    ''' <summary>
    ''' Processor threads, polled by main during shutdown so the process exits only after none is
    ''' still running.
    ''' </summary>
    Private _queueProcessors As New List(Of Threading.Thread)

    ''' <summary>
    ''' Exchange sessions per caller, keyed CallerID then username (case-insensitive). One session
    ''' object can appear under several callers when ConnectExchangePowershell shares it.
    ''' </summary>
    Private _exchPS As New Dictionary(Of Guid, Dictionary(Of String, ExchangePowershellProxy))
    ''' <summary>
    ''' Exchange sessions keyed by SessionID; this is the lookup used to run scripts, cmdlets and
    ''' variable calls and to disconnect.
    ''' </summary>
    Private _expsSessions As New Dictionary(Of Guid, ExchangePowershellProxy)

    ''' <summary>
    ''' MSOL clients per caller, keyed CallerID then username; like _exchPS, a shared client appears
    ''' under each caller that holds it.
    ''' </summary>
    Private _msolPS As New Dictionary(Of Guid, Dictionary(Of String, MSOLProxyClient))
    ''' <summary>
    ''' MSOL clients keyed by SessionID. A client is added only after its MSOL login succeeds and is
    ''' removed when its process exits or by a username-wide DisconnectMSOnline.
    ''' </summary>
    Private _msolpsSessions As New Dictionary(Of Guid, MSOLProxyClient)

    ''' <summary>
    ''' Callers that have run ClientDisconnect. DoMethod ignores any method whose CallerID is in
    ''' this set, and no reply is written to such a caller.
    ''' </summary>
    Private _disconnectedCallers As New HashSet(Of Guid)

    ''' <summary>
    ''' Process ID each caller reported at ClientConnect; CheckCallers and the tray shutdown handler
    ''' test whether those processes still run.
    ''' </summary>
    Private _callerPIDs As New Dictionary(Of Guid, Integer)

    ''' <summary>
    ''' Switched by SetProxyConfig's LogLevel; when True, each arriving method and each reply state
    ''' are traced as well.
    ''' </summary>
    Private _traceLevelDebug As Boolean = False

    Private ReadOnly _trayIconStartupLocker As New Object
    ''' <summary>
    ''' Serializes the session check, connect and disconnect cases of DoMethod across queue threads,
    ''' so two queues cannot both decide a user has no session and create two.
    ''' </summary>
    Private ReadOnly _sessionLocker As New Object

#End Region

#Region "Proxy Startup"

    ''' <summary>
    ''' Startup runs in a fixed order: rotate the old log, attach tracing, hook the crash handlers,
    ''' claim the single-instance mutex, start the tray thread, create the method queues, wait for
    ''' the tray, open the inbound mailslot and start the caller monitor. Main then sleeps on
    ''' _exitLocker until ShutdownProxy pulses it, waits for the running queue processors and ends
    ''' the process.
    ''' </summary>
    <STAThread()>
    Sub main()
        ' The log lives beside the executable, so the directory must be writable by the account
        ' running the proxy.
        _logsPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
        _logFile = _logsPath & "\ProxyLog.svclog"

        Dim ex As Exception

        ' An existing log is renamed with its last-write time in sortable "s" format, colons
        ' changed to dots because they are not allowed in file names; Path.ChangeExtension turns
        ' ProxyLog.svclog into ProxyLog.<stamp>.svclog. A failed rename is ignored and startup
        ' goes on.
        If System.IO.File.Exists(_logFile) Then
            Try
                System.IO.File.Move(_logFile, Path.ChangeExtension(_logFile, System.IO.File.GetLastWriteTime(_logFile).ToString("s").Replace(":", ".") & ".svclog"))
            Catch ex
            End Try
        End If

        ' Every listener call runs under one global lock, because many threads trace at once:
        ' queue processors, the mailslot reader, the caller checker and the tray.
        Trace.UseGlobalLock = True
        _traceLog = New XmlWriterTraceListener(_logFile, "PowershellProxy")
        ' Each entry records its time and the logical-operation stack, so startup entries carry
        ' the "Proxy Startup" operation name.
        _traceLog.TraceOutputOptions = TraceOptions.DateTime Or TraceOptions.LogicalOperationStack

        ' Each entry is flushed at once; the process ends through Environment.Exit in several
        ' places, and unflushed entries would be lost.
        Trace.AutoFlush = True

        ' Set an activity ID for the proxy startup
        Trace.CorrelationManager.ActivityId = New Guid(Val("&H" & Date.Now.Year.ToString), CShort(Date.Now.Month), CShort(Date.Now.Day), BitConverter.GetBytes(Val("&H" & Date.Now.Hour) << 8 Or Val("&H" & Date.Now.Minute) << 16 Or Val("&H" & Date.Now.Second) << 24))
        ' Marks every entry until StopLogicalOperation, after the mailslot and caller monitor are
        ' running, as part of startup.
        Trace.CorrelationManager.StartLogicalOperation("Proxy Startup")

        ' The listener is attached only after the activity ID and operation are set, so the first
        ' entry already carries them.
        Trace.Listeners.Add(_traceLog)
        Trace.TraceInformation("Powershell proxy starts")

        ' Any exception that escapes a thread is logged and ends the process with exit code &H63
        ' (99); WinForms thread exceptions are only logged.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
        AddHandler Application.ThreadException, AddressOf Application_ThreadException

        ' The lock is taken before the mutex check and held until Monitor.Wait below, so a
        ' ShutdownProxy that arrives during startup must wait for startup to finish before it can
        ' pulse.
        SyncLock _exitLocker
            ' InitializeSingleInstance either ends the process itself or returns True; the Return
            ' here is reached only if it returns False.
            If Not InitializeSingleInstance() Then
                Return
            End If

            ' Manual-reset and unsignalled, so WaitOne below blocks until StartTrayIcon has built
            ' the tray context and then never blocks again.
            _trayIconEvent = New ManualResetEvent(False)
            ' The tray is always started: the wait below and every method call use it, so a
            ' proxy without it would never open its mailslot.
            Dim trayThread As New Threading.Thread(AddressOf StartTrayIcon)
            ' A background thread, so the tray's message loop cannot keep the process alive once
            ' main calls Environment.Exit.
            trayThread.IsBackground = True
            trayThread.Name = "TrayIconMessagePump"
            trayThread.Start()
            trayThread = Nothing
            Threading.Thread.Sleep(100)       ' Wait for the thread to start.  If it crashes, the main app will terminate too, if set to do so.

            ' The queues must exist before the mailslot opens, because AddMethodToQueue picks the
            ' shortest queue from _methodQueues and would find none.
            If Not SetupMethodQueues() Then
                Return
            End If

            ' Blocks until _trayIcon has been assigned, because _in_DataArrived and DoMethod call
            ' its icon methods for every message.
            _trayIconEvent.WaitOne()

            ' The inbound slot is opened last among the pieces that methods need, so nothing can
            ' arrive before queues and tray are ready.
            If Not SetupInboundMailslot() Then
                Return
            End If

            ' Background thread that runs CheckCallers every ten seconds to release callers whose
            ' process has gone.
            Dim callerChecker As New Threading.Thread(AddressOf MonitorCallers)
            callerChecker.IsBackground = True
            callerChecker.Name = "CallerChecker"
            callerChecker.Start()
            callerChecker = Nothing

            Dim ex1 As Exception
            Try
                ' Copies the PowerShell SDK assembly that this process loaded into the application
                ' directory when no copy is there yet. The path is built by plain concatenation,
                ' so it relies on ApplicationBase ending in a separator. Any failure is ignored.
                Dim powershellSdkLocation As String = GetType(System.Management.Automation.PSObject).Assembly.Location

                If Not File.Exists(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & Path.GetFileName(powershellSdkLocation)) Then
                    File.Copy(powershellSdkLocation, AppDomain.CurrentDomain.SetupInformation.ApplicationBase & Path.GetFileName(powershellSdkLocation))
                End If
            Catch ex1
            End Try

            Trace.CorrelationManager.StopLogicalOperation()

            ' Releases _exitLocker and sleeps until ShutdownProxy pulses it; main resumes only
            ' after ShutdownProxy has left its own SyncLock on the same object.
            System.Threading.Monitor.Wait(_exitLocker)
            ' Set while main still holds the lock; ShutdownProxy sleeps briefly after pulsing so
            ' this is normally set before the queues receive their Nothing entries.
            _exiting = True

            ' Threads blocked in Monitor.Wait report WaitSleepJoin rather than Running, so only
            ' processors still executing a method delay the exit.
            Do While _queueProcessors.Any(Function(__) __.ThreadState = Threading.ThreadState.Running)
                System.Threading.Thread.Sleep(100)
            Loop

            ' Ends the process with code 0, taking the background tray, checker and processor
            ' threads with it.
            Environment.Exit(0)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs one check at once and then every ten seconds; the flag is read only between checks, so
    ''' shutdown can take up to ten seconds to stop this loop.
    ''' </summary>
    Private Sub MonitorCallers()
        Do Until _shuttingDown
            CheckCallers()
            System.Threading.Thread.Sleep(10000)
        Loop
    End Sub

    ''' <summary>
    ''' Reads an optional /methodqueues=n switch (one or two digits, case-insensitive; default 2)
    ''' and starts one processor thread per queue. For "/methodqueues=4", four queues and threads
    ''' are made; "/methodqueues=123" matches only "12". A value of 0 creates none. Any exception is
    ''' logged and makes startup stop.
    ''' </summary>
    Private Function SetupMethodQueues() As Boolean
        Try
            Dim maxthreads As Integer = 2

            If Text.RegularExpressions.Regex.IsMatch(Microsoft.VisualBasic.Command(), "/methodqueues=[0-9]{1,2}", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                maxthreads = Integer.Parse(Text.RegularExpressions.Regex.Match(Microsoft.VisualBasic.Command(), "/methodqueues=([0-9]{1,2})", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value)
            End If

            For i As Integer = 1 To maxthreads
                Dim queue As New Queue(Of Method)
                _methodQueues.Add(queue)

                ' The lambda captures the queue declared inside this iteration, so each thread
                ' gets its own queue and not the last one made.
                Dim processor As New Threading.Thread(Sub() MethodQueueProcessor(queue))
                processor.Name = "Method Queue Processor #" & i
                processor.IsBackground = True
                processor.Start()

                _queueProcessors.Add(processor)
            Next
        Catch ex As Exception
            Trace.TraceError(ex.ToString())
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Opens the central inbound slot and starts reading. A failure is traced and also appended to
    ''' UnhandledExceptions.txt beside the executable, with one namespace name in the stack trace
    ''' replaced case-insensitively; main then returns without serving any caller.
    ''' </summary>
    Private Function SetupInboundMailslot() As Boolean
        Try
            ' Create the central inbound mailslot which callers can send method calls into
            _in = New MailSlotReader(New SlotName(PowershellProxySlotName))
            _in.Start()
            Trace.TraceInformation("Inbound mailslot created and listening")
        Catch ex As Exception
            Trace.TraceError(ex.ToString())
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: .SetupInboundMailslot" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "Single Instance/Waiter, Tray Icon Startup"

    ''' <summary>
    ''' Requests initial ownership of the named mutex; createdNew is True only for the process that
    ''' created it. A second instance exits with &amp;H64 (100) unless /waitclose is given; then it
    ''' polls in 2-second waits until it owns the mutex, the mutex is abandoned, or the timer
    ''' reaches the timeout (default 30, or /waittimeout= with up to three digits), ending with
    ''' &amp;H65 (101).
    ''' </summary>
    Private Function InitializeSingleInstance() As Boolean
        Dim createdNew As Boolean = False
        _mx = New Mutex(True, MutexName, createdNew)

        If Not createdNew Then
            Trace.TraceWarning("Another instance of the proxy exists...")

            ' /waitclose is matched case-sensitively, unlike the two regex switches, which ignore
            ' case.
            If Microsoft.VisualBasic.Command().IndexOf("/waitclose") <> -1 Then
                Dim timer As Integer
                Dim timeout As Integer = 30
                timer = 0

                If Text.RegularExpressions.Regex.IsMatch(Microsoft.VisualBasic.Command(), "/waittimeout=[0-9]{1,3}", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    timeout = Integer.Parse(Text.RegularExpressions.Regex.Match(Microsoft.VisualBasic.Command(), "/waittimeout=(?<timeout>[0-9]{1,3})", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups("timeout").Value)
                End If

                ' With a timeout of 30, waits fail at timer values 0, 2, ..., 30 before the check
                ' fires, so the process gives up after sixteen waits, about 32 seconds.
                Do

                    Try
                        If _mx.WaitOne(2000) Then
                            ' We own the mutex, abandoned or signaled, either way, exit this loop
                            Exit Do
                        Else
                            If timer >= timeout Then
                                Trace.TraceError("Previous instance of proxy did not shutdown.  Current instance will now exit.")
                                Environment.Exit(&H65)
                                Return False
                            End If

                            timer = timer + 2
                        End If

                    Catch e As AbandonedMutexException
                        ' An AbandonedMutexException means the earlier owner ended without
                        ' releasing the mutex; ownership still passes to this thread, so startup
                        ' continues.
                        Exit Do
                    Catch ex As Exception
                        ' Any other wait failure is logged and treated as if the mutex had been
                        ' obtained.
                        Trace.TraceError(ex.ToString())
                        ' Ignore any other exception, this probably means that the other process holding the mutex did not exit gracefully
                        Exit Do
                    End Try
                Loop
            Else
                ' Just exit, immediately
                Environment.Exit(&H64)
                Return False
            End If
        End If

        Trace.TraceInformation("Single instance check succeeded")
        Return True
    End Function

    ''' <summary>
    ''' Runs on the TrayIconMessagePump thread. ShutdownRequested is wired by AddHandler because its
    ''' handler has no Handles clause; the other tray events attach through WithEvents when the
    ''' field is assigned.
    ''' </summary>
    Private Sub StartTrayIcon()
        _trayIcon = New TrayAppContext()
        AddHandler _trayIcon.ShutdownRequested, AddressOf _trayIcon_ShutdownRequested

        ' Signalled before Application.Run, because Run pumps messages on this thread and does not
        ' return while the tray is alive.
        _trayIconEvent.Set()

        Application.Run(_trayIcon)
    End Sub

#End Region

#Region "Mailslot Methods"

    ''' <summary>
    ''' Runs for every message on the central slot. The icon turns green here and DoMethod turns it
    ''' gray when a method finishes. If reading or queuing fails, the error is written to the trace
    ''' and to UnhandledExceptions.txt, and the caller gets no reply.
    ''' </summary>
    Private Sub _in_DataArrived(ByVal Data() As Byte) Handles _in.DataArrived
        Try
            _trayIcon.SetIconGreen()

            ' Thaw the data into a Powershell Proxy Method call.
            Dim method As Method = CType(FZ.Thaw(Data), Method)

            ' Add the method to the appropriate method call queue for processing
            AddMethodToQueue(method)
            If _traceLevelDebug Then Trace.TraceInformation("New method arrived: " & method.MethodType.ToString & "; MethodID: " & method.MethodID.ToString())
        Catch ex As Exception
            Trace.TraceError(ex.ToString)
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: ._in_DataArrived" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
        End Try
    End Sub

    ''' <summary>
    ''' Methods flagged ImmediateExecution run at once on the reader's thread, ahead of anything
    ''' queued. Others go to the queue that currently holds the fewest methods: with counts 3, 0, 1
    ''' the fold keeps the second queue, and a tie keeps the earlier queue because the test is
    ''' strict.
    ''' </summary>
    Private Sub AddMethodToQueue(ByVal m As Method)
        If m.ImmediateExecution Then
            DoMethod(m)
        Else
            ' Here, a method is being added to the queue that has the smallest
            ' current number of methods.  This split architecture should allow
            ' for more than one method type to be processed in parallel.  If the
            ' number of method types executing simultaneously is too high or too
            ' low, you can change the setting (command-line only) for number of
            ' method queues by using the following switch to the main proxy executable:
            ' /methodqueues=n     -- where n is a numeric value, greater than 0 and less
            '                        than 99.
            Dim equeue As Queue(Of Method) = _methodQueues.Aggregate(Function(_1, _2) If(_2.Count < _1.Count, _2, _1))

            ' Enqueue and Pulse happen under the queue's own lock, the same lock the processor
            ' holds while it rechecks Count and waits, so a pulse cannot be lost between the check
            ' and the wait.
            SyncLock equeue
                equeue.Enqueue(m)

                Threading.Monitor.Pulse(equeue)
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Each processor drains its own queue, then sleeps on the queue until AddMethodToQueue or
    ''' ShutdownProxy pulses it. Methods run one at a time per queue, so calls that land in the same
    ''' queue keep their arrival order. A Nothing entry runs as a no-op in DoMethod and only serves
    ''' to wake the thread.
    ''' </summary>
    Private Sub MethodQueueProcessor(ByVal queue As Queue(Of Method))
        Dim method As Method

        ' Short pause at thread start before the first Count check.
        System.Threading.Thread.Sleep(100)

        Do Until _exiting
            Do While queue.Count <> 0
                Try
                    SyncLock queue
                        method = queue.Dequeue()
                    End SyncLock

                    DoMethod(method)
                Catch ex As Exception
                    ' Exceptions that surface during shutdown end the thread without logging; at
                    ' other times they are logged and draining continues.
                    If _shuttingDown Then
                        Return
                    End If

                    Trace.TraceError(ex.ToString)
                End Try
            Loop

            ' _exiting is set by main after ShutdownProxy wakes it; returning here lets main's
            ' wait on running processors finish.
            If _exiting Then
                Return
            End If

            If _shuttingDown Then Return

            ' A method queued since the count above was read has already been pulsed, so it is not
            ' waited for.
            SyncLock queue
                If queue.Count = 0 Then Threading.Monitor.Wait(queue)
            End SyncLock
        Loop
    End Sub

#End Region

#Region "Method Execution"

    ''' <summary>
    ''' Applies each recognised parameter in turn, and each one overwrites ret, so when both
    ''' LogLevel and LogPath are present the reply reports the later one. LogLevel accepts the
    ''' strings "debug" or "normal" (exact case), or a TraceLevel or Integer where only Verbose (4)
    ''' turns debug on; any other type sets normal, and any other string changes nothing. Unknown
    ''' keys are ignored; if none matches, ret stays Nothing and no reply is sent.
    ''' </summary>
    Public Sub DoSetProxyConfig(ByVal method As Method, ByRef ret As [Return])
        Dim newLogFile As String
        Dim newLogger As XmlWriterTraceListener
        Dim oldFile As String

        For Each mkvp As KeyValuePair(Of String, Object) In method.MethodParameters
            If mkvp.Key.Equals("LogLevel", StringComparison.OrdinalIgnoreCase) Then
                If TypeOf mkvp.Value Is String Then
                    If mkvp.Value.ToString.Equals("debug") Then
                        _traceLevelDebug = True
                        ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to DEBUG.")
                    ElseIf mkvp.Value.ToString.Equals("normal") Then
                        _traceLevelDebug = False
                        ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to NORMAL.")
                    End If
                ElseIf TypeOf mkvp.Value Is System.Diagnostics.TraceLevel OrElse TypeOf mkvp.Value Is Integer Then
                    Select Case CType(mkvp.Value, TraceLevel)
                        Case TraceLevel.Verbose
                            _traceLevelDebug = True
                            ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to DEBUG.")
                        Case Else
                            _traceLevelDebug = False
                            ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to NORMAL.")
                    End Select
                Else
                    _traceLevelDebug = False
                    ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to NORMAL.")
                End If
            ElseIf mkvp.Key.Equals("LogPath", StringComparison.OrdinalIgnoreCase) Then
                ' A LogPath that is not a String is ignored. A path equal to the current one,
                ' ignoring case, returns BadRequest and leaves logging unchanged.
                If TypeOf mkvp.Value Is String Then
                    If mkvp.Value.ToString.Equals(_logsPath, StringComparison.OrdinalIgnoreCase) Then
                        ret = New [Return](GetType(String), HttpStatusCode.BadRequest, method.MethodID, Guid.Empty, "The new log path is the same as the current path.  No changes were made.")
                    Else
                        ' A missing directory is created; if that fails, the exception is returned
                        ' with NotFound, and Continue For goes on to any remaining parameters.
                        If Not Directory.Exists(CStr(mkvp.Value)) Then
                            Try
                                Directory.CreateDirectory(CStr(mkvp.Value))
                            Catch ex As Exception
                                ret = New [Return](GetType(System.Exception), HttpStatusCode.NotFound, method.MethodID, Guid.Empty, CType(ex, CoreType))
                                Continue For
                            End Try
                        End If

                        newLogFile = mkvp.Value.ToString() & "\ProxyLog.svclog"

                        ' A log already present at the target is renamed with its timestamp, just
                        ' as at startup; RenameFile takes only the new file name, hence
                        ' GetFileName.
                        If System.IO.File.Exists(newLogFile) Then
                            Try
                                My.Computer.FileSystem.RenameFile(newLogFile, IO.Path.GetFileName(Path.ChangeExtension(newLogFile, System.IO.File.GetLastWriteTime(newLogFile).ToString("s").Replace(":", ".") & ".svclog")))
                            Catch ex As Exception
                                Trace.TraceWarning("Could not rename existing log file: " & ex.Message)

                                ' If the rename fails, the new log gets a numbered name instead:
                                ' with two files matching the pattern, ProxyLog.svclog becomes
                                ' ProxyLog.(3).svclog.
                                Dim numFiles As Integer = Directory.GetFiles(Path.GetDirectoryName(newLogFile), "*.ProxyLog.*svclog").Count

                                newLogFile = Path.ChangeExtension(newLogFile, "(" & numFiles + 1 & ").svclog")
                            End Try
                        End If

                        ' The current log's contents are carried to the new file; copied records
                        ' whether that worked, and only then is the old file deleted after the
                        ' switch.
                        Dim copied As Boolean = False
                        Try
                            System.IO.File.Copy(_logFile, newLogFile)
                            copied = True
                        Catch ex As Exception

                        End Try

                        _logsPath = System.IO.Path.GetDirectoryName(newLogFile)

                        oldFile = _logFile
                        _logFile = newLogFile

                        ' The new listener is added before the old one is removed, so trace calls
                        ' made between the two steps still reach a file.
                        newLogger = New XmlWriterTraceListener(newLogFile, "Ellerix Powershell Proxy")

                        Trace.Listeners.Add(newLogger)
                        Trace.Listeners.Remove(_traceLog)
                        ' The old listener is closed before the delete below, so that its file
                        ' handle is released first.
                        _traceLog.Close()
                        _traceLog.Dispose()
                        _traceLog = newLogger

                        Try
                            If copied Then System.IO.File.Delete(oldFile)
                        Catch ex As Exception
                            Trace.TraceWarning("Unable to remove old log file from previous location: " & ex.Message)
                        End Try

                        ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "Log path changed")
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Releases everything a caller holds, in an order that matters: each MSOL and Exchange session
    ''' is released through DoMethod while the caller is still in _outs and not yet in
    ''' _disconnectedCallers, because DoMethod ignores methods from callers that fail either test.
    ''' Only then is the reply writer closed and the caller marked disconnected. ToArray takes a
    ''' snapshot because those disconnects can change the maps.
    ''' </summary>
    Private Sub DoClientDisconnect(ByVal method As Method, ByRef ret As [Return])
        Trace.TraceInformation("Closing client sessions...")

        ' Delete MSOL and exchange sessions for this caller
        If _msolPS.ContainsKey(method.CallerID) Then
            For Each msolCreds As KeyValuePair(Of String, MSOLProxyClient) In _msolPS(method.CallerID).ToArray()
                ' An immediate DisconnectMSOnline without a "username" parameter releases one
                ' reference on the given session instead of closing the user's sessions.
                Dim closeMethod As New Method(Method.Methods.DisconnectMSOnline, method.CallerID, True)
                closeMethod.SessionID = msolCreds.Value.SessionID
                DoMethod(closeMethod)
            Next
        End If

        If _exchPS.ContainsKey(method.CallerID) Then
            For Each exchCreds As KeyValuePair(Of String, ExchangePowershellProxy) In _exchPS(method.CallerID).ToArray()
                Dim closeMethod As New Method(Method.Methods.DisconnectExchangePowershell, method.CallerID, True)
                closeMethod.SessionID = exchCreds.Value.SessionID
                DoMethod(closeMethod)
            Next
        End If

        ' Close the mailslot used for communicating with the caller.
        If _outs.ContainsKey(method.CallerID) Then
            ' The writer is closed and removed under the _outs lock, because ClientConnect adds
            ' entries under the same lock from other threads.
            SyncLock _outs
                CType(_outs(method.CallerID), MailSlotBase).CloseMailSlot()
                _outs.Remove(method.CallerID)
            End SyncLock
        End If

        ' From here on DoMethod drops every method from this caller, including any still waiting
        ' in a queue.
        SyncLock _disconnectedCallers
            _disconnectedCallers.Add(method.CallerID)
        End SyncLock

        ' A caller that has disconnected no longer holds the proxy open.
        SyncLock _callerPIDs
            _callerPIDs.Remove(method.CallerID)
        End SyncLock

        ' This reply is built but never written: DoMethod skips writing for callers in
        ' _disconnectedCallers, and CheckCallers only traces its text.
        ret = New [Return](GetType(String), HttpStatusCode.OK, method.MethodID, Guid.Empty, "Caller disconnect completed.")
    End Sub

    ''' <summary>
    ''' Central dispatcher for queued, immediate and internally built methods. It first drops
    ''' methods from unknown or disconnected callers, runs the matching case to fill ret, turns any
    ''' exception into an error Return, then writes ret to the caller's slot. A case that leaves ret
    ''' as Nothing sends no reply. The tray icon is set gray at the end.
    ''' </summary>
    Private Sub DoMethod(ByVal m As Method)
        If m Is Nothing Then
            Return      '  If nothing is pulled from the queue, just ignore it
        End If

        Dim ret As [Return] = Nothing

        ' Every method except ClientConnect needs the caller's writer in _outs; a caller ID in
        ' _disconnectedCallers gets no processing at all, whatever the method type.
        If m.MethodType <> Method.Methods.ClientConnect AndAlso Not _outs.ContainsKey(m.CallerID) Then
            Return
        ElseIf _disconnectedCallers.Contains(m.CallerID) Then
            Return
        End If

        Try

            Select Case m.MethodType
                Case Method.Methods.ClientConnect
                    Dim acceptedAssemblies As HashSet(Of String)
                    ' The assemblies list is copied into a case-insensitive set; if it is absent,
                    ' Nothing is passed and stored.
                    If m.MethodParameters.ContainsKey("acceptedAssemblies") Then
                        acceptedAssemblies = New HashSet(Of String)(CType(m.MethodParameters("acceptedAssemblies"), IEnumerable(Of String)), StringComparer.OrdinalIgnoreCase)
                    End If

                    ret = ClientConnect(m.CallerID, m.MethodID, m.CallerPID, acceptedAssemblies)

                ' Searches every caller's MSOL sessions for the user name, not just this caller's.
                ' If the method's own SessionID names a session whose reference count is 0, the
                ' answer is False; otherwise the first session for that user is returned with True
                ' and its SessionID.
                Case Method.Methods.CheckForMSOLSession
                    SyncLock _sessionLocker
                        Dim username As String = CType(m.MethodParameters("user"), String)
                        If (From exs In _msolpsSessions Where exs.Value.UserName.Equals(username, StringComparison.OrdinalIgnoreCase)).Any() Then

                            If _msolpsSessions.ContainsKey(m.SessionID) AndAlso _msolpsSessions(m.SessionID).ReferenceCount = 0 Then
                                ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                            Else
                                Dim sessionItem = (From exs In _msolpsSessions Where exs.Value.UserName.Equals(username, StringComparison.OrdinalIgnoreCase)).First()

                                ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, sessionItem.Key, True)
                            End If
                        Else
                            ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                        End If
                    End SyncLock
                ' Searches only this caller's Exchange sessions. The answer is True, with that
                ' session's ID, only when the user has a session here, its server name matches
                ' ignoring case, and the session reports Ready.
                Case Method.Methods.CheckForExchangePSSession
                    SyncLock _sessionLocker
                        Dim username As String = CType(m.MethodParameters("user"), String)
                        Dim servername As String = CType(m.MethodParameters("server"), String)
                        If (_exchPS.ContainsKey(m.CallerID) AndAlso _exchPS(m.CallerID).ContainsKey(username)) Then
                            If _exchPS(m.CallerID)(username).ServerName.Equals(servername, StringComparison.OrdinalIgnoreCase) Then
                                If _exchPS(m.CallerID)(username).Ready Then
                                    ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, _exchPS(m.CallerID)(username).SessionID, True)
                                Else
                                    ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                                End If
                            Else
                                ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                            End If
                        Else
                            ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                        End If
                    End SyncLock
                Case Method.Methods.ClientDisconnect
                    DoClientDisconnect(m, ret)
                ' Nothing runs and ret stays Nothing, so the caller receives no reply.
                Case Method.Methods.RestartProxy
                ' Not implemented yet
                Case Method.Methods.SetProxyConfig
                    DoSetProxyConfig(m, ret)
                ' Three outcomes for the user name: this caller already has a session and gets it
                ' back without a new reference; another caller has one, which is shared with one
                ' added reference and filed under this caller too; or a new session is made and
                ' connected. Every reply carries the session's ID and reference count.
                Case Method.Methods.ConnectExchangePowershell
                    SyncLock _sessionLocker
                        Dim username As String = CType(m.MethodParameters("username"), String)

                        If _exchPS.ContainsKey(m.CallerID) AndAlso _exchPS(m.CallerID).ContainsKey(username) Then
                            Dim sess As ExchangePowershellProxy = _exchPS(m.CallerID)(username)
                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "Existing Exchange Powershell found for user '" & username & "'. Reference count is now: " & sess.ReferenceCount & ".")
                        ElseIf (From exchSess In _exchPS Where exchSess.Value.ContainsKey(username)).Any() Then
                            Dim sess As ExchangePowershellProxy
                            SyncLock _exchPS
                                Dim callerSessions As Dictionary(Of String, ExchangePowershellProxy) = (From exchSess In _exchPS Where exchSess.Value.ContainsKey(username)).First().Value
                                sess = callerSessions(username)
                                sess.AddRef()
                                If Not _exchPS.ContainsKey(m.CallerID) Then
                                    _exchPS(m.CallerID) = New Dictionary(Of String, ExchangePowershellProxy)(StringComparer.OrdinalIgnoreCase)
                                End If

                                _exchPS(m.CallerID)(username) = sess
                            End SyncLock

                            SyncLock _expsSessions
                                _expsSessions(sess.SessionID) = sess
                            End SyncLock

                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "Existing Exchange Powershell session found for user '" & username & "'. Reference count is now: " & sess.ReferenceCount & ".")
                        Else
                            Dim sess As New ExchangePowershellProxy(username, CStr(m.MethodParameters("password")), 3600, 0, 0)

                            ' A missing "cmdlets" entry is set to Nothing, so the lookup in the
                            ' call below finds the key and passes Nothing through.
                            If Not m.MethodParameters.ContainsKey("cmdlets") Then
                                m.MethodParameters("cmdlets") = Nothing
                            End If

                            ' The connection is made before the session is filed in any map, so if
                            ' it throws, nothing is registered and the catch below sends the error
                            ' back.
                            sess.ConnectExchangePowershell(m.MethodParameters("exchangeserver"), m.MethodParameters("usessl"), m.MethodParameters("authtype"), CType(m.MethodParameters("cmdlets"), String()))

                            SyncLock _exchPS
                                If Not _exchPS.ContainsKey(m.CallerID) Then
                                    _exchPS(m.CallerID) = New Dictionary(Of String, ExchangePowershellProxy)(StringComparer.OrdinalIgnoreCase)
                                End If

                                _exchPS(m.CallerID)(username) = sess
                            End SyncLock

                            SyncLock _expsSessions
                                _expsSessions(sess.SessionID) = sess
                            End SyncLock

                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "New Exchange Powershell session for user '" & username & "' was created. Reference count is now: " & sess.ReferenceCount & ".")
                        End If
                    End SyncLock
                ' Same three outcomes as ConnectExchangePowershell, but the new session connects
                ' through ConnectOffice365Powershell, which takes only the server and optional
                ' cmdlets.
                Case Method.Methods.ConnectOffice365Powershell
                    SyncLock _sessionLocker
                        Dim username As String = CType(m.MethodParameters("username"), String)

                        If _exchPS.ContainsKey(m.CallerID) AndAlso _exchPS(m.CallerID).ContainsKey(username) Then
                            Dim sess As ExchangePowershellProxy = _exchPS(m.CallerID)(username)
                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "Existing Office365 Exchange Powershell found for user '" & username & "' Reference count is now: " & sess.ReferenceCount & ".")
                        ElseIf (From exchSess In _exchPS Where exchSess.Value.ContainsKey(username)).Any() Then
                            Dim sess As ExchangePowershellProxy
                            SyncLock _exchPS
                                Dim callerSessions As Dictionary(Of String, ExchangePowershellProxy) = (From exchSess In _exchPS Where exchSess.Value.ContainsKey(username)).First().Value
                                sess = callerSessions(username)
                                sess.AddRef()
                                If Not _exchPS.ContainsKey(m.CallerID) Then
                                    _exchPS(m.CallerID) = New Dictionary(Of String, ExchangePowershellProxy)(StringComparer.OrdinalIgnoreCase)
                                End If

                                _exchPS(m.CallerID)(username) = sess
                            End SyncLock

                            SyncLock _expsSessions
                                _expsSessions(sess.SessionID) = sess
                            End SyncLock

                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "Existing Office 365 Exchange Powershell found for user '" & username & "'. Reference count is now: " & sess.ReferenceCount & ".")
                        Else
                            Dim sess As New ExchangePowershellProxy(username, CStr(m.MethodParameters("password")), 3600, 0, 0)

                            If Not m.MethodParameters.ContainsKey("cmdlets") Then
                                m.MethodParameters("cmdlets") = Nothing
                            End If

                            sess.ConnectOffice365Powershell(m.MethodParameters("exchangeserver"), CType(m.MethodParameters("cmdlets"), String()))

                            SyncLock _exchPS
                                If Not _exchPS.ContainsKey(m.CallerID) Then
                                    _exchPS(m.CallerID) = New Dictionary(Of String, ExchangePowershellProxy)(StringComparer.OrdinalIgnoreCase)
                                End If

                                _exchPS(m.CallerID)(username) = sess
                            End SyncLock

                            SyncLock _expsSessions
                                _expsSessions(sess.SessionID) = sess
                            End SyncLock

                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "New Office365 Exchange Powershell session for user '" & username & "' was created. Reference count is now: " & sess.ReferenceCount & ".")
                        End If
                    End SyncLock
                ' An entry for this caller and user whose MSOL process has ended is dropped first,
                ' so the caller is never handed a SessionID that no running process serves. After
                ' that the same reuse, share or create choice is made, and sharing draws only from
                ' users whose process is still running.
                Case Method.Methods.ConnectMSOnline
                    SyncLock _sessionLocker
                        Dim username As String = CStr(m.MethodParameters("username"))

                        ' This code ensures that the caller doesn't get a valid sessionID that doesn't exist in the server
                        If _msolPS.ContainsKey(m.CallerID) AndAlso _msolPS(m.CallerID).ContainsKey(username) AndAlso Not _msolpsSessions(_msolPS(m.CallerID)(username).SessionID).ProcessExists() Then
                            ' The session's process has ended, so the caller's session for this user is dropped and made anew below
                            _msolPS(m.CallerID).Remove(username)
                        End If

                        If _msolPS.ContainsKey(m.CallerID) AndAlso _msolPS(m.CallerID).ContainsKey(username) Then
                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, _msolPS(m.CallerID)(username).SessionID, "Existing Office365 MSOL session found for user '" & username & "'.")
                        ElseIf (From cms In _msolPS Where cms.Value.ContainsKey(username) AndAlso cms.Value(username).ProcessExists()).Any() Then
                            Dim sess As MSOLProxyClient
                            SyncLock _msolPS
                                Dim callerSessions As Dictionary(Of String, MSOLProxyClient) = (From cms In _msolPS Where cms.Value.ContainsKey(username)).First().Value
                                sess = callerSessions(username)
                                sess.AddRef()
                                If Not _msolPS.ContainsKey(m.CallerID) Then
                                    _msolPS(m.CallerID) = New Dictionary(Of String, MSOLProxyClient)(StringComparer.OrdinalIgnoreCase)
                                End If

                                _msolPS(m.CallerID)(username) = sess
                            End SyncLock

                            SyncLock _msolpsSessions
                                _msolpsSessions(sess.SessionID) = sess
                            End SyncLock

                            ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "Existing Office365 MSOL session found for user '" & username & "'. Reference count is now: " & sess.ReferenceCount & ".")
                        Else
                            ' A new client starts or finds its MSOL process and holds one
                            ' reference from its constructor; the exit handler clears the maps if
                            ' that process later ends.
                            Dim sess As New MSOLProxyClient(username, True)
                            AddHandler sess.MSOLProcessExited, AddressOf _msolpsProxy_Exited
                            Dim connectResult As [Return] = sess.ConnectToProxy()

                            If connectResult.Code = HttpStatusCode.OK Then
                                ' The client is filed under this caller before the login, but
                                ' enters _msolpsSessions only after the login succeeds.
                                SyncLock _msolPS
                                    If Not _msolPS.ContainsKey(m.CallerID) Then
                                        _msolPS(m.CallerID) = New Dictionary(Of String, MSOLProxyClient)(StringComparer.OrdinalIgnoreCase)
                                    End If

                                    _msolPS(m.CallerID)(username) = sess
                                End SyncLock

                                ret = sess.ConnectToMSOLPowershell(username, CStr(m.MethodParameters("password")))

                                If ret.Code = HttpStatusCode.OK Then
                                    SyncLock _msolpsSessions
                                        _msolpsSessions(sess.SessionID) = sess
                                    End SyncLock

                                    ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, sess.SessionID, "New Office365 MSOL Powershell session for user '" & username & "' was created. Reference count is now: " & sess.ReferenceCount & ".")
                                Else
                                    ' After a failed login the MSOL process is told to shut down
                                    ' and the caller entry removed; the reply keeps the failure's
                                    ' code and value but carries this method's ID.
                                    sess.Shutdown(New Method(Method.Methods.ShutdownProxy, m.CallerID, True))
                                    _msolPS(m.CallerID).Remove(username)
                                    ret = New [Return](ret.ValueType, ret.Code, m.MethodID, sess.SessionID, ret.Value)
                                End If
                            Else
                                ' When the handshake with the MSOL process fails, the client was
                                ' never filed anywhere; only the failure is returned.
                                sess.Shutdown(New Method(Method.Methods.ShutdownProxy, m.CallerID, True))
                                ret = New [Return](connectResult.ValueType, connectResult.Code, m.MethodID, sess.SessionID, connectResult.Value)
                            End If
                        End If
                    End SyncLock
                ' Runs only for a known session that reports Ready; otherwise ret stays Nothing
                ' and no reply is sent. A session whose count is already 0 returns False. With a
                ' count of 2, one release is reported as "Reference count is now: 1". The session
                ' stays in both maps.
                Case Method.Methods.DisconnectExchangePowershell
                    SyncLock _sessionLocker
                        If (_expsSessions.ContainsKey(m.SessionID) AndAlso _expsSessions(m.SessionID).Ready()) Then
                            Try
                                Dim hasUsername As String = _expsSessions(m.SessionID).Username

                                If _expsSessions(m.SessionID).ReferenceCount <> 0 Then
                                    _expsSessions(m.SessionID).ReleaseRef()

                                    If _expsSessions.ContainsKey(m.SessionID) AndAlso _expsSessions(m.SessionID).ReferenceCount = 0 Then
                                        ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, m.SessionID, "Session for user '" & hasUsername & "' was released.  Reference count is now: " & 0 & ".")
                                    Else
                                        ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, m.SessionID, "Session for user '" & hasUsername & "' was released.  Reference count is now: " & _expsSessions(m.SessionID).ReferenceCount & ".")
                                    End If
                                Else
                                    ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, False)
                                End If
                            Catch ex As Exception
                                Trace.TraceError(ex.ToString())
                                ret = New [Return](GetType(System.Exception), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New System.Exception(ex.ToString()), CoreType))
                            End Try
                        End If
                    End SyncLock
                ' With a "username" parameter, every MSOL session of that user, whichever caller
                ' holds it, is closed and removed from _msolpsSessions, while only this caller's
                ' own mapping is removed; the reply is a fixed OK message. Without it, one
                ' reference on SessionID is released: a count of 2 is reported as 1, and a count
                ' of 0 returns False.
                Case Method.Methods.DisconnectMSOnline
                    SyncLock _sessionLocker
                        If m.MethodParameters.ContainsKey("username") Then
                            Dim mskvps As KeyValuePair(Of Guid, MSOLProxyClient)() = (From msolSess In _msolpsSessions Where msolSess.Value.UserName.Equals(m.MethodParameters("username").ToString(), StringComparison.OrdinalIgnoreCase)).ToArray()

                            For Each entr As KeyValuePair(Of Guid, MSOLProxyClient) In mskvps
                                ret = entr.Value.CloseMSOLPowershellSession(m)
                                ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, m.SessionID, "All sessions for user '" & m.MethodParameters("username").ToString() & "' was released")

                                If _msolpsSessions.ContainsKey(entr.Key) Then
                                    _msolpsSessions.Remove(entr.Key)

                                    If _msolPS.ContainsKey(m.CallerID) AndAlso _msolPS(m.CallerID).ContainsKey(m.MethodParameters("username").ToString()) Then
                                        _msolPS(m.CallerID).Remove(m.MethodParameters("username").ToString())
                                    End If
                                End If
                            Next
                        Else
                            If _msolpsSessions.ContainsKey(m.SessionID) Then
                                Dim hasUsername As String = _msolpsSessions(m.SessionID).UserName

                                If _msolpsSessions(m.SessionID).ReferenceCount <> 0 Then
                                    _msolpsSessions(m.SessionID).ReleaseRef()

                                    If _msolpsSessions(m.SessionID).ReferenceCount = 0 Then
                                        ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, m.SessionID, "Session for user '" & hasUsername & "' was released.  Reference count is now: 0.")
                                    Else
                                        ret = New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, m.SessionID, "Session for user '" & hasUsername & "' was released.  Reference count is now: " & _msolpsSessions(m.SessionID).ReferenceCount & ".")
                                    End If
                                Else
                                    ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, False)
                                End If
                            End If
                        End If
                    End SyncLock
                ' The SessionID is looked up among Exchange sessions first, then MSOL ones. An
                ' unknown ID leaves ret as Nothing, so no reply. MSOL calls forward the whole
                ' method to the MSOL process and return its Value.
                Case Method.Methods.SetVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As Boolean = _expsSessions(m.SessionID).SetVariable(m.MethodParameters("varname").ToString(), m.MethodParameters("value"))
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, rs)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As [Return] = _msolpsSessions(m.SessionID).SetVariable(m)
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, rs.Value)
                    End If
                Case Method.Methods.GetVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        ' The value is returned as a TypelessObject with the result's runtime
                        ' type; a Nothing result makes GetType throw, which the catch below turns
                        ' into an error reply.
                        Dim result As Object = _expsSessions(m.SessionID).GetVariable(m.MethodParameters("varname").ToString(), m.MethodParameters("default"))
                        ret = New [Return](result.GetType(), HttpStatusCode.OK, m.MethodID, m.SessionID, TypelessObject.CreateFromObject(result))
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim result As [Return] = _msolpsSessions(m.SessionID).GetVariable(m)
                        ret = New [Return](result.ValueType, HttpStatusCode.OK, m.MethodID, m.SessionID, result.Value)
                    End If
                Case Method.Methods.ClearVariables
                    ' varnames is read before the session lookup, so it must be present even for
                    ' MSOL sessions.
                    Dim varlst As String() = CType(m.MethodParameters("varnames"), String())

                    If _expsSessions.ContainsKey(m.SessionID) Then
                        ' Each name is cleared on its own; the individual results are discarded
                        ' and the reply is always True.
                        For Each var As String In varlst
                            Dim rs As Boolean = _expsSessions(m.SessionID).ClearVariable(var)
                        Next

                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As [Return] = _msolpsSessions(m.SessionID).ClearVariables(m)
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                    End If
                Case Method.Methods.ClearVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As Boolean = _expsSessions(m.SessionID).ClearVariable(m.MethodParameters("varname").ToString())
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, rs)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As [Return] = _msolpsSessions(m.SessionID).ClearVariable(m)
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, rs.Value)
                    End If
                Case Method.Methods.RemoveVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As Boolean = _expsSessions(m.SessionID).RemoveVariable(m.MethodParameters("varname").ToString())
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, rs)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim rs As [Return] = _msolpsSessions(m.SessionID).RemoveVariable(m)
                        ret = New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, rs.Value)
                    End If
                ' ShutdownProxy leaves ret as Nothing, so the caller gets no reply.
                Case Method.Methods.ShutdownProxy
                    ShutdownProxy()
                Case Method.Methods.RunExchangePowershellScript
                    ' Logging reads the session by SessionID before the Do method checks that the
                    ' caller holds any Exchange session, so an unknown ID throws here and comes
                    ' back as an error reply.
                    If CBool(_cmdletLoggingEnabled) Then
                        Trace.TraceInformation("Script Call to '" & _expsSessions(m.SessionID).ServerName & "': " & m.MethodParameters("script").ToString())
                    End If
                    DoRunExchangePowershellScript(m, ret)
                Case Method.Methods.RunMSOnlinePowershellScript
                    If CBool(_cmdletLoggingEnabled) Then
                        Trace.TraceInformation("MSOL Script Call to '" & _msolpsSessions(m.SessionID).UserName & "': " & m.MethodParameters("script").ToString())
                    End If
                    DoRunMSOLPowershellScript(m, ret)
                    ' The reply from the MSOL process is rebuilt with this call's MethodID and
                    ' SessionID so the caller can match it to its request.
                    ret = New [Return](ret.ValueType, ret.Code, m.MethodID, m.SessionID, ret.Value)
                    ret = New [Return](ret.ValueType, ret.Code, m.MethodID, m.SessionID, ret.Value)
                Case Method.Methods.RunExchangePowershellCmdlet
                    If CBool(_cmdletLoggingEnabled) Then
                        Dim cmdlet As CmdLet = CType(m.MethodParameters("cmdlet"), CmdLet)
                        Trace.TraceInformation("Cmdlet Call to '" & _expsSessions(m.SessionID).ServerName & "': " & cmdlet.ToString)
                    End If
                    DoRunExchangePowershellCmdlet(m, ret)
                Case Method.Methods.RunExchangePowershellCmdlets
                    If CBool(_cmdletLoggingEnabled) Then
                        Dim cmdlets As CmdLets = CType(m.MethodParameters("cmdlets"), CmdLets)
                        Trace.TraceInformation("Cmdlets Call to '" & _expsSessions(m.SessionID).ServerName & "': " & cmdlets.ToString())
                    End If
                    DoRunExchangePowershellCmdlets(m, ret)
                Case Method.Methods.RunMSOnlinePowershellCmdlet
                    If CBool(_cmdletLoggingEnabled) Then
                        Dim cmdlet As CmdLet = CType(m.MethodParameters("cmdlet"), CmdLet)
                        Trace.TraceInformation("MSOL Cmdlet Call to '" & _msolpsSessions(m.SessionID).UserName & "': " & cmdlet.ToString)
                    End If
                    ' Forwarded unchanged to the MSOL process; an unknown SessionID throws in this
                    ' lookup and comes back as an error reply.
                    ret = _msolpsSessions(m.SessionID).CallMSOLPowershellCmdlet(m)
                    ret = New [Return](ret.ValueType, ret.Code, m.MethodID, m.SessionID, ret.Value)
                Case Method.Methods.RunMSOnlinePowershellCmdlets
                    If CBool(_cmdletLoggingEnabled) Then
                        Dim cmdlets As CmdLets = CType(m.MethodParameters("cmdlets"), CmdLets)
                        Trace.TraceInformation("MSOL Cmdlets Call to '" & _msolpsSessions(m.SessionID).UserName & "': " & cmdlets.ToString())
                    End If
                    ret = _msolpsSessions(m.SessionID).CallMSOLPowershellCmdlets(m)
                    ret = New [Return](ret.ValueType, ret.Code, m.MethodID, m.SessionID, ret.Value)
            End Select
        Catch ex As Exception
            ' An error reply is built only while the proxy runs and the caller still has a PID, a
            ' writer and a live slot. CheckCallers runs between the two rounds of checks, so an
            ' error caused by a vanished caller releases that caller and is neither logged nor
            ' answered.
            If _shuttingDown Then
                Exit Try
            End If
            If Not _callerPIDs.ContainsKey(m.CallerID) Then
                Exit Try
            End If
            If Not _outs.ContainsKey(m.CallerID) Then
                Exit Try
            End If
            If Not _outs(m.CallerID).SlotExists Then
                Exit Try
            End If

            CheckCallers()

            If Not _callerPIDs.ContainsKey(m.CallerID) Then
                Exit Try
            End If
            If Not _outs.ContainsKey(m.CallerID) Then
                Exit Try
            End If
            If Not _outs(m.CallerID).SlotExists Then
                Exit Try
            End If

            Trace.TraceError(ex.ToString)

            ' Each exception travels itself, wrapped in a CoreType, as the callers read it back.
            Dim rex As System.Management.Automation.RemoteException = TryCast(ex, System.Management.Automation.RemoteException)
            Dim mex As MultipleErrorsException = TryCast(ex, MultipleErrorsException)

            ' A PowerShell RemoteException with an ErrorRecord becomes a PowerShellException
            ' carrying the record's activity, category, reason and target; without a record, only
            ' the message is kept.
            If rex IsNot Nothing Then
                If rex.ErrorRecord IsNot Nothing Then
                    ret = New [Return](GetType(PowerShellException), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New PowerShellException(ex.Message, rex.ErrorRecord.CategoryInfo.Activity, rex.ErrorRecord.CategoryInfo.Category.ToString(), rex.ErrorRecord.CategoryInfo.Reason, rex.ErrorRecord.CategoryInfo.TargetName, rex.ErrorRecord.CategoryInfo.TargetType), CoreType))
                Else
                    ret = New [Return](GetType(System.Exception), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New Exception(ex.Message), CoreType))
                End If
            ElseIf mex IsNot Nothing Then
                ' Each inner exception is converted the same way; an inner RemoteException without
                ' an ErrorRecord is given the outer exception's message.
                Dim mexs As New List(Of Exception)

                For Each e As Exception In mex.Exceptions
                    Dim r As System.Management.Automation.RemoteException = TryCast(e, System.Management.Automation.RemoteException)

                    If r IsNot Nothing Then
                        If r.ErrorRecord IsNot Nothing Then
                            mexs.Add(New PowerShellException(e.Message, r.ErrorRecord.CategoryInfo.Activity, r.ErrorRecord.CategoryInfo.Category.ToString(), r.ErrorRecord.CategoryInfo.Reason, r.ErrorRecord.CategoryInfo.TargetName, r.ErrorRecord.CategoryInfo.TargetType))
                        Else
                            mexs.Add(New Exception(ex.Message))
                        End If
                    Else
                        mexs.Add(e)
                    End If

                Next

                Dim errs As New MultipleErrorsException(ex.Message, mexs)

                ret = New [Return](GetType(MultipleErrorsException), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(errs, CoreType))
            Else
                ret = New [Return](GetType(System.Exception), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New Exception(ex.Message), CoreType))
            End If
        End Try

        ' The reply is written only when a case filled ret. Connection and shutdown methods always
        ' trace their result code, plus the text when the value is a String.
        If ret IsNot Nothing Then
            Try
                Select Case m.MethodType
                    Case Method.Methods.ClientDisconnect, Method.Methods.RestartProxy, Method.Methods.ConnectExchangePowershell, Method.Methods.ConnectOffice365Powershell, Method.Methods.ConnectMSOnline, Method.Methods.DisconnectExchangePowershell, Method.Methods.DisconnectMSOnline, Method.Methods.ShutdownProxy
                        Trace.TraceInformation("Method return state for '" & m.MethodType.ToString() & "': " & ret.Code.ToString() & "[" & CInt(ret.Code) & "]; " & If(ret.ValueType Is GetType(String), ret.Value.ToString(), ""))
                End Select

                If _traceLevelDebug Then
                    Trace.TraceInformation("Method return state for '" & m.MethodType.ToString() & "': " & ret.Code.ToString() & "[" & CInt(ret.Code) & "]; MethodID: " & ret.OriginalMethodID.ToString & "; SessionID: " & ret.SessionID.ToString)
                End If

                ' Skipped for callers already marked disconnected; AndAlso keeps _outs from being
                ' indexed for them, since DoClientDisconnect has removed their writer.
                If Not _disconnectedCallers.Contains(m.CallerID) AndAlso _outs(m.CallerID).SlotExists() Then
                    _outs(m.CallerID).WriteData(ret, False)
                End If
            Catch ex As Exception

                ' A failed write gets the same filtering as a failed method: nothing is logged if
                ' the proxy is shutting down or the caller is gone after CheckCallers.
                If _shuttingDown Then
                    Exit Try
                End If
                If Not _callerPIDs.ContainsKey(m.CallerID) Then
                    Exit Try
                End If
                If Not _outs.ContainsKey(m.CallerID) Then
                    Exit Try
                End If
                If Not _outs(m.CallerID).SlotExists Then
                    Exit Try
                End If

                CheckCallers()

                If Not _callerPIDs.ContainsKey(m.CallerID) Then
                    Exit Try
                End If
                If Not _outs.ContainsKey(m.CallerID) Then
                    Exit Try
                End If
                If Not _outs(m.CallerID).SlotExists Then
                    Exit Try
                End If

                Trace.TraceError(ex.ToString)
            End Try
        End If

        ' Pairs with SetIconGreen in _in_DataArrived; methods built inside the proxy also end here
        ' and gray the icon.
        _trayIcon.SetIconGray()
    End Sub

    ''' <summary>
    ''' Shutdown order: raise _shuttingDown first so loops stop and errors go quiet; shut down each
    ''' MSOL process and close each Exchange session per caller; pulse main; then empty every method
    ''' queue and wake its processor. A shared session appears under each caller holding it, so it
    ''' is visited once per caller.
    ''' </summary>
    Private Sub ShutdownProxy()
        _shuttingDown = True

        Trace.TraceInformation("Shutting down...")

        ' Close all powershell sessions, MSOLPS clients, and shutdown the client sessions
        SyncLock _msolPS
            For Each outmsol As KeyValuePair(Of Guid, Dictionary(Of String, MSOLProxyClient)) In _msolPS
                For Each inmsol As KeyValuePair(Of String, MSOLProxyClient) In outmsol.Value
                    Trace.TraceInformation("Shutting down MSOL instance '" & inmsol.Key.ToString & "'")
                    inmsol.Value.Shutdown(New Method(Method.Methods.ShutdownProxy, outmsol.Key, True))
                Next
            Next
        End SyncLock

        SyncLock _exchPS
            For Each outexch As KeyValuePair(Of Guid, Dictionary(Of String, ExchangePowershellProxy)) In _exchPS
                For Each inexch As KeyValuePair(Of String, ExchangePowershellProxy) In outexch.Value
                    Trace.TraceInformation("Shutting down Exchange Powershell instance " & inexch.Key.ToString & "")
                    inexch.Value.CloseSession()
                Next
            Next
        End SyncLock

        SyncLock _exitLocker
            ' Main resumes only after this SyncLock ends, and it then sets _exiting.
            Threading.Monitor.Pulse(_exitLocker)
        End SyncLock

        ' Gives main time to set _exiting before the processors are woken, so that a woken
        ' processor leaves its loop instead of waiting again.
        Threading.Thread.Sleep(100)
        ' Release method queues so the proxy can shutdown
        For Each mq As Queue(Of Method) In _methodQueues
            SyncLock mq
                ' Methods still queued are dropped without replies.
                mq.Clear()

                ' Either pulsing a method queue with a Method of type ShutdownProxy, or by using Nothing will cause
                ' the appropriate method call queue to be released. Using Nothing here.
                mq.Enqueue(Nothing)
                Threading.Monitor.Pulse(mq)
            End SyncLock
        Next
    End Sub

    ''' <summary>
    ''' The MSOL process's reply replaces ret; an unknown SessionID throws KeyNotFoundException,
    ''' which DoMethod turns into an error reply.
    ''' </summary>
    Private Sub DoRunMSOLPowershellScript(ByVal m As Method, ByRef ret As [Return])
        ret = _msolpsSessions(m.SessionID).CallMSOLPowershellScript(m)
    End Sub

    ''' <summary>
    ''' The caller must hold at least one Exchange session, but the session actually used is the one
    ''' named by SessionID, which may have been created for a different caller. The objects found
    ''' are shaped into the reply by DoPowershellResult.
    ''' </summary>
    Private Sub DoRunExchangePowershellCmdlet(ByVal m As Method, ByRef ret As [Return])
        If _exchPS.ContainsKey(m.CallerID) Then
            Dim psobjs As Collection(Of PSObject) = _expsSessions(m.SessionID).CallCmdlet(CType(m.MethodParameters("cmdlet"), CmdLet))

            DoPowershellResult(m, psobjs, ret)
        Else
            Throw New SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString() & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    Private Sub DoRunExchangePowershellCmdlets(ByVal m As Method, ByRef ret As [Return])
        If _exchPS.ContainsKey(m.CallerID) Then
            ' Whether the cmdlets are piped together comes from the CmdLets object's own
            ' PipeCommands.
            Dim psobjs As Collection(Of PSObject) = _expsSessions(m.SessionID).CallCmdlets(CType(m.MethodParameters("cmdlets"), CmdLets), CType(m.MethodParameters("cmdlets"), CmdLets).PipeCommands)

            DoPowershellResult(m, psobjs, ret)
        Else
            Throw New SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString() & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    Private Sub DoRunExchangePowershellScript(ByVal m As Method, ByRef ret As [Return])
        If _exchPS.ContainsKey(m.CallerID) Then
            Dim psobjs As Collection(Of PSObject) = _expsSessions(m.SessionID).CallScript(CStr(m.MethodParameters("script")))

            DoPowershellResult(m, psobjs, ret)
        Else
            Throw New SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString() & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    ''' <summary>
    ''' Builds an object value only when "returnproperties" is True; otherwise the reply is OK with
    ''' no value. An optional "propstoget" set is passed on to the conversion, and an empty result
    ''' gives OK with a Nothing value and type.
    ''' </summary>
    Private Sub DoPowershellResult(ByVal m As Method, ByVal result As Collection(Of PSObject), ByRef ret As [Return])
        If m.MethodParameters("returnproperties") = True Then

            Dim propsToGet As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If m.MethodParameters.ContainsKey("propstoget") Then
                propsToGet = CType(m.MethodParameters("propstoget"), HashSet(Of String))
            End If

            If result.Count > 0 Then
                Dim o As TypelessObject = TypelessObject.CreateFromPSObjects(result, propsToGet)

                ret = New [Return](o.GetType(), HttpStatusCode.OK, m.MethodID, m.SessionID, o)
            Else
                ret = New [Return](Nothing, HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
            End If
        Else
            ret = New [Return](Nothing, HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A first connect creates a writer to the slot named by the caller ID, records the caller's
    ''' PID and stores its accepted assemblies. A repeat connect from a known caller is only noted
    ''' in UnhandledExceptions.txt. Either way, CheckCallers then releases any caller whose process
    ''' has ended, and the reply is Accepted (202), not OK.
    ''' </summary>
    Private Function ClientConnect(ByVal CallerID As Guid, ByVal MethodID As Guid, ByVal CallerPID As Integer, ByVal AcceptedAssemblies As HashSet(Of String)) As [Return]
        If Not _outs.ContainsKey(CallerID) Then
            ' Add a sender (which callers can use to contact the proxy)
            If _disconnectedCallers.Contains(CallerID) Then
                SyncLock _disconnectedCallers
                    _disconnectedCallers.Remove(CallerID)
                End SyncLock
            End If

            SyncLock _outs
                _outs.Add(CallerID, New MailSlotWriter(CallerID.ToString(), 0))
            End SyncLock

            SyncLock _callerPIDs
                _callerPIDs(CallerID) = CallerPID
            End SyncLock

            _acceptedAssemblies = AcceptedAssemblies
        Else
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: .ClientConnect" & vbCrLf & vbTab & "Client ID '" & CallerID.ToString() & "' has already connected to this proxy before." & vbCrLf & vbCrLf & vbCrLf)
        End If

        CheckCallers()

        Return New [Return](GetType(String), HttpStatusCode.Accepted, MethodID, Guid.Empty, "Connection successful")
    End Function

    ''' <summary>
    ''' Checks every recorded caller from a snapshot, since the map changes while it is walked. Both
    ''' paths inside the Try continue, so only an exception there leads to the release below:
    ''' Process.GetProcessById throws when no process has that ID, so a caller whose process ended
    ''' is disconnected, and so is one whose writer lookup or slot check throws.
    ''' </summary>
    Private Sub CheckCallers()
        Dim removedCallers As New List(Of Guid)

        For Each mkvp As KeyValuePair(Of Guid, Integer) In _callerPIDs.ToArray()
            If _shuttingDown Then
                ' Stops as soon as shutdown begins, leaving the remaining callers to
                ' ShutdownProxy.
                Return
            End If

            Try
                If Process.GetProcessById(mkvp.Value) IsNot Nothing AndAlso _outs.ContainsKey(mkvp.Key) AndAlso _outs(mkvp.Key).SlotExists() Then
                    Continue For
                End If

                Continue For
            Catch ex As Exception
                ' Handled here:  Process does not exist or the caller has lost its resources...
            End Try

            Trace.TraceInformation("Previous caller '" & mkvp.Key.ToString() & "' (PID=" & mkvp.Value & ") was found as non-existent.  Releasing resources related to the caller.")

            Dim ret As [Return] = Nothing
            ' Calls DoClientDisconnect directly, not through a queue, so the caller's sessions are
            ' released on this thread right away; ret receives the "Caller disconnect completed."
            ' text traced below.
            DoClientDisconnect(New Method(Method.Methods.ClientDisconnect, mkvp.Key, True), ret)

            Trace.TraceInformation(ret.Value.ToString())
            removedCallers.Add(mkvp.Key)
        Next

        ' DoClientDisconnect has already removed these entries; the ContainsKey guard makes this
        ' second pass a no-op for them.
        SyncLock _callerPIDs
            For Each caller As Guid In removedCallers.ToArray()
                If _callerPIDs.ContainsKey(caller) Then
                    _callerPIDs.Remove(caller)
                End If
            Next
        End SyncLock
    End Sub

#End Region


    ''' <summary>
    ''' Flips the logging flag each time the tray asks and reports the new state back through the
    ''' ByRef argument.
    ''' </summary>
    Private Sub _trayIcon_EnableCmdletLoggingRequested(ByRef IsEnabled As Boolean) Handles _trayIcon.EnableCmdletLoggingRequested
        _cmdletLoggingEnabled = Not _cmdletLoggingEnabled
        IsEnabled = CBool(_cmdletLoggingEnabled)
    End Sub

    Private Sub _trayIcon_TotalConnectionsRequested(ByRef connectionCount As Integer) Handles _trayIcon.TotalConnectionsRequested
        ' Counts only writers whose slot still exists, so callers that closed their slot but were
        ' not yet released are left out.
        connectionCount = _outs.LongCount(Function(__) __.Value.SlotExists())
    End Sub

    Private Sub _trayIcon_ViewLogsRequested() Handles _trayIcon.ViewLogsRequested
        ' Opens the current log file with the program the shell associates with .svclog.
        Process.Start(_logFile)
    End Sub

#Region "Shutdown Handlers"

    ''' <summary>
    ''' Refuses shutdown while any recorded caller's process still runs: with three callers of which
    ''' two have exited, the count is 1, a message box is shown and ignore is set True for the tray.
    ''' A process that cannot be found counts as exited.
    ''' </summary>
    Private Sub _trayIcon_ShutdownRequested(ByRef ignore As Boolean)

        If _callerPIDs.Count <> 0 Then
            Dim totalCount As Integer = _callerPIDs.Count
            For Each creds As KeyValuePair(Of Guid, Integer) In _callerPIDs.ToArray()
                Dim tsk As Process

                Try
                    tsk = Process.GetProcessById(creds.Value)

                    If tsk Is Nothing OrElse tsk.HasExited Then
                        totalCount -= 1
                    End If
                Catch ex As Exception
                    ' Error occurs when process does not exist (it has exited)
                    totalCount -= 1
                End Try
            Next

            If totalCount <> 0 Then
                MsgBox("There are " & totalCount & " connections to the proxy at the moment.  Cannot shutdown while there are active connections.")
                ignore = True
                Return
            End If
        End If

        ShutdownProxy()
    End Sub

    ''' <summary>
    ''' Logs the crash unless shutdown is already under way, then ends the process with exit code
    ''' &amp;H63 (99).
    ''' </summary>
    Private Sub CurrentDomain_UnhandledException(ByVal s As Object, ByVal e As System.UnhandledExceptionEventArgs)
        If _shuttingDown = False Then
            Trace.TraceError(e.ExceptionObject.ToString())
        End If

        Threading.Thread.CurrentThread.IsBackground = True
        Environment.Exit(&H63)
    End Sub

    ''' <summary>
    ''' WinForms thread exceptions are only logged; the process keeps running.
    ''' </summary>
    Private Sub Application_ThreadException(ByVal s As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        If _shuttingDown = False Then
            Trace.TraceError(e.Exception.ToString())
        End If
    End Sub

#End Region

#Region "Execution/Connection Events"

    ''' <summary>
    ''' Runs when a client's MSOL process exits. The user's entry is removed from every caller's
    ''' map, matched by user name and not by object, and the session is dropped from
    ''' _msolpsSessions. A client that never reached _msolpsSessions, such as one whose login
    ''' failed, is left untouched.
    ''' </summary>
    Private Sub _msolpsProxy_Exited(SessionID As Guid, PID As Integer)
        If _msolpsSessions.ContainsKey(SessionID) Then
            Dim msolClient As String = _msolpsSessions(SessionID).UserName

            SyncLock _msolPS
                Dim msolPSMark As KeyValuePair(Of Guid, Dictionary(Of String, MSOLProxyClient))() = _msolPS.ToArray()

                For Each kvp As KeyValuePair(Of Guid, Dictionary(Of String, MSOLProxyClient)) In msolPSMark
                    If kvp.Value.ContainsKey(msolClient) Then
                        kvp.Value.Remove(msolClient)
                    End If
                Next
            End SyncLock

            SyncLock _msolpsSessions
                _msolpsSessions.Remove(SessionID)
            End SyncLock
        End If
    End Sub

#End Region

#Region "MSOL Proxy Client"

    ''' <summary>
    ''' Each instance runs one MSOLProxy.exe process and talks to it over two mailslots: a writer to
    ''' the process's slot named from MSOLProxySlotName plus SessionID, and a reader on a slot named
    ''' by SessionID for replies. DoMethodCall sends a Method and blocks on a per-call lock until
    ''' _in_DataArrived files the matching Return and pulses it.
    ''' </summary>
    Private Class MSOLProxyClient
        ''' <summary>
        ''' New for each instance. It names both slots, is passed to the MSOL process on its command
        ''' line, and is used as the caller ID of the methods this client builds.
        ''' </summary>
        Public ReadOnly SessionID As Guid
        Private WithEvents _in As MailSlotReader
        Private _out As MailSlotWriter
        Private WithEvents _msolProcess As Process
        Private MSOLOutSlotName As String
        ''' <summary>
        ''' One lock object per call in flight, keyed by MethodID; DoMethodCall waits on it and
        ''' _in_DataArrived pulses it.
        ''' </summary>
        Private ReadOnly _methodCallLockers As New Dictionary(Of Guid, Object)
        ''' <summary>
        ''' Replies held here between _in_DataArrived storing them and DoMethodCall collecting them.
        ''' </summary>
        Private ReadOnly _methodCallReturns As New Dictionary(Of Guid, [Return])

        Public Const MSOLProxySlotName As String = "Powershell.MSOLProxy.SlotIn.v1.0.0.0-"

        ''' <summary>
        ''' Starts at 0; the constructor adds the first reference, so a new client has a count of 1.
        ''' </summary>
        Private _refCount As Integer = 0

        Public Event MSOLProcessExited(ByVal SessionID As Guid, ByVal PID As Integer)

        Private _userName As String

        ''' <summary>
        ''' False when this instance started no process, which happens when the target slot already
        ''' existed; otherwise True until the process exits.
        ''' </summary>
        Public Function ProcessExists() As Boolean
            If _msolProcess Is Nothing Then
                Return False
            Else
                Return Not _msolProcess.HasExited
            End If
        End Function

        Public ReadOnly Property ReferenceCount As Integer
            Get
                Return _refCount
            End Get
        End Property

        Public Sub AddRef()
            _refCount += 1
        End Sub

        ''' <summary>
        ''' The count never goes below zero: releasing at 0 gives -1, which is reset to 0.
        ''' </summary>
        Public Sub ReleaseRef()
            _refCount -= 1

            If _refCount < 0 Then
                _refCount = 0
            End If
        End Sub

        Public ReadOnly Property UserName As String
            Get
                Return _userName
            End Get
        End Property

        ''' <summary>
        ''' Starts MSOLProxy.exe from this assembly's directory unless the target slot already
        ''' exists, then polls up to 20 times at 100 ms (about 2 seconds) for the slot to appear.
        ''' Once a process is set, the loop condition is met, so at most one process is started. If
        ''' the slot still does not exist, the constructor throws.
        ''' </summary>
        Public Sub New(ByVal username As String, Optional ByVal StartCallbackListener As Boolean = True)
            SessionID = Guid.NewGuid()
            MSOLOutSlotName = MSOLProxySlotName & SessionID.ToString()
            _userName = username

            ' Start the MSOL proxy process unless its inbound mailslot is already there
            Do Until MailSlotWriter.SlotExists(MSOLOutSlotName) OrElse _msolProcess IsNot Nothing
                Dim msolProxyPath As String = String.Empty
                msolProxyPath = Path.Combine(Path.GetDirectoryName(Me.GetType().Assembly.Location), "MSOLProxy.exe")

                ' The instance ID argument tells the new process which SessionID-based slot names
                ' to use.
                _msolProcess = Process.Start(msolProxyPath, "/msolInstanceID=" & SessionID.ToString())
                ' Exited is raised only when EnableRaisingEvents is True; _msolProcess_Exited
                ' relies on it.
                _msolProcess.EnableRaisingEvents = True

                For i As Integer = 1 To 20
                    Threading.Thread.Sleep(100)

                    If MailSlotWriter.SlotExists(MSOLOutSlotName) Then
                        Exit For
                    End If
                Next
            Loop

            If Not MailSlotWriter.SlotExists(MSOLOutSlotName) AndAlso _msolProcess IsNot Nothing Then
                Throw New ApplicationException("Unable to connect or start the Proxy.  The connection name '" & MSOLOutSlotName & "' never became available.")
            End If

            Trace.TraceInformation("New MSOL Proxy instance started; SessionID: " & SessionID.ToString())

            _out = New MailSlotWriter(MSOLOutSlotName, 0)
            ' The reply reader exists from here on, but replies are read only after Start, either
            ' just below or later through StartListener.
            _in = New MailSlotReader(SessionID.ToString())

            If StartCallbackListener Then
                _in.Start()
            End If

            AddRef()
        End Sub

        Public Sub StartListener()
            If Not _in.Started Then
                _in.Start()
            End If
        End Sub

        ''' <summary>
        ''' First call to a new MSOL process; ConnectMSOnline stops and shuts the process down
        ''' unless the result is OK.
        ''' </summary>
        Public Function ConnectToProxy() As [Return]
            Dim m As New Method(Method.Methods.ConnectToMSOLProxy, SessionID, True)
            Return DoMethodCall(m)
        End Function

        ''' <summary>
        ''' The user name is stored before the call, so UserName reports it even if the login fails.
        ''' </summary>
        Public Function ConnectToMSOLPowershell(ByVal username As String, ByVal password As String) As [Return]
            Dim m As New Method(Method.Methods.ConnectMSOnline, SessionID, True)
            m.MethodParameters("username") = username
            m.MethodParameters("password") = password

            _userName = username

            Return DoMethodCall(m)
        End Function

        ''' <summary>
        ''' This and the wrappers below forward the caller's own Method unchanged, so the reply's
        ''' OriginalMethodID matches the caller's MethodID.
        ''' </summary>
        Public Function CallMSOLPowershellCmdlets(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function CallMSOLPowershellCmdlet(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function CallMSOLPowershellScript(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function SetVariable(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function GetVariable(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function ClearVariables(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function ClearVariable(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function RemoveVariable(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function CloseMSOLPowershellSession(ByVal method As Method) As [Return]
            Return DoMethodCall(method)
        End Function

        ''' <summary>
        ''' DoMethodCall does not wait for a reply to ShutdownProxy; it returns ServiceUnavailable
        ''' with True as soon as the method is written or the slot is found missing.
        ''' </summary>
        Public Function Shutdown(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Private Sub DoRunMSOLPowershellCmdlet(ByVal m As Method, ByRef ret As [Return])
            If _exchPS.ContainsKey(m.CallerID) Then
                Dim psobjs As Collection(Of PSObject) = _expsSessions(m.SessionID).CallCmdlet(CType(m.MethodParameters("cmdlet"), CmdLet))

                DoPowershellResult(m, psobjs, ret)
            Else
                Throw New SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString() & "'.  Please use ConnectExchangePowershell to establish a session.")
            End If
        End Sub

        ''' <summary>
        ''' Same path as the module's Exchange cmdlets method, except that the pipe flag comes from
        ''' the "pipetogether" parameter.
        ''' </summary>
        Private Sub DoRunMSOLPowershellCmdlets(ByVal m As Method, ByRef ret As [Return])
            If _exchPS.ContainsKey(m.CallerID) Then
                Dim psobjs As Collection(Of PSObject) = _expsSessions(m.SessionID).CallCmdlets(CType(m.MethodParameters("cmdlets"), CmdLets), CBool(m.MethodParameters("pipetogether")))

                DoPowershellResult(m, psobjs, ret)
            Else
                Throw New SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString() & "'.  Please use ConnectExchangePowershell to establish a session.")
            End If
        End Sub

        ''' <summary>
        ''' Builds a new T and fills its instance fields, public and private, from dictionary
        ''' entries matched by name ignoring case. Nothing values are skipped, and an error on one
        ''' field is logged without stopping the rest. A String() field given a List(Of String)
        ''' {"a", "b"} receives a new two-element array; given the scalar "a", it receives a
        ''' one-element array.
        ''' </summary>
        Private Function ConvertTo(Of T As New)(ByVal sourceValue As Dictionary(Of String, Object)) As T
            Dim result As New T
            Dim sourceType As Type = sourceValue.GetType()
            Dim fields As Dictionary(Of String, Reflection.FieldInfo) = GetType(T).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

            For Each fld As KeyValuePair(Of String, Reflection.FieldInfo) In fields
                If sourceValue.ContainsKey(fld.Key) Then
                    Dim value As Object = sourceValue(fld.Key)

                    If value Is Nothing Then
                        Continue For
                    End If

                    Dim valueType As Type = value.GetType()

                    Try
                        If fld.Value.FieldType.IsArray AndAlso valueType.IsArray Then
                            If fld.Value.FieldType.GetElementType() Is valueType.GetElementType() Then
                                fld.Value.SetValue(result, value)
                            ElseIf fld.Value.FieldType.GetElementType().IsAssignableFrom(valueType) Then
                                fld.Value.SetValue(result, value)
                            End If
                        ElseIf fld.Value.FieldType.IsArray AndAlso TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String Then
                            Dim allAssignable As Boolean = True
                            Dim count As Integer = 0

                            For Each item As Object In CType(value, IEnumerable)
                                If Not fld.Value.FieldType.GetElementType().IsAssignableFrom(item.GetType()) Then
                                    allAssignable = False
                                End If

                                count += 1
                            Next

                            If allAssignable Then
                                Dim arr As Array = Array.CreateInstance(fld.Value.FieldType.GetElementType(), count)
                                Dim index As Integer = 0

                                For Each item As Object In CType(value, IEnumerable)
                                    arr(index) = item
                                    index += 1
                                Next

                                fld.Value.SetValue(result, arr)
                            End If
                        ElseIf fld.Value.FieldType.IsArray AndAlso fld.Value.FieldType.HasElementType AndAlso fld.Value.FieldType.GetElementType().IsAssignableFrom(value.GetType()) Then
                            Dim arr As Array = Array.CreateInstance(fld.Value.FieldType.GetElementType(), 1)
                            arr(0) = value
                            fld.Value.SetValue(result, arr)
                        ElseIf fld.Value.FieldType.Name = "System.Object" Then
                            fld.Value.SetValue(result, value)
                        ElseIf fld.Value.FieldType Is value.GetType() Then
                            fld.Value.SetValue(result, value)
                        ElseIf GetType(IList).IsAssignableFrom(fld.Value.FieldType) Then
                            Dim list As IList = CType(Activator.CreateInstance(fld.Value.FieldType), IList)

                            If fld.Value.FieldType.IsGenericType Then
                                Dim genericArgs As Type() = fld.Value.FieldType.GetGenericArguments()

                                If genericArgs.Length <> 0 AndAlso genericArgs(0).IsAssignableFrom(valueType) AndAlso Not valueType.IsArray AndAlso Not GetType(IList).IsAssignableFrom(valueType) Then
                                    list.Add(value)
                                ElseIf genericArgs.Length <> 0 AndAlso valueType.HasElementType AndAlso genericArgs(0).IsAssignableFrom(valueType.GetElementType()) Then
                                    For Each item As Object In CType(value, IEnumerable)
                                        list.Add(item)
                                    Next
                                ElseIf genericArgs.Length <> 0 AndAlso GetType(IList).IsAssignableFrom(valueType) Then
                                    Dim allAssignable As Boolean = True

                                    For Each item As Object In CType(value, IEnumerable)
                                        If Not genericArgs(0).IsAssignableFrom(item.GetType()) Then
                                            allAssignable = False
                                            Exit For
                                        End If
                                    Next

                                    If allAssignable Then
                                        For Each item As Object In CType(value, IEnumerable)
                                            list.Add(item)
                                        Next
                                    End If
                                End If
                            ElseIf fld.Value.FieldType.HasElementType AndAlso fld.Value.FieldType.GetElementType().IsAssignableFrom(valueType) Then
                                list.Add(value)
                            ElseIf fld.Value.FieldType.HasElementType AndAlso valueType.HasElementType AndAlso fld.Value.FieldType.GetElementType().IsAssignableFrom(valueType.GetElementType()) Then
                                For Each item As Object In CType(value, IEnumerable)
                                    list.Add(item)
                                Next
                            End If

                            fld.Value.SetValue(result, list)
                        End If
                    Catch ex As Exception
                        Trace.TraceError(ex.ToString())
                    End Try
                End If
            Next

            ' Properties are copied only for arrays with a matching or assignable element type, or
            ' through the Object-name test; this value lookup sits outside the Try, unlike the
            ' field pass.
            Dim props As Dictionary(Of String, Reflection.PropertyInfo) = GetType(T).GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

            For Each prop As KeyValuePair(Of String, Reflection.PropertyInfo) In props
                If sourceValue.ContainsKey(prop.Key) Then
                    Dim value As Object = sourceValue(prop.Key)
                    Dim valueType As Type = value.GetType()

                    Try
                        If prop.Value.PropertyType.IsArray AndAlso valueType.IsArray Then
                            If prop.Value.PropertyType.GetElementType() Is valueType.GetElementType() Then
                                prop.Value.SetValue(result, value, Nothing)
                            ElseIf prop.Value.PropertyType.GetElementType().IsAssignableFrom(valueType) Then
                                prop.Value.SetValue(result, value, Nothing)
                            End If
                        ElseIf prop.Value.PropertyType.Name = "System.Object" Then
                            prop.Value.SetValue(result, value, Nothing)
                        End If
                    Catch ex As Exception
                        Trace.TraceError(ex.ToString())
                    End Try
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Dictionaries go to the overload above. Any other object has its fields and properties
        ''' copied to same-named members of T, ignoring case, but only for array members with
        ''' compatible element types or through the Object-name test.
        ''' </summary>
        Private Function ConvertTo(Of T As New)(ByVal sourceValue As Object) As T
            If TypeOf sourceValue Is Dictionary(Of String, Object) Then
                Return Me.ConvertTo(Of T)(CType(sourceValue, Dictionary(Of String, Object)))
            Else
                Dim result As New T
                Dim sourceType As Type = sourceValue.GetType()
                Dim targetFields As Dictionary(Of String, Reflection.FieldInfo) = GetType(T).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
                Dim sourceFields As Dictionary(Of String, Reflection.FieldInfo) = sourceType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

                For Each fld As KeyValuePair(Of String, Reflection.FieldInfo) In targetFields
                    If sourceFields.ContainsKey(fld.Key) Then
                        Dim sourceField As Reflection.FieldInfo = sourceFields(fld.Key)

                        Try
                            If fld.Value.FieldType.IsArray AndAlso sourceField.FieldType.IsArray Then
                                If fld.Value.FieldType.GetElementType() Is sourceField.FieldType.GetElementType() Then
                                    fld.Value.SetValue(result, sourceFields(fld.Key).GetValue(sourceValue))
                                ElseIf fld.Value.FieldType.GetElementType().IsAssignableFrom(sourceField.FieldType.GetElementType()) Then
                                    fld.Value.SetValue(result, sourceFields(fld.Key).GetValue(sourceValue))
                                End If
                            ElseIf fld.Value.FieldType.Name = "System.Object" Then
                                fld.Value.SetValue(result, sourceFields(fld.Key).GetValue(sourceValue))
                            End If
                        Catch ex As Exception
                            Trace.TraceError(ex.ToString())
                        End Try
                    End If
                Next

                Dim targetProps As Dictionary(Of String, Reflection.PropertyInfo) = GetType(T).GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
                Dim sourceProps As Dictionary(Of String, Reflection.PropertyInfo) = sourceType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

                For Each prop As KeyValuePair(Of String, Reflection.PropertyInfo) In targetProps
                    If sourceProps.ContainsKey(prop.Key) Then
                        Dim sourceProp As Reflection.PropertyInfo = sourceProps(prop.Key)

                        Try
                            If prop.Value.PropertyType.IsArray AndAlso sourceProp.PropertyType.IsArray Then
                                If prop.Value.PropertyType.GetElementType() Is sourceProp.PropertyType.GetElementType() Then
                                    prop.Value.SetValue(result, sourceProps(prop.Key).GetValue(sourceValue, Nothing), Nothing)
                                ElseIf prop.Value.PropertyType.GetElementType().IsAssignableFrom(sourceProp.PropertyType.GetElementType()) Then
                                    prop.Value.SetValue(result, sourceProps(prop.Key).GetValue(sourceValue, Nothing), Nothing)
                                End If
                            ElseIf prop.Value.PropertyType.Name = "System.Object" Then
                                prop.Value.SetValue(result, sourceProps(prop.Key).GetValue(sourceValue, Nothing), Nothing)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                Return result
            End If
        End Function

        ''' <summary>
        ''' The per-call lock is registered before the method is sent, so _in_DataArrived always
        ''' finds it. Shutdown and disconnect return at once with fixed results. Other calls wait in
        ''' one-second slices; Monitor.Wait releases the lock, letting _in_DataArrived store the
        ''' reply and pulse. If the process has ended, or this instance never started one, the call
        ''' returns ServiceUnavailable with False.
        ''' </summary>
        Private Function DoMethodCall(ByVal m As Method) As [Return]
            SyncLock _methodCallLockers
                _methodCallLockers(m.MethodID) = New Object
            End SyncLock

            SyncLock _methodCallLockers(m.MethodID)
                If _out.SlotExists Then
                    Try
                        _out.WriteData(m, False)
                    Catch ex As Exception
                        ' A failed write still counts as done for shutdown (ServiceUnavailable,
                        ' True) and disconnect (OK, True); other methods return the exception with
                        ' InternalServerError.
                        If m.MethodType = Method.Methods.ShutdownProxy Then
                            Return New [Return](GetType(Boolean), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, True)
                        End If

                        If m.MethodType = Method.Methods.DisconnectMSOnline Then
                            Return New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                        End If

                        Return New [Return](GetType(System.Exception), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(ex, CoreType))
                    End Try

                    If m.MethodType = Method.Methods.ShutdownProxy Then
                        Return New [Return](GetType(Boolean), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, True)
                    End If

                    If m.MethodType = Method.Methods.DisconnectMSOnline Then
                        Return New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                    End If

                    ' Wait until the MSOL proxy sends the result back, or its process has ended
                    Do While Not Threading.Monitor.Wait(_methodCallLockers(m.MethodID), 1000)
                        If Not ProcessExists() Then
                            Return New [Return](GetType(Boolean), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, False)
                        End If
                    Loop

                    ' The lock entry is removed before the reply is read, and the reply is removed
                    ' as it is taken, so no entry for this MethodID remains afterwards.
                    SyncLock _methodCallLockers
                        _methodCallLockers.Remove(m.MethodID)
                    End SyncLock

                    SyncLock _methodCallReturns
                        Dim result As [Return] = _methodCallReturns(m.MethodID)
                        _methodCallReturns.Remove(m.MethodID)
                        Return result
                    End SyncLock
                End If

                If m.MethodType = Method.Methods.ShutdownProxy Then
                    Return New [Return](GetType(Boolean), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, True)
                End If

                ' When the MSOL process's slot is gone, nothing is sent and the call fails with
                ' ServiceUnavailable.
                Return New [Return](GetType(Boolean), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, False)
            End SyncLock
        End Function

        ''' <summary>
        ''' The reply is stored before Pulse, and both happen under the per-call lock, so the woken
        ''' DoMethodCall always finds it. A reply whose OriginalMethodID has no lock entry makes the
        ''' lookup throw, and it is logged and dropped; data that is not a Return is only warned
        ''' about.
        ''' </summary>
        Private Sub _in_DataArrived(ByVal Data() As Byte) Handles _in.DataArrived
            Try
                Dim thawedData As Object = FZ.Thaw(Data)

                If TypeOf thawedData Is [Return] Then
                    Dim ret As [Return] = CType(thawedData, [Return])

                    SyncLock _methodCallLockers(ret.OriginalMethodID)
                        SyncLock _methodCallReturns
                            _methodCallReturns(ret.OriginalMethodID) = ret
                        End SyncLock

                        Threading.Monitor.Pulse(_methodCallLockers(ret.OriginalMethodID))
                    End SyncLock
                Else
                    Trace.TraceWarning("Data arrived from MSOL proxy, but the data was not a 'Return' type.")
                End If
            Catch ex As Exception
                Trace.TraceError(ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Passes this client's SessionID and the exited process's ID to the module handler, which
        ''' removes the client from both MSOL maps.
        ''' </summary>
        Private Sub _msolProcess_Exited(ByVal sender As Object, ByVal e As EventArgs) Handles _msolProcess.Exited
            RaiseEvent MSOLProcessExited(SessionID, _msolProcess.Id)
        End Sub
    End Class

#End Region

End Module
End Namespace
