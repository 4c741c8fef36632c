' Holds the stored connection settings for an LDAP directory instance and the calls that use them
' to find that instance's configuration, schema and Partitions containers and check whether a
' named application partition exists. GetADLDSConnectInfo restores the settings object.
' DoesApplicationContainerExist takes it apart and goes through GetPartitionsContainer, which
' binds RootDSE, reads configurationNamingContext, then binds CN=Partitions under it. HostPing
' sends one asynchronous ping per distinct host, each tagged with a Guid, and stores each reply or
' exception under a shared lock. When every host has been counted it raises ResolveComplete, and
' only after that may Results or UI_Results be read.
Option Strict Off

Imports System.DirectoryServices.DirectoryEntry
Imports System.Text
Imports System.Data.SqlClient
Imports LDAP
Imports System.ComponentModel
Imports System.Net.NetworkInformation


Partial Class EllerixADHelperClass

    Partial Class EllerixADHelper

        Partial Class ADLds
            Implements IDisposable
            ''' <summary>
            ''' Marked serializable so the whole settings object can be stored as one complex app
            ''' setting and restored by GetADLDSConnectInfo, including the encrypted password field.
            ''' </summary>
            <Serializable()> _
 Public Class ADLDSInfo
                Public Enabled As Boolean = False
                Public ServerName As String = String.Empty
                ''' <summary>
                ''' Default used whenever no stored settings exist or they fail to load, since
                ''' GetADLDSConnectInfo then returns a fresh instance.
                ''' </summary>
                Public Port As Integer = 50000
                Public UserName As String = String.Empty
                Public Domain As String = String.Empty
                ''' <summary>
                ''' Holds the Base64 text of the encrypted password, never the plain text, so
                ''' serializing this object stores only the ciphertext.
                ''' </summary>
                Private _Password As String = String.Empty
                Public Property Password() As String
                    Get
                        ' Decrypts on every read. Any failure, such as an unset or corrupt value
                        ' or a changed key, returns String.Empty instead of throwing, so callers
                        ' cannot tell a missing password from one that failed to decrypt.
                        Try
                            Dim myCrypt As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
                            Dim key As New Encryption.Data("My Password")
                            Dim cipherData As New Encryption.Data()
                            cipherData.Base64 = _Password
                            ' Must use the same key constant as the setter; if the two differ,
                            ' every stored password reads back empty.
                            Dim decryptedData As Encryption.Data = myCrypt.Decrypt(cipherData, New Encryption.Data(EnumAndConstant.__)) 'key
                            Return decryptedData.ToString()
                        Catch ex As Exception
                            Return String.Empty
                        End Try

                    End Get
                    Set(ByVal value As String)
                        ' Encrypts with Rijndael and keeps the Base64 form; if encryption throws,
                        ' the stored value becomes empty and the new password is silently lost.
                        Try
                            Dim myCrypt As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
                            Dim encryptData As Encryption.Data = myCrypt.Encrypt(New Encryption.Data(value), New Encryption.Data(EnumAndConstant.__))
                            _Password = encryptData.ToBase64()
                        Catch ex As Exception
                            _Password = String.Empty
                        End Try

                    End Set
                End Property
                ''' <summary>
                ''' This name feeds the partition lookup. With "Ellerix" it matches nCName
                ''' "DC=Ellerix,DC=Application".
                ''' </summary>
                Public ApplicationName As String = "Ellerix"
            End Class

            ''' <summary>
            ''' Type categories for attributes registered in _AttributesToAdd, numbered 1 to 10.
            ''' </summary>
            Private Enum AttributeType As Integer
                SingleValuedStringProp = 1
                MultiValuedStringProp = 2
                BooleanProp = 3
                IntegerProp = 4
                MultiValuedCollectionofDNsProp = 5
                LargeIntegerProp = 6
                SingleValuedStringNumericProp = 7
                MultiValuedStringNumericProp = 8
                ObjectBinaryData = 9
                DatetimeAttribute = 10
            End Enum

            ''' <summary>
            ''' Keys that split a class's attribute names into required (MustContain) and optional
            ''' (MayContain) lists inside _ClassesToAdd.
            ''' </summary>
            Public Enum ClassPropertyType As Integer
                MustContain = 1
                MayContain = 2
            End Enum

            Private LastIssuedAttributeID As Integer = 0
            Private LastIssuedClassID As Integer = 0
            ''' <summary>
            ''' Keyed by attribute name, so each name can carry only one AttributeType.
            ''' </summary>
            Private _AttributesToAdd As New Dictionary(Of String, AttributeType)

            ''' <summary>
            ''' For each class name, the attribute name arrays grouped by MustContain or MayContain.
            ''' </summary>
            Private _ClassesToAdd As New Dictionary(Of String, Dictionary(Of ClassPropertyType, String()))


            ''' <summary>
            ''' Reads the "ADLDS_ConnectionInfo" setting; when it is missing or cannot be turned
            ''' back into ADLDSInfo, defaults are returned (disabled, port 50000, application
            ''' "Ellerix") instead of an exception.
            ''' </summary>
            Public Function GetADLDSConnectInfo() As ADLDSInfo
                If HelperClass.ObtainAppSetting("ADLDS_ConnectionInfo", HelperClass.AppSettingType.COMPLEXTYPE, "Control", True, RegistrySaveToLocation) IsNot Nothing Then
                    Try
                        ' The setting is fetched a second time here. With Option Strict Off the
                        ' deserialized object is converted to ADLDSInfo at run time, so a stored
                        ' value of another type throws and falls into the Catch below.
                        Return HelperClass.DESerialize(HelperClass.ObtainAppSetting("ADLDS_ConnectionInfo", HelperClass.AppSettingType.COMPLEXTYPE, "Control", True, RegistrySaveToLocation))
                    Catch ex As Exception

                        Return New ADLDSInfo()
                    End Try
                Else
                    Return New ADLDSInfo()
                End If
            End Function
            ''' <summary>
            ''' A Nothing settings object gives False without any network call; otherwise its fields
            ''' are passed on, with Password going through the decrypting getter.
            ''' </summary>
            Public Function DoesApplicationContainerExist(ByVal CI As ADLDSInfo) As Boolean
                If CI IsNot Nothing Then
                    Return DoesApplicationContainerExist(CI.ServerName, CI.Port, CI.ApplicationName, CI.Domain, CI.UserName, CI.Password)
                Else
                    Return False
                End If

            End Function
            ''' <summary>
            ''' Scans the children of the Partitions container for an entry whose nCName is exactly
            ''' "DC=&lt;Name&gt;,DC=Application"; for example Name "Sales" matches only
            ''' "DC=Sales,DC=Application". It stops at the first match.
            ''' </summary>
            Public Function DoesApplicationContainerExist(ByVal ServerName As String, ByVal Port As Integer, ByVal Name As String, ByVal domain As String, ByVal Username As String, ByVal Password As String) As Boolean
                Dim de As System.DirectoryServices.DirectoryEntry = GetPartitionsContainer(ServerName, Port, domain, Username, Password)
                Dim res As Boolean = False
                If de Is Nothing Then
                    Throw New Exception("Could not locate the Partitions object on " & ServerName & " using port " & Port.ToString)
                End If
                Try
                    For Each DireEntry As System.DirectoryServices.DirectoryEntry In de.Children
                        If DireEntry.Properties.Contains("nCName") Then
                            If DireEntry.Properties("nCName").Value = "DC=" & Name & ",DC=Application" Then
                                res = True
                                Exit For
                            End If
                        End If
                    Next

                Catch ex As Exception
                    ' The server's "no such object" error is treated as a plain absence and yields
                    ' False; any other error is passed to the caller.
                    If ex.Message.Contains("There is no such object on the server.") Then
                        res = False
                    Else
                        Throw ex
                    End If
                Finally
                    ' Close and Dispose run on every path so the bind is released; errors during
                    ' cleanup are swallowed so they cannot replace the result or the original
                    ' exception.
                    Try
                        de.Close()
                        de.Dispose()
                    Catch
                    End Try
                End Try
                Return res
            End Function
            ''' <summary>
            ''' Binds RootDSE at server:port with the given credentials and returns its
            ''' configurationNamingContext DN. Every failure, including a missing RootDSE, is
            ''' rethrown as "Could not bind to the config container" with the cause as
            ''' InnerException.
            ''' </summary>
            Public Function GetConfigLocation(ByVal ServerName As String, ByVal Port As Integer, ByVal domain As String, ByVal Username As String, ByVal Password As String) As String
                Try
                    Dim de As System.DirectoryServices.DirectoryEntry = GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/RootDSE", domain, Username, Password, False, False, Nothing)
                    If de Is Nothing Then
                        Throw New Exception("Could not locate the RootDSE object on " & ServerName & " using port " & Port.ToString)
                    End If
                    ' The attribute value is an Object converted to String; if RootDSE has no such
                    ' value the result is Nothing rather than an error.
                    Dim res As String = de.Properties("configurationNamingContext").Value
                    de.Close()
                    de.Dispose()
                    Return res
                Catch ex As Exception
                    Throw New Exception("Could not bind to the config container", ex)
                End Try
            End Function
            ''' <summary>
            ''' Works like GetConfigLocation but returns the schemaNamingContext DN from RootDSE.
            ''' </summary>
            Public Function GetSchemaLocation(ByVal ServerName As String, ByVal Port As Integer, ByVal domain As String, ByVal Username As String, ByVal Password As String) As String
                Try
                    Dim de As System.DirectoryServices.DirectoryEntry = GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/RootDSE", domain, Username, Password, False, False, Nothing)
                    If de Is Nothing Then
                        Throw New Exception("Could not locate the RootDSE object on " & ServerName & " using port " & Port.ToString)
                    End If
                    Dim res As String = de.Properties.Item("schemaNamingContext").Value
                    de.Close()
                    de.Dispose()
                    Return res

                Catch ex As Exception
                    Throw New Exception("Could not bind to the schema container", ex)
                End Try
            End Function
            Public Function GetPartitionsContainer(ByVal ServerName As String, ByVal Port As Integer, ByVal domain As String, ByVal Username As String, ByVal Password As String) As System.DirectoryServices.DirectoryEntry
                Try
                    Dim de As System.DirectoryServices.DirectoryEntry = GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/RootDSE", domain, Username, Password, False, False, Nothing)
                    If de Is Nothing Then
                        Throw New Exception("Could not locate the RootDSE object on " & ServerName & " using port " & Port.ToString)
                    End If
                    Dim confignamingcontext As String = de.Properties.Item("configurationNamingContext").Value
                    de.Close()
                    de.Dispose()
                    ' Stops before the second bind, which would otherwise target the path
                    ' "CN=Partitions," with nothing after it.
                    If String.IsNullOrEmpty(confignamingcontext) Then Throw New Exception("Could not locate the configurationNamingContext on " & ServerName & " using port " & Port.ToString)

                    de = GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/" & "CN=Partitions," & confignamingcontext, domain, Username, Password, False, False, Nothing)
                    If de Is Nothing Then
                        Throw New Exception("Could not locate the Partitions object on " & ServerName & " using port " & Port.ToString)
                    End If
                    Return de
                Catch ex As Exception
                    Throw New Exception("Could not bind to the Partitions container", ex)
                End Try
            End Function
            ''' <summary>
            ''' Attribute registrations run before class registrations each time an instance is
            ''' built.
            ''' </summary>
            Public Sub New()
                RegisterDefaultProps()
                registerClasses()
            End Sub
#Region " IDisposable Support "

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Nothing is held that needs releasing here; the call only marks the instance
                ' disposed.
                If Not Me.disposedValue Then
                    If disposing Then
                    End If
                End If
                Me.disposedValue = True
            End Sub

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class
        'ADLds Class

        Public Class DryRunUser
            Public Property Name() As String
            Public Property Dn() As String

            Public Property HostName() As String
            Public Property Tag() As Object = Nothing
            Public Sub New()

            End Sub

            ''' <summary>
            ''' Copies the three values as given; Tag and O365UserID stay unset until assigned.
            ''' </summary>
            Public Sub New(ByVal Name As String, ByVal Dn As String, ByVal Host As String)
                Me.Name = Name
                Me.Dn = Dn
                Me.HostName = Host
            End Sub

            Public Property O365UserID() As String

        End Class


        ''' <summary>
        ''' UserAccountControl bit flags for determining the user account's attributes.
        ''' </summary>
        ''' <remarks></remarks>
        <Flags(), Serializable()> _
        Public Enum AccountStatusFlags As Integer
            ''' <summary>
            ''' Bit values of the directory's userAccountControl attribute; combine them with Or and
            ''' test them with And, since the enum is marked Flags.
            ''' </summary>
            ADS_UF_SCRIPT = &H1
            ADS_UF_ACCOUNTDISABLE = &H2
            ADS_UF_HOMEDIR_REQUIRED = &H8
            ADS_UF_LOCKOUT = &H10
            ADS_UF_PASSWD_NOTREQD = &H20
            ADS_UF_PASSWD_CANT_CHANGE = &H40
            ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED = &H80
            ADS_UF_TEMP_DUPLICATE_ACCOUNT = &H100
            ADS_UF_NORMAL_ACCOUNT = &H200
            ADS_UF_INTERDOMAIN_TRUST_ACCOUNT = &H800
            ADS_UF_WORKSTATION_TRUST_ACCOUNT = &H1000
            ADS_UF_SERVER_TRUST_ACCOUNT = &H2000
        End Enum

        ''' <summary>
        ''' User status result.
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Public Enum UserStatus As Integer
            None = 0
            ''' <summary>
            ''' 512 + 32 = 544, which is ADS_UF_NORMAL_ACCOUNT plus ADS_UF_PASSWD_NOTREQD.
            ''' </summary>
            Enable = 512 + 32
            ''' <summary>
            ''' 546 is the Enable value plus ADS_UF_ACCOUNTDISABLE (2), so the two differ only in
            ''' the disable bit.
            ''' </summary>
            Disable = 512 + 32 + 2
        End Enum

        ''' <summary>
        ''' SetProperty result
        ''' </summary>
        ''' <remarks></remarks>
        Private Enum PropsResult As Integer
            ''' <summary>
            ''' Outcome of a bulk property update: all applied, some failed, or none applied.
            ''' </summary>
            OK = 1
            SomeErrors = 2
            Failed = 3
        End Enum

        ''' <summary>
        ''' Property information holder
        ''' </summary>
        ''' <remarks></remarks>
        Public Class DirectoryProperty
            ''' <summary>
            ''' Pairs the attribute name written on the target with the name it is read from on the
            ''' source.
            ''' </summary>
            Public Property TargetProp() As String
            Public Property SourceProp() As String
        End Class
        ''' <summary>
        ''' Keeps the attribute name pair together with the exception raised while that property was
        ''' being set.
        ''' </summary>
        Private Class FailedProperty
            Inherits DirectoryProperty
            Private _PropException As Exception

            Public ReadOnly Property PropException() As Exception
                Get
                    Return _PropException
                End Get
            End Property

            Public Sub New(ByVal DirProperty As DirectoryProperty, ByVal excep As Exception)
                ' The exception is stored first, so if DirProperty is Nothing the copy below fails
                ' quietly and the exception is kept while both names stay Nothing.
                Try
                    _PropException = excep
                    Me.SourceProp = DirProperty.SourceProp
                    Me.TargetProp = DirProperty.TargetProp
                Catch ex As Exception

                End Try

            End Sub
        End Class
    End Class

    Public Enum CreateObject_ConfigFlags As Integer
        ''' <summary>
        ''' This only applies to raw Ldap provider, not system.directoryServices. The system.directoryServices.directoryEntry.MoveTo method with New context parameter does
        ''' not need this value.
        ''' </summary>
        ''' <remarks></remarks>
        CanMove = &H20000000

        DontMoveToDeletedObjectsOnDelete = &H2000000

        CanRename = &H40000000

        ''' <summary>
        ''' 0x20000000 Or 0x02000000 Or 0x40000000 = 0x62000000.
        ''' </summary>
        AllFlags = CanMove Or DontMoveToDeletedObjectsOnDelete Or CanRename

        MoveAndDelete = CanMove Or CanRename
    End Enum

    ''' <summary>
    ''' Can run only one resolution at a time per instance; a second ResolveHosts call during a run
    ''' throws, so parallel batches need separate instances.
    ''' </summary>
    Public Class HostPing
        Implements IDisposable

        ''' <summary>
        ''' _SentForResolve maps each distinct host string to the Guid sent with its ping;
        ''' _Responces maps that Guid to either a PingReply or an Exception, so the two together tie
        ''' each result back to its host.
        ''' </summary>
        Private _Responces As Dictionary(Of Guid, Object), _SentForResolve As Dictionary(Of String, Guid)
        ''' <summary>
        ''' _sent is the number of distinct hosts expected and _Received the number accounted for so
        ''' far; the run ends when _Received reaches _sent.
        ''' </summary>
        Private _sent As Integer = 0
        Private _Received As Integer = 0
        ''' <summary>
        ''' Serializes updates from ping completion callbacks and from sends that fail
        ''' synchronously, since both change the counters and _Responces.
        ''' </summary>
        Private ReadOnly _ResponseLock As New Object
        ''' <summary>
        ''' Gathers errors raised while handling a completion, such as disposing a Ping or a
        ''' ResolveComplete handler throwing, so they do not escape the callback.
        ''' </summary>
        Private _Exceptions As List(Of Exception)
        ''' <summary>
        ''' True from the start of ResolveHosts until the last host is counted; while set, results
        ''' cannot be read and no new run can start.
        ''' </summary>
        Private _ResolvingHosts As Boolean = False
        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return _ResolvingHosts
            End Get
        End Property
        Private _StartTime As DateTime = Nothing
        Private _StopTime As DateTime = Nothing
        ''' <summary>
        ''' A reply with a status other than Success counts in TotalWarning but still goes into
        ''' SuccessList; only exceptions go into FailedList.
        ''' </summary>
        Public Structure PingResults
            Public TotalFailed, TotalSuccess, TotalWarning As Integer
            Public FailedList As Dictionary(Of String, Exception)
            Public SuccessList As Dictionary(Of String, PingReply)
            Public TotalTime As TimeSpan
        End Structure

        ''' <summary>
        ''' Builds a text report: a summary block, one line per successful reply, a warnings section
        ''' only when some reply was not Success, then one line per failure with the exception
        ''' message.
        ''' </summary>
        Public ReadOnly Property UI_Results() As String
            Get
                If _ResolvingHosts Then
                    Throw New Exception("You must wait for the ResolveComplete Callback before checking the results.")

                End If

                Dim StasVal As PingResults = Results
                Dim results_s As New System.Text.StringBuilder
                Dim Warning As New System.Text.StringBuilder
                results_s.Append("Summary of Host Tests" & vbCrLf)
                results_s.Append(vbTab & "Total hosts tested: " & (StasVal.TotalSuccess + StasVal.TotalFailed).ToString & vbCrLf)
                results_s.Append(vbTab & "Total Failed: " & StasVal.TotalFailed.ToString & vbCrLf)
                results_s.Append(vbTab & "Total Success: " & StasVal.TotalSuccess.ToString & vbCrLf)
                results_s.Append(vbTab & "Total Warnings: " & StasVal.TotalWarning.ToString & vbCrLf)
                results_s.Append(vbTab & "Total Time (ms): " & StasVal.TotalTime.TotalMilliseconds.ToString("0") & vbCrLf & vbCrLf)

                results_s.Append("Success Results" & vbCrLf)

                For Each s In StasVal.SuccessList
                    If s.Value.Status = IPStatus.Success Then

                        ' Round trips under 1 ms are shown as "<1ms". Only successful replies
                        ' print an address and, when available, a TTL.
                        results_s.Append(vbTab & "Host:" & s.Key & " Status: " & System.Enum.GetName(GetType(IPStatus), s.Value.Status) & " Address: " & s.Value.Address.ToString & " Time: " & IIf(s.Value.RoundtripTime < 1, "<1ms", s.Value.RoundtripTime.ToString & "ms") & If(s.Value.Options IsNot Nothing, " TTL=" & s.Value.Options.Ttl.ToString, "") & vbCrLf)
                    Else

                        ' Non-Success replies go to a separate buffer without an address or TTL so
                        ' they can be printed after the successes.
                        Warning.Append(vbTab & "Host:" & s.Key & " Status: " & System.Enum.GetName(GetType(IPStatus), s.Value.Status) & " Time: " & IIf(s.Value.RoundtripTime < 1, "<1ms", s.Value.RoundtripTime.ToString & "ms") & vbCrLf)
                    End If
                Next
                If Warning.Length > 0 Then
                    results_s.Append(vbCrLf & "Warning Results - The following hosts could be resolved, however, no response was received (ICMP could be disabled)" & vbCrLf)
                    results_s.Append(Warning.ToString)
                End If
                results_s.Append(vbCrLf)
                results_s.Append("Failed Results" & vbCrLf)
                For Each f In StasVal.FailedList
                    results_s.Append(vbTab & "Host:" & f.Key & " Status: Failed Reason:" & f.Value.Message & vbCrLf)
                Next
                Return results_s.ToString
            End Get
        End Property
        ''' <summary>
        ''' Walks _SentForResolve, so each distinct host appears at most once, and a host with no
        ''' stored result is left out. For example, hosts a, b and c, where a replies Success, b
        ''' replies TimedOut and c throws, give TotalSuccess 1, TotalWarning 1, TotalFailed 1,
        ''' SuccessList {a, b} and FailedList {c}.
        ''' </summary>
        Public ReadOnly Property Results() As PingResults
            Get
                If _ResolvingHosts Then
                    Throw New Exception("You must wait for the ResolveComplete Callback before checking the results.")

                End If
                Dim retu As New PingResults
                retu.FailedList = New Dictionary(Of String, Exception)
                retu.SuccessList = New Dictionary(Of String, PingReply)
                ' Runs from the start of ResolveHosts to the moment the last result was counted.
                retu.TotalTime = _StopTime.Subtract(_StartTime)
                For Each z In _SentForResolve
                    If _Responces.ContainsKey(z.Value) Then
                        If TypeOf (_Responces(z.Value)) Is Exception Then
                            retu.FailedList.Add(z.Key, _Responces(z.Value))
                            retu.TotalFailed += 1
                        Else

                            If CType(_Responces(z.Value), PingReply).Status = IPStatus.Success Then
                                retu.TotalSuccess += 1
                            Else
                                retu.TotalWarning += 1
                            End If
                            retu.SuccessList.Add(z.Key, CType(_Responces(z.Value), PingReply))
                        End If
                    End If
                Next
                Return retu
            End Get
        End Property
        ''' <summary>
        ''' Rejects a Nothing or empty list and an overlapping run, resets all state, then starts
        ''' one asynchronous ping per distinct host and returns without waiting; callers wait for
        ''' ResolveComplete.
        ''' </summary>
        Public Sub ResolveHosts(ByVal Hosts As List(Of String))
            If Hosts Is Nothing Then Throw New NotSupportedException("A list of hosts is required by this class")
            If Hosts.Count <= 0 Then Throw New NotSupportedException("A list of hosts is required by this class")

            If _ResolvingHosts Then Throw New Exception("A previous host resolution is still in process. You must wait before starting another or create a new class instance")

            _sent = 0
            _Received = 0

            _Responces = New Dictionary(Of Guid, Object)
            _SentForResolve = New Dictionary(Of String, Guid)
            _Exceptions = New List(Of Exception)
            _ResolvingHosts = True
            ' Set to the distinct count before any send, so a callback firing early compares
            ' against the final total; for example {"a","b","a"} expects 2 results.
            _sent = Hosts.Distinct().Count()
            _StartTime = DateTime.Now

            For Each h In Hosts
                ' Repeated hosts are skipped so each gets one ping and one Guid, which also keeps
                ' the counts equal to _sent.
                If _SentForResolve.ContainsKey(h) Then Continue For
                Dim MyGuid As Guid = Guid.NewGuid
                _SentForResolve.Add(h, MyGuid)
                Dim P_client As Ping = Nothing
                Try
                    P_client = New Ping
                    AddHandler P_client.PingCompleted, AddressOf P_client_PingCompleted
                    ' The Guid goes out as user state and comes back in
                    ' PingCompletedEventArgs.UserState, where the handler uses it as the key for
                    ' the result.
                    P_client.SendAsync(h, MyGuid)

                Catch ex As Exception
                    ' A send that throws at once is recorded as that host's failure and counted,
                    ' so the total can still reach _sent.
                    If P_client IsNot Nothing Then P_client.Dispose()
                    SyncLock _ResponseLock
                        _Responces.Add(MyGuid, ex)
                        _Received += 1
                        ' If the final host fails here, ResolveComplete is raised from inside
                        ' ResolveHosts on the calling thread while the lock is held.
                        If _Received >= _sent Then
                            _ResolvingHosts = False
                            _StopTime = DateTime.Now
                            RaiseEvent ResolveComplete()
                        End If
                    End SyncLock
                End Try

            Next
        End Sub

        ''' <summary>
        ''' Under the lock it counts the reply and stores the result under its Guid, using the
        ''' error's InnerException when one exists so the underlying cause is kept. It then detaches
        ''' and disposes the Ping. On the last result it clears the running flag, stamps the stop
        ''' time and raises ResolveComplete, so subscribers run inside the lock and their exceptions
        ''' end up in _Exceptions.
        ''' </summary>
        Private Sub P_client_PingCompleted(ByVal sender As Object, ByVal e As System.Net.NetworkInformation.PingCompletedEventArgs)
            SyncLock _ResponseLock
            Try
                _Received += 1
                If e.Error IsNot Nothing Then
                    If e.Error.InnerException IsNot Nothing Then
                        _Responces.Add(CType(e.UserState, Guid), e.Error.InnerException)
                    Else

                        _Responces.Add(CType(e.UserState, Guid), e.Error)


                    End If
                Else
                    _Responces.Add(CType(e.UserState, Guid), e.Reply)

                End If
                Try
                    ' The handler is detached before disposal so the finished Ping no longer holds
                    ' a reference back to this instance.
                    RemoveHandler CType(sender, Ping).PingCompleted, AddressOf P_client_PingCompleted
                    CType(sender, Ping).Dispose()
                Catch ex As Exception
                    _Exceptions.Add(ex)
                End Try

                ' Compares with >= so the run still finishes even if more results are counted than
                ' distinct hosts were sent.
                If _Received >= _sent Then
                    _ResolvingHosts = False
                    _StopTime = DateTime.Now
                    RaiseEvent ResolveComplete()
                End If
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Raised once per run, when the last distinct host has a stored result; handlers may then
        ''' read Results or UI_Results.
        ''' </summary>
        Event ResolveComplete()

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls
        ''' <summary>
        ''' Clears the collections but does not cancel pings still outstanding. The Try absorbs the
        ''' error raised when ResolveHosts never ran and the collections are still Nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        _Exceptions.Clear()
                        _Responces.Clear()
                        _SentForResolve.Clear()

                    Catch

                    End Try
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region
    End Class

    ''' <summary>
    ''' Values can be combined; for example Basic Or Ntlm is 3, and Unknown (0) means no bit is set.
    ''' </summary>
    <Flags()> Public Enum IISAuthenticationMode As Integer
        Unknown = 0
        Basic = &H1
        Negotiate = &H2000
        Ntlm = &H2
    End Enum

End Class
