' Watches one Windows service on a local or remote host and raises ServiceStatusChanged when the
' service stops, restarts, or the watch itself fails, and also defines serializable containers for
' Exchange server, database, store, storage group, policy and migration-statistics data. The
' ServiceWatcher constructor checks its inputs, opens a ServiceController, requires the service to
' be Running, and then starts two background threads. Those threads share the controller, the
' _Stop flag and one monitoring flag each. Dispose sets _Stop, waits until both flags clear, and
' then releases the controller. Ex2010Database reads values from a caller-supplied dictionary with
' a default for each key, and EXServerInfo matches version text against regular-expression
' patterns to classify the server.
Imports System.DirectoryServices
Imports System.ServiceProcess
Imports System.Threading

#Region " EllerixADHelper Class "
Partial Public Class EllerixADHelperClass
    Partial Public Class EllerixADHelper
        Partial Public Class ServiceWatcher
            Implements IDisposable
            ''' <summary>
            ''' Status passed to ServiceStatusChanged: Stopped comes from the stop watcher,
            ''' ReStarted from the restart watcher, and WatchError from either thread when it cannot
            ''' start its loop or the loop throws while no shutdown is under way. The values are
            ''' explicit, so no member has the value 2.
            ''' </summary>
            Public Enum ServiceStatus
                Stopped = 1
                ReStarted = 3
                WatchError = 10
            End Enum
            ''' <summary>
            ''' MSExchangeIS takes the implicit value 2, following MSExchangeRPC = 1.
            ''' </summary>
            Public Enum ExchServices
                MSExchangeRPC = 1
                MSExchangeIS
            End Enum
            ''' <summary>
            ''' Cooperative shutdown flag. Both watcher threads read it at the top of each loop pass
            ''' and after each wait. Dispose sets it to True, and the constructor resets it before
            ''' starting the threads.
            ''' </summary>
            Private _Stop As Boolean = False
            ''' <summary>
            ''' True while the stop watcher is inside its wait-for-Stopped cycle. Dispose spins
            ''' until this flag and _MonitoringForReStarts are both False, so every exit path of
            ''' MonitorServiceforStop clears it.
            ''' </summary>
            Private _MonitoringForStops As Boolean = False
            ''' <summary>
            ''' True while the restart watcher is inside its wait-for-StartPending cycle. It is
            ''' cleared on every exit path of MonitorServiceforRestart so that Dispose can finish.
            ''' </summary>
            Private _MonitoringForReStarts As Boolean = False
            ''' <summary>
            ''' Saved only after the controller has been created, and reported as the first argument
            ''' of ServiceStatusChanged.
            ''' </summary>
            Private _ServiceName As String = String.Empty
            ''' <summary>
            ''' "." means the local machine. StatusChanged reports it as "LocalHost" and passes any
            ''' other host name through unchanged.
            ''' </summary>
            Private _HostName As String = String.Empty
            ''' <summary>
            ''' Throws NotSupportedException when the service name or host is Nothing or empty. Host
            ''' defaults to ".". The service must already be Running, otherwise
            ''' ServiceNotRunningException is thrown and no thread is started.
            ''' </summary>
            Public Sub New(ByVal ServiceName As String, Optional ByVal Host As String = ".")
                If String.IsNullOrEmpty(ServiceName) Then
                    Throw New NotSupportedException("The name of the service to monitor must be specifyed")
                End If
                If String.IsNullOrEmpty(Host) Then
                    Throw New NotSupportedException("The host to monitor must be specifyed")
                End If
                ' Creation and the first Refresh sit inside a Try so that a failure to reach the
                ' host or find the service disposes whatever controller exists before the
                ' exception is rethrown to the caller.
                Try
                    _SvcMgr = New ServiceController(ServiceName, Host)
                    _HostName = Host
                    _ServiceName = ServiceName
                    ' Forces a fresh status read from the service manager so that the Running
                    ' check below reflects the current state and not a cached one.
                    _SvcMgr.Refresh()
                Catch ex As Exception
                    ' Errors during cleanup are swallowed so that the original failure is the one
                    ' rethrown. One such case is _SvcMgr never being assigned because the
                    ' constructor call itself threw.
                    Try
                        _SvcMgr.Dispose()
                        _SvcMgr = Nothing
                    Catch e As Exception

                    End Try
                    Throw ex
                End Try
                ' Only Running passes this check. StartPending, Paused, Stopped and every other
                ' state reject the watcher.
                If Not _SvcMgr.Status = ServiceControllerStatus.Running Then
                    Throw New ServiceNotRunningException( _
                        "The " & _ServiceName & _
                        " service is not in a running state on server '" & ServiceHost & _
                        "'. This service is required to continue operations. " & _
                        "Please make sure this service is running and try again.")
                End If
                ' The restart watcher starts before the stop watcher. Each thread is named after
                ' the service, for example "SVC_StopWatcher_Spooler" for a service named Spooler,
                ' which makes them easy to find in a debugger.
                Try
                    ' Keeps references to both watcher threads. Dispose clears the list and sets
                    ' it to Nothing.
                    _RunningThreads = New List(Of Thread)
                    _Stop = False
                    Dim Restart As New Thread(AddressOf MonitorServiceforRestart)
                    Restart.Name = "SVC_ReStartWatcher_" & ServiceName
                    ' SetApartmentState must be called before Start, otherwise the runtime throws,
                    ' so the order of these lines matters.
                    Restart.SetApartmentState(ApartmentState.STA)
                    Restart.Start()
                    _RunningThreads.Add(Restart)
                    Dim [Stop] As New Thread(AddressOf MonitorServiceforStop)
                    [Stop].Name = "SVC_StopWatcher_" & ServiceName
                    [Stop].SetApartmentState(ApartmentState.STA)
                    [Stop].Start()
                    _RunningThreads.Add([Stop])
                Catch ex As Exception
                    ' Same cleanup as above: the controller is disposed and set to Nothing, errors
                    ' during cleanup are ignored, and the exception that stopped thread setup is
                    ' rethrown.
                    Try
                        _SvcMgr.Dispose()
                        _SvcMgr = Nothing
                    Catch e As Exception

                    End Try
                    Throw ex
                End Try
            End Sub
            ''' <summary>
            ''' Raises the event on whichever watcher thread called it, so handlers run on that
            ''' background thread and not on the thread that created the watcher. IIf evaluates both
            ''' branches, which does no harm here because both are plain values.
            ''' </summary>
            Private Sub StatusChanged(ByVal status As ServiceStatus)
                RaiseEvent ServiceStatusChanged(_ServiceName, IIf(_HostName = ".", "LocalHost", _HostName), status)
            End Sub
            ''' <summary>
            ''' Handler signature. OnHost receives "LocalHost" instead of "." for the local machine.
            ''' </summary>
            Public Delegate Sub ServiceStatusChangedEventHandler(ByVal ServiceName As String, ByVal OnHost As String, ByVal Status As ServiceStatus)
            ''' <summary>
            ''' Thread body. While the service is Running, it waits up to 5 seconds for
            ''' StartPending. If that state is seen, it raises ReStarted. If the wait times out,
            ''' WaitForStatus throws, the inner Catch swallows the exception, and the loop waits
            ''' again. While the service is in any other state, the loop only refreshes its status
            ''' until the service is Running again.
            ''' </summary>
            Private Sub MonitorServiceforRestart()
                ' Without a controller there is nothing to watch. Unless a shutdown is already
                ' under way, the failure is reported as WatchError.
                If _SvcMgr Is Nothing AndAlso Not _Stop Then
                    _MonitoringForReStarts = False
                    StatusChanged(ServiceStatus.WatchError)
                ElseIf _SvcMgr Is Nothing Then
                    _MonitoringForReStarts = False
                    Exit Sub
                Else
                    Try
                    ' Each pass lasts at most about 5 seconds while the service is Running, which
                    ' bounds how long Dispose waits after setting _Stop.
                    Do Until _Stop
                        If _SvcMgr.Status = ServiceControllerStatus.Running Then
                            _MonitoringForReStarts = True
                            Try
                                ' ReStarted is raised only when StartPending is seen during one of
                                ' these waits. For example, if a stop and start complete inside
                                ' one 5-second window, WaitForStatus may observe StartPending and
                                ' the event fires. If the service stays Stopped past the timeout,
                                ' the Refresh branch takes over until it is Running again.
                                _SvcMgr.WaitForStatus(ServiceControllerStatus.StartPending, New System.TimeSpan(0, 0, 5))
                                _MonitoringForReStarts = False
                                StatusChanged(ServiceStatus.ReStarted)
                                ' _Stop is checked after raising the event because Dispose may
                                ' have been called while the handler was running.
                                If _Stop Then
                                    _MonitoringForReStarts = False
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                ' A timeout, or any other error from the wait, ends the thread
                                ' only when shutdown has been requested. Otherwise the loop simply
                                ' tries again.
                                If _Stop Then
                                    _MonitoringForReStarts = False
                                    Exit Sub
                                End If
                            End Try
                        Else
                            ' After a restart the status is StartPending, so this branch re-reads
                            ' the status with no delay until it returns to Running.
                            _SvcMgr.Refresh()
                        End If
                    Loop
                    Catch e As Exception
                        _MonitoringForReStarts = False
                        If Not _Stop Then
                            StatusChanged(ServiceStatus.WatchError)
                        End If
                        Exit Sub
                    End Try
                    ' Reached when the loop ends normally because _Stop became True.
                    _MonitoringForReStarts = False
                End If
            End Sub
            ''' <summary>
            ''' Thread body that mirrors the restart watcher. While the service is Running or
            ''' StopPending, it waits up to 5 seconds for Stopped and raises Stopped when that state
            ''' is reached. In other states it only refreshes the status until the service is
            ''' running or stopping again, so one stop produces one Stopped event.
            ''' </summary>
            Private Sub MonitorServiceforStop()
                If _SvcMgr Is Nothing AndAlso Not _Stop Then
                    _MonitoringForStops = False
                    StatusChanged(ServiceStatus.WatchError)
                ElseIf _SvcMgr Is Nothing Then
                    _MonitoringForStops = False
                    Exit Sub
                Else
                    Try
                    Do Until _Stop
                        ' StopPending is included so that a stop already under way when the loop
                        ' checks is still caught by the wait that follows.
                        If _SvcMgr.Status = ServiceControllerStatus.Running OrElse _SvcMgr.Status = ServiceControllerStatus.StopPending Then
                            _MonitoringForStops = True
                            Try
                                ' On timeout WaitForStatus throws, and the Catch below turns that
                                ' into another pass of the loop unless shutdown was requested.
                                _SvcMgr.WaitForStatus(ServiceControllerStatus.Stopped, New System.TimeSpan(0, 0, 5))
                                _MonitoringForStops = False
                                StatusChanged(ServiceStatus.Stopped)
                                If _Stop Then
                                    _MonitoringForStops = False
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                ' When _Stop is set, the flag is cleared before exiting so that
                                ' the spin loop in Dispose can finish.
                                If _Stop Then
                                    _MonitoringForStops = False
                                    Exit Sub
                                End If
                            End Try
                        Else
                            ' Once the service has stopped, this re-reads the status until the
                            ' service is Running or StopPending again, and only then does the next
                            ' wait begin.
                            _SvcMgr.Refresh()
                        End If
                    Loop
                    Catch e As Exception
                        _MonitoringForStops = False
                        If Not _Stop Then
                            StatusChanged(ServiceStatus.WatchError)
                        End If
                        Exit Sub
                    End Try
                    _MonitoringForStops = False
                End If
            End Sub
            ''' <summary>
            ''' Set at the end of Dispose(Boolean) whether or not cleanup succeeded, so a second
            ''' Dispose call does nothing.
            ''' </summary>
            Private disposedValue As Boolean = False        ' To detect redundant calls

            ' IDisposable
            Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
                ' The order matters. _Stop is set first, then this method waits for both watcher
                ' threads to leave their wait cycles, and only then closes the controller they are
                ' still reading. Each wait lasts at most 5 seconds, so this call can block for
                ' roughly that long.
                If Not Me.disposedValue Then
                    If disposing Then
                        Try
                            _Stop = True
                            ' Polls every 10 milliseconds rather than joining the threads. It
                            ' returns as soon as both monitoring flags are False.
                            Do While (_MonitoringForReStarts OrElse _MonitoringForStops)
                                Thread.Sleep(10)
                            Loop
                            ' Close and Dispose release the handle to the service manager. Any
                            ' exception here, or from clearing the thread list, is swallowed by
                            ' the surrounding Catch.
                            _SvcMgr.Close()
                            _SvcMgr.Dispose()
                            _SvcMgr = Nothing
                            _RunningThreads.Clear()
                            _RunningThreads = Nothing
                        Catch e As Exception

                        End Try
                    End If
                End If
                ' Outside both If blocks, so this is also reached when disposing is False and no
                ' cleanup ran.
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Public Overloads Sub Dispose() Implements IDisposable.Dispose
                ' Runs the managed cleanup and then tells the garbage collector that finalization
                ' is not needed for this instance.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class

        ''' <summary>
        ''' Serializable record of one mailbox migration: item counts before and after, bytes moved,
        ''' start and end times, throughput and file locations. It holds only public fields with no
        ''' logic, so values are whatever the code that fills it assigns.
        ''' </summary>
        <Serializable()> Public Class MigStats
            Public BatchGUID As Guid
            Public SourceOrgGuid As String
            Public TargetOrgGuid As String
            Public SourceUserDN As String
            Public TargetUserDN As String
            Public BatchName As String
            Public Email As String
            Public DisplayName As String
            ''' <summary>
            ''' The counts come in pairs taken before and after the migration (TotalSourceItems and
            ''' TotalSourceItemsAfter, TotalTargetItems and TotalTargetItemsAfter), so comparing
            ''' each pair shows the change.
            ''' </summary>
            Public TotalSourceItems As Long
            Public TotalSourceItemsAfter As Long
            Public TotalTargetItems As Long
            Public TotalTargetItemsAfter As Long
            Public TotalSize As Long
            Public ItemsMigrated As Long
            Public ItemsSkipped As Long
            Public BytesMigrated As Long
            Public MigStarted As DateTime
            Public MigEnded As DateTime
            ''' <summary>
            ''' Durations are kept as text beside the DateTime start and end values, so they are not
            ''' recalculated from those values here.
            ''' </summary>
            Public MigrationDuration As String
            Public MapiStart As DateTime
            Public MapiStop As DateTime
            Public MapiDuration As String
            Public KbitsSec As Single
            Public MessageSec As Single
            Public MigrationState As String
            Public BatchPath As String
            Public Isbackground As Boolean
            Public IsDryRun As Boolean
            Public DetailFilePath As String
            ''' <summary>
            ''' One declaration line that creates three separate String fields.
            ''' </summary>
            Public SourceExSvr, TargetDataBase, TargetExchServer As String
            ''' <summary>
            ''' Both total-seconds values are declared as String, not as a number type.
            ''' </summary>
            Public MigDurationTotalSec, MapiDurationTotalSec As String
            Public MaxBps As Double
            Public AVgBPs As Double
            Public LogFileName As String
            ''' <summary>
            ''' Starts as False, so a record is only marked failed when a caller sets this
            ''' explicitly.
            ''' </summary>
            Public IsFailedStat As Boolean = False
            ''' <summary>
            ''' Starts as an empty string rather than Nothing, so string calls on a new instance do
            ''' not fail.
            ''' </summary>
            Public LocalQueueFileName As String = String.Empty
            Public TargetUserADGUID As Guid
        End Class

        ''' <summary>
        ''' Read-only view over a dictionary of database attributes supplied by the caller. Each
        ''' typed property looks up one key and falls back to its own default when the key is
        ''' absent. The class stores the reference that was passed in, so later changes the caller
        ''' makes to that dictionary show through.
        ''' </summary>
        <Serializable()> Public Class Ex2010Database
            ''' <summary>
            ''' Keyed by attribute name, such as "Mounted" or "Server", with values held as Object.
            ''' Most getters below return their default when this is Nothing.
            ''' </summary>
            Private _Data As Dictionary(Of String, Object)
            Public ReadOnly Property KeyNames() As Dictionary(Of String, Object).KeyCollection
                Get
                    ' Returns the live key collection of the stored dictionary, not a copy.
                    KeyNames = _Data.Keys
                End Get
            End Property
            ''' <summary>
            ''' Returns the stored value converted to String through late-bound conversion, or the
            ''' text "Unknown" when the key is absent.
            ''' </summary>
            Public ReadOnly Property AvailableNewMailboxSpace() As String
                Get
                    If _Data.ContainsKey("AvailableNewMailboxSpace") Then
                        AvailableNewMailboxSpace = _Data.Item("AvailableNewMailboxSpace")
                    Else
                        AvailableNewMailboxSpace = "Unknown"
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Not backed by the dictionary. It is a plain array that callers set, and it is
            ''' Nothing until they do.
            ''' </summary>
            Private _TargetServerAddresses() As String = Nothing
            Property TargetServerAddresses() As String()
                Get
                    Return _TargetServerAddresses
                End Get
                Set(ByVal value As String())
                    _TargetServerAddresses = value
                End Set
            End Property
            ''' <summary>
            ''' A database qualifies unless a key that is present disqualifies it. Missing keys
            ''' never rule a database out. For example, a dictionary holding only Mounted = True and
            ''' IsValid = True gives True, while adding IsExcludedFromProvisioning = True gives
            ''' False. Each comparison converts the stored Object to Boolean through late binding.
            ''' </summary>
            Public ReadOnly Property CanBeUsedAsAutoSeletedMailboxDataBase() As Boolean
                Get
                    If _Data.ContainsKey("IsPublicFolderDatabase") Then
                        If _Data.Item("IsPublicFolderDatabase") = True Then
                            Return False
                        End If
                    End If
                    If _Data.ContainsKey("IsMailboxDatabase") Then
                        If _Data.Item("IsMailboxDatabase") = False Then
                            Return False
                        End If
                    End If
                    If _Data.ContainsKey("IsValid") Then
                        If _Data.Item("IsValid") = False Then
                            Return False
                        End If
                    End If
                    If _Data.ContainsKey("IsExcludedFromProvisioning") Then
                        If _Data.Item("IsExcludedFromProvisioning") = True Then
                            Return False
                        End If
                    End If
                    If _Data.ContainsKey("IsSuspendedFromProvisioning") Then
                        If _Data.Item("IsSuspendedFromProvisioning") = True Then
                            Return False
                        End If
                    End If
                    If _Data.ContainsKey("Mounted") Then
                        If _Data.Item("Mounted") = False Then
                            Return False
                        End If
                    End If
                    Return True
                End Get
            End Property
            ''' <summary>
            ''' The value's ToString, or an empty string when the key is absent or no dictionary was
            ''' given.
            ''' </summary>
            Public ReadOnly Property RpcClientAccessServer() As String
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("RpcClientAccessServer") Then
                            RpcClientAccessServer = _Data("RpcClientAccessServer").ToString()
                        Else
                            RpcClientAccessServer = String.Empty
                        End If
                    Else
                        RpcClientAccessServer = String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Same lookup pattern, read from the "Server" key.
            ''' </summary>
            Public ReadOnly Property Server() As String
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("Server") Then
                            Server = _Data("Server").ToString()
                        Else
                            Server = String.Empty
                        End If
                    Else
                        Server = String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Same lookup pattern, read from the "MountedOnServer" key.
            ''' </summary>
            Public ReadOnly Property MountedOnServer() As String
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("MountedOnServer") Then
                            MountedOnServer = _Data("MountedOnServer").ToString()
                        Else
                            MountedOnServer = String.Empty
                        End If
                    Else
                        MountedOnServer = String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Defaults to False when the key is absent or no dictionary was given.
            ''' </summary>
            Public ReadOnly Property CircularLoggingEnabled() As Boolean
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("CircularLoggingEnabled") Then
                            CircularLoggingEnabled = _Data("CircularLoggingEnabled")
                        Else
                            CircularLoggingEnabled = False
                        End If
                    Else
                        CircularLoggingEnabled = False
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Read from the "DistinguishedName" key, with an empty string as the fallback.
            ''' </summary>
            Public ReadOnly Property Dn() As String
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("DistinguishedName") Then
                            Dn = _Data("DistinguishedName").ToString
                        Else
                            Dn = String.Empty
                        End If
                    Else
                        Dn = String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Read from "IsPublicFolderDatabase", the same key that
            ''' CanBeUsedAsAutoSeletedMailboxDataBase checks. The default is False.
            ''' </summary>
            Public ReadOnly Property IsPublicFolderDB() As Boolean
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("IsPublicFolderDatabase") Then
                            IsPublicFolderDB = _Data("IsPublicFolderDatabase")
                        Else
                            IsPublicFolderDB = False
                        End If
                    Else
                        IsPublicFolderDB = False
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Unlike most flags here, this one defaults to True, so a dictionary without a
            ''' "Mounted" key reports the database as mounted.
            ''' </summary>
            Public ReadOnly Property IsMounted() As Boolean
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("Mounted") Then
                            IsMounted = _Data("Mounted")
                        Else
                            IsMounted = True
                        End If
                    Else
                        IsMounted = True
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Read from the "MountAtStartup" key. It also defaults to True when the key is absent.
            ''' </summary>
            Public ReadOnly Property IsMountedAtStartup() As Boolean
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("MountAtStartup") Then
                            IsMountedAtStartup = _Data("MountAtStartup")
                        Else
                            IsMountedAtStartup = True
                        End If
                    Else
                        IsMountedAtStartup = True
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Read from the "Name" key, with an empty string as the fallback.
            ''' </summary>
            Public ReadOnly Property Name() As String
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("Name") Then
                            Name = _Data("Name").ToString
                        Else
                            Name = String.Empty
                        End If
                    Else
                        Name = String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Defaults to False when the key is absent or no dictionary was given.
            ''' </summary>
            Public ReadOnly Property BackupInProgress() As Boolean
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("BackupInProgress") Then
                            BackupInProgress = _Data("BackupInProgress")
                        Else
                            BackupInProgress = False
                        End If
                    Else
                        BackupInProgress = False
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Read from the "ExchangeLegacyDN" key, with an empty string as the fallback.
            ''' </summary>
            Public ReadOnly Property LegDN() As String
                Get
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey("ExchangeLegacyDN") Then
                            LegDN = _Data("ExchangeLegacyDN").ToString
                        Else
                            LegDN = String.Empty
                        End If
                    Else
                        LegDN = String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Generic lookup. It returns Nothing for an empty key, a missing dictionary or an
            ''' absent key, so callers cannot tell a stored Nothing apart from a key that is
            ''' missing. Key matching follows whatever comparer the caller's dictionary uses.
            ''' </summary>
            Public Function GetValue(ByVal Key As String) As Object
                If String.IsNullOrEmpty(Key) Then
                    Return Nothing
                Else
                    If Not _Data Is Nothing Then
                        If _Data.ContainsKey(Key) Then
                            Return _Data(Key)
                        Else
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If
                End If
            End Function
            ''' <summary>
            ''' Accepts any dictionary, including Nothing. In that case the guarded getters return
            ''' their defaults.
            ''' </summary>
            Public Sub New(ByVal Data As Dictionary(Of String, Object))
                _Data = Data
            End Sub

        End Class
        ''' <summary>
        ''' Serializable description of one server: role flags, names, directory paths and version
        ''' text. Only IsExchangeSP1OrHigher computes anything, and every other member is a stored
        ''' value that starts as False or an empty string.
        ''' </summary>
        <Serializable()> Public Class EX2010Server
            Private _IsCASServer As Boolean = False
            Private _IsMailBoxServer As Boolean = False
            Private _IsE14OrLater As Boolean = False
            Private _IsUMServer As Boolean = False
            Private _IsHUBTransport As Boolean = False
            Private _ServerName As String = ""
            Private _FQDN As String = ""
            Private _MemberofADDomain As String = ""
            Private _MemberofADSite As String = ""
            Private _LegDN As String = ""
            Private _DN As String = ""
            Private _IsValid As Boolean = False
            Private _ServerEdition As String = ""
            Private _AdminDisplayVersion As String = ""
            Public ReadOnly Property IsExchangeSP1OrHigher() As Boolean
                Get
                    ' Returns False unless the "UseMAPIFastCopyOnEx2010Sp1" setting reads True.
                    ' When it does, the version text is split on "." and the second piece is
                    ' tested. For example, "Version 14.1 (Build 218.15)" gives "1 (Build 218",
                    ' which does not start with "0", so the result is True. "Version 14.0 (Build
                    ' 639.21)" gives "0 (Build 639", so the result is False.
                    If HelperClass.ObtainAppSetting("UseMAPIFastCopyOnEx2010Sp1", HelperClass.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
                        If Not String.IsNullOrEmpty(_AdminDisplayVersion) Then
                            If _AdminDisplayVersion.Contains(".") Then
                                Dim VersionInfoContent() As String = Split(_AdminDisplayVersion, ".")
                                If Not VersionInfoContent Is Nothing Then
                                    If VersionInfoContent.Length > 1 Then
                                        If VersionInfoContent(1).StartsWith("0") Then
                                            Return False
                                        Else
                                            Return True
                                        End If
                                    Else
                                        Return False
                                    End If
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End Get
            End Property
            Public Property IsCASServer() As Boolean
                Get
                    Return _IsCASServer
                End Get
                Set(ByVal value As Boolean)
                    _IsCASServer = value
                End Set
            End Property
            Public Property IsMailboxServer() As Boolean
                Get
                    Return _IsMailBoxServer
                End Get
                Set(ByVal value As Boolean)
                    _IsMailBoxServer = value
                End Set
            End Property
            Public Property IsE14iorLaterServer() As Boolean
                Get
                    Return _IsE14OrLater
                End Get
                Set(ByVal value As Boolean)
                    _IsE14OrLater = value
                End Set
            End Property
            Public Property IsUMServer() As Boolean
                Get
                    Return _IsUMServer
                End Get
                Set(ByVal value As Boolean)
                    _IsUMServer = value
                End Set
            End Property
            Public Property IsHUBTransport() As Boolean
                Get
                    ' Returns by assigning to the property name, which has the same effect as the
                    ' Return statements used elsewhere.
                    IsHUBTransport = _IsHUBTransport
                End Get
                Set(ByVal value As Boolean)
                    _IsHUBTransport = value
                End Set
            End Property
            Public Property ServerName() As String
                Get
                    Return _ServerName
                End Get
                Set(ByVal value As String)
                    _ServerName = value
                End Set
            End Property
            Public Property FQDN() As String
                Get
                    Return _FQDN
                End Get
                Set(ByVal value As String)
                    _FQDN = value
                End Set
            End Property
            Public Property MemberofADDomain() As String
                Get
                    Return _MemberofADDomain
                End Get
                Set(ByVal value As String)
                    _MemberofADDomain = value
                End Set
            End Property
            Public Property MemberofADSite() As String
                Get
                    Return _MemberofADSite
                End Get
                Set(ByVal value As String)
                    _MemberofADSite = value
                End Set
            End Property
            Public Property LegDN() As String
                Get
                    Return _LegDN
                End Get
                Set(ByVal value As String)
                    _LegDN = value
                End Set
            End Property
            Public Property DN() As String
                Get
                    Return _DN
                End Get
                Set(ByVal value As String)
                    _DN = value
                End Set
            End Property
            Public Property IsValid() As Boolean
                Get
                    Return _IsValid
                End Get
                Set(ByVal value As Boolean)
                    _IsValid = value
                End Set
            End Property
            ''' <summary>
            ''' The property name is spelled ServerEdititon while the field is _ServerEdition, so
            ''' callers must use the property name as written.
            ''' </summary>
            Public Property ServerEdititon() As String
                Get
                    Return _ServerEdition
                End Get
                Set(ByVal value As String)
                    _ServerEdition = value
                End Set
            End Property
            ''' <summary>
            ''' Source text for IsExchangeSP1OrHigher. An empty or dot-free value makes that check
            ''' return False.
            ''' </summary>
            Public Property AdminDisplayVersion() As String
                Get
                    Return _AdminDisplayVersion
                End Get
                Set(ByVal value As String)
                    _AdminDisplayVersion = value
                End Set
            End Property

        End Class
        ''' <summary>
        ''' Serializable record of a server read from the directory, plus version tests.
        ''' ServerIs2000 through ServerIs2010 load their regular-expression patterns from settings,
        ''' while 2013, 2016 and 2019 use fixed patterns. Each test returns True as soon as any
        ''' pattern matches VersionInformation, ignoring case.
        ''' </summary>
        <Serializable()> Public Class EXServerInfo
            Private _ServerName As String
            Private _LegacyExchangeDn As String
            Private _distinguishedName As String
            Private _VersionInformation As String
            Private _Installed As String
            ''' <summary>
            ''' Filled by the constructor from EnumAndConstant.GetOEMStatus.
            ''' </summary>
            Private _IsOem As Boolean = False
            Private _NetworkAddress() As String
            Private _lDAPPath As String
            Private _ServerSite As String
            ''' <summary>
            ''' Role information is held as a single Integer.
            ''' </summary>
            Private _ServerRoles As Integer
            Public Property ServerRoles() As Integer
                Get
                    Return _ServerRoles
                End Get
                Set(ByVal value As Integer)
                    _ServerRoles = value
                End Set
            End Property
            Public Property ServerSite() As String
                Get
                    Return _ServerSite
                End Get
                Set(ByVal value As String)
                    _ServerSite = value
                End Set
            End Property
            ''' <summary>
            ''' The array reference is stored and returned as given.
            ''' </summary>
            Public Property NetworkAddress() As String()
                Get
                    Return _NetworkAddress
                End Get
                Set(ByVal value As String())
                    _NetworkAddress = value
                End Set
            End Property
            Public Property LDAPPath() As String
                Get
                    Return _lDAPPath
                End Get
                Set(ByVal value As String)
                    _lDAPPath = value
                End Set
            End Property
            Public Property ServerName() As String
                Get
                    Return _ServerName
                End Get
                Set(ByVal value As String)
                    _ServerName = value
                End Set
            End Property
            Public Property LegacyExchangeDN() As String
                Get
                    Return _LegacyExchangeDn
                End Get
                Set(ByVal value As String)
                    _LegacyExchangeDn = value
                End Set
            End Property
            Public Property DistinguishedName() As String
                Get
                    Return _distinguishedName
                End Get
                Set(ByVal value As String)
                    _distinguishedName = value
                End Set
            End Property
            Public Property VersionInformation() As String
                Get
                    Return _VersionInformation
                End Get
                Set(ByVal value As String)
                    _VersionInformation = value
                End Set
            End Property
            Public Property Installed() As String
                Get
                    Return _Installed
                End Get
                Set(ByVal value As String)
                    _Installed = value
                End Set
            End Property
            ''' <summary>
            ''' Reads "Ex2000ServerPatterns" as a string array. Nothing gives False. Regex.IsMatch
            ''' throws ArgumentNullException if VersionInformation has not been set.
            ''' </summary>
            Public Function ServerIs2000() As Boolean
                Dim Patterns() As String = HelperClass.ObtainAppSetting("Ex2000ServerPatterns", HelperClass.AppSettingType.COMPLEXTYPE, "Control", False, "")
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            ''' <summary>
            ''' Same test as ServerIs2000, using the "Ex2003ServerPatterns" setting.
            ''' </summary>
            Public Function ServerIs2003() As Boolean
                Dim Patterns() As String = HelperClass.ObtainAppSetting("Ex2003ServerPatterns", HelperClass.AppSettingType.COMPLEXTYPE, "Control", False, "")
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            ''' <summary>
            ''' Same test, using the "Ex2007ServerPatterns" setting.
            ''' </summary>
            Public Function ServerIs2007() As Boolean
                Dim Patterns() As String = HelperClass.ObtainAppSetting("Ex2007ServerPatterns", HelperClass.AppSettingType.COMPLEXTYPE, "Control", False, "")
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            ''' <summary>
            ''' Same test, using the "Ex2010ServerPatterns" setting.
            ''' </summary>
            Public Function ServerIs2010() As Boolean
                Dim Patterns() As String = HelperClass.ObtainAppSetting("Ex2010ServerPatterns", HelperClass.AppSettingType.COMPLEXTYPE, "Control", False, "")
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            Public Function ServerIs2013() As Boolean
                ' The pattern is a regular expression, so the "." matches any character, and it
                ' matches anywhere in the text. "Version 15.0 (Build 1497.2)" matches, and so
                ' would "Version 15.05".
                Dim Patterns() As String = {"Version 15.0"}
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            Public Function ServerIs2016() As Boolean
                ' Fixed pattern. For example, "Version 15.1 (Build 2507.6)" matches here but not
                ' in ServerIs2013, because the character after "15." differs.
                Dim Patterns() As String = {"Version 15.1"}
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            Public Function ServerIs2019() As Boolean
                ' Fixed pattern, tested the same way as the two methods above.
                Dim Patterns() As String = {"Version 15.2"}
                If Patterns Is Nothing Then
                    Return False
                Else
                    For Each Pattern As String In Patterns
                        If System.Text.RegularExpressions.Regex.IsMatch(_VersionInformation, Pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Return True
                        End If
                    Next
                    Return False
                End If
            End Function
            ''' <summary>
            ''' The only work done at construction is reading the OEM status. Every other field
            ''' stays Nothing until it is assigned.
            ''' </summary>
            Public Sub New()
                _IsOem = EnumAndConstant.GetOEMStatus
            End Sub
        End Class
        ''' <summary>
        ''' Serializable holder for a storage group's name, distinguished name, circular-logging
        ''' flag and install text.
        ''' </summary>
        <Serializable()> Public Class EXStorageGroup
            Public Sub New()
            End Sub
            Private _StorageGroupName As String
            Private _StorageGroupDistinguishedName As String
            Private _StorageGroupCircularLoggingEnabled As Boolean
            Private _StorageGroupInstalled As String

            Public Property StorageGroupName() As String
                Get
                    Return _StorageGroupName
                End Get
                Set(ByVal value As String)
                    _StorageGroupName = value
                End Set
            End Property
            Public Property StorageGroupDN() As String
                Get
                    Return _StorageGroupDistinguishedName
                End Get
                Set(ByVal value As String)
                    _StorageGroupDistinguishedName = value
                End Set
            End Property
            ''' <summary>
            ''' Stores a Boolean but exposes it as String. Setting "True" or "False" works, but
            ''' other text such as "yes" throws InvalidCastException. Reading returns "True" or
            ''' "False".
            ''' </summary>
            Public Property StorageGroupCircularLoggingEnabled() As String
                Get
                    Return _StorageGroupCircularLoggingEnabled
                End Get
                Set(ByVal value As String)
                    _StorageGroupCircularLoggingEnabled = value
                End Set
            End Property
            Public Property StorageGroupInstalled() As String
                Get
                    Return _StorageGroupInstalled
                End Get
                Set(ByVal value As String)
                    _StorageGroupInstalled = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Serializable description of a mailbox store, with quota limits in KB and an optional
        ''' live directory entry.
        ''' </summary>
        <Serializable()> Public Class EXStore
            Private _LegacyExchangeDn As String
            Private _DistinguishedName As String
            Private _Name As String
            Private _Installed As String
            Private _DatabaseOffline As Boolean
            ''' <summary>
            ''' The three quota limits start at 0 and are exposed unchanged through their
            ''' properties.
            ''' </summary>
            Private _IssueWarningLimitKB As Long = 0
            Private _ProhibitSendLimitKB As Long = 0
            Private _ProhibitSendAndReceiveLimitKB As Long = 0
            Private _msExchOwningServer As String
            ''' <summary>
            ''' Marked NonSerialized, so this field is Nothing after a round trip through
            ''' serialization. Only the plain fields survive.
            ''' </summary>
            <NonSerialized()> Public DirectoryEntry As DirectoryEntry
            Property MsExchOwningServer() As String
                Get
                    Return _msExchOwningServer
                End Get
                Set(ByVal value As String)
                    _msExchOwningServer = value
                End Set
            End Property
            Property IssueWarningLimitKB() As Long
                Get
                    Return _IssueWarningLimitKB
                End Get
                Set(ByVal value As Long)
                    _IssueWarningLimitKB = value
                End Set
            End Property

            Property ProhibitSendLimitKB() As Long
                Get
                    Return _ProhibitSendLimitKB
                End Get
                Set(ByVal value As Long)
                    _ProhibitSendLimitKB = value
                End Set
            End Property

            Property ProhibitSendAndReceiveLimitKB() As Long
                Get
                    Return _ProhibitSendAndReceiveLimitKB
                End Get
                Set(ByVal value As Long)
                    _ProhibitSendAndReceiveLimitKB = value
                End Set
            End Property
            Public Property LegacyExchangeDN() As String
                Get
                    Return _LegacyExchangeDn
                End Get
                Set(ByVal value As String)
                    _LegacyExchangeDn = value
                End Set
            End Property
            Public Property DistinguishedName() As String
                Get
                    Return _DistinguishedName
                End Get
                Set(ByVal value As String)
                    _DistinguishedName = value
                End Set
            End Property
            Public Property Name() As String
                Get
                    Return _Name
                End Get
                Set(ByVal value As String)
                    _Name = value
                End Set
            End Property
            Public Property Installed() As String
                Get
                    Return _Installed
                End Get
                Set(ByVal value As String)
                    _Installed = value
                End Set
            End Property
            ''' <summary>
            ''' Boolean field exposed as String, with the same conversion rules as
            ''' StorageGroupCircularLoggingEnabled: "True" and "False" convert, and other text
            ''' throws.
            ''' </summary>
            Public Property DatabaseOffline() As String
                Get
                    Return _DatabaseOffline
                End Get
                Set(ByVal value As String)
                    _DatabaseOffline = value
                End Set
            End Property
            Public Sub New()
            End Sub

        End Class
        ''' <summary>
        ''' Serializable policy record. Both lists are created for each instance, so a new object
        ''' never holds Nothing in them.
        ''' </summary>
        <Serializable()> Public Class ExMgmtPolicy
            Public PolicyName As String
            Public distinguishedName As String
            Public whenChanged As String
            Public whenCreated As String
            Public AssociatedManagedFolders As New ArrayList
            Public AssociatedRecipients As New ArrayList
        End Class
        ''' <summary>
        ''' Serializable record of a unified messaging mailbox policy. Its fields are named with the
        ''' msExch prefix and hold PIN, greeting and text settings. AssociatedUsers starts as an
        ''' empty list.
        ''' </summary>
        <Serializable()> Public Class ExUMmBxPolicy
            Public PolicyName As String
            Public distinguishedName As String
            Public whenChanged As String
            Public whenCreated As String
            Public msExchUMLogonFailuresBeforePINReset As Integer
            Public msExchUMMailboxPolicyDialPlanLink As String
            Public msExchUMMaxGreetingDuration As Integer
            Public msExchUMPinPolicyAccountLockout As Integer
            Public msExchUMPinPolicyExpiryDays As Integer
            Public msExchUMPinPolicyMinPasswordLength As Integer
            Public msExchUMPinPolicyNumberOfPreviousPasswordsDisallowed As Integer
            Public msExchUMEnabledText As String
            Public msExchUMFaxId As String
            Public msExchUMFaxMessageText As String
            Public msExchUMResetPINText As String
            Public msExchUMVoiceMailText As String
            Public AssociatedUsers As New ArrayList
        End Class
        ''' <summary>
        ''' Serializable record of a mobile device policy's password settings. AssociatedRecipients
        ''' starts as an empty list.
        ''' </summary>
        <Serializable()> Public Class ExActiveSyncPolicy
            Public PolicyName As String
            Public distinguishedName As String
            Public whenChanged As String
            Public whenCreated As String

            Public msExchMobileDevicePasswordExpiration As Integer
            Public msExchMobileDeviceNumberOfPreviousPasswordsDisallowed As Integer
            Public msExchMobileMaxDevicePasswordFailedAttempts As Integer
            Public msExchMobileMaxInactivityTimeDeviceLock As Integer
            Public msExchMobileMinDevicePasswordLength As Integer

            Public AssociatedRecipients As New ArrayList
        End Class
        Partial Public Class ADLds
            Implements IDisposable
            Private Const RootOID As String = "1.2.840.113556.1.8000.2554.38466.30957.40782.22668.17042.5064666.1"
            Private Const ConfigSchemaTrackingObjectName As String = "{99E94CB4-AA47-417E-9502-0CC044725602}"
            ''' <summary>
            ''' Named after the ADSI property operation code for appending values to a multi-valued
            ''' attribute, as used with PutEx.
            ''' </summary>
            Private Const ADS_PROPERTY_APPEND As Integer = 3
            ''' <summary>
            ''' Named after the bit in a directory object's instanceType attribute that marks a
            ''' naming context as writable.
            ''' </summary>
            Private Const DS_INSTANCETYPE_NC_IS_WRITEABLE As Integer = 4
            ''' <summary>
            ''' Disposal flag for the IDisposable implementation of ADLds. It starts as False.
            ''' </summary>
            Private disposedValue As Boolean

        End Class


    End Class

End Class
#End Region
