' Looks up per-user mailbox settings through the Exchange Web Services autodiscover client and
' caches them by lowercased SMTP address. Each constructor first turns on TLS 1.2 for the process
' and tries to persist related registry settings, then hands off to SetupClass, which builds the
' AutodiscoverService with either basic credentials or an OAuth token. ResolveUser or ResolveUsers
' must run before the GetOffice365CasInfo properties. They request the fixed setting list from
' GetUserProps and flatten each response through GetGenericProps into string dictionaries. The
' GetOffice365CasInfo properties then project those cached dictionaries into CASInfo objects.
Imports Microsoft.Exchange.WebServices.Data
Imports System.IO
Imports System.Net
Imports Microsoft.Exchange.WebServices.Autodiscover

Public Class AutoDiscoverHelper
    ''' <summary>
    ''' Office365 is 1, so OnPremExchange is implicitly 2. The only effect of the mode is whether
    ''' SetupClass sets an explicit service URL.
    ''' </summary>
    Public Enum Mode
        Office365 = 1
        OnPremExchange
    End Enum
    ''' <summary>
    ''' Set once by SetupClass and read by RedirectionUrlValidationCallback.
    ''' </summary>
    Private _OperatingMode As Mode
    Private _Log As ICollection(Of String)
    ''' <summary>
    ''' Only the NetworkCredential path sets this; with the token constructor it stays Nothing.
    ''' </summary>
    Private _Credentials As WebCredentials
    ''' <summary>
    ''' One client instance serves every resolve call. ResolveUser temporarily attaches a
    ''' TraceListener to it and removes it afterwards.
    ''' </summary>
    Private _MSAutoDiscover As AutodiscoverService

    ''' <summary>
    ''' The outer key is a lowercased SMTP address and the inner dictionary maps UserSettingName
    ''' enum names to string values. SetupClass sets it to an empty dictionary, so after
    ''' construction it is empty rather than Nothing until a resolve call fills it.
    ''' </summary>
    Private _UserProps As Dictionary(Of String, Dictionary(Of String, String))


    ''' <summary>
    ''' Builds a new dictionary on every access with the same keys as the cache. An empty cache
    ''' yields an empty result.
    ''' </summary>
    Public ReadOnly Property GetOffice365CasInfoAllUsers As Dictionary(Of String, CASInfo)
        Get
            If _UserProps Is Nothing Then Throw New Exception("You must call ResolveUsers or ResolveUser first.")

            Dim usersCas As New Dictionary(Of String, CASInfo)

            For Each kvp In _UserProps
                ' The keys are already lowercase, so GetOffice365CasInfo(kvp.Key) always finds them. However, one
                ' user missing a required setting makes the whole property throw.
                usersCas.Add(kvp.Key, GetOffice365CasInfo(kvp.Key))
            Next

            Return usersCas
        End Get
    End Property

    Public ReadOnly Property GetOffice365CasInfo(ByVal UserName As String) As CASInfo
        Get
            If UserName = String.Empty Then
                Throw New Exception("A username is required.")
            End If

            If _UserProps Is Nothing Then Throw New Exception("You must call ResolveUsers or ResolveUser first.")

            If _UserProps.ContainsKey(UserName.ToLower) Then
                Return GetOffice365CasInfo_internal(_UserProps.Item(UserName.ToLower))
            Else
                Throw New Exception("No user by the name of " & UserName & " exists in the collection.")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each Props.Item call throws KeyNotFoundException if the server did not return that setting,
    ''' so all eight settings must be present. ServerName comes from InternalRpcClientServer and the
    ''' proxy server comes from ExternalMailboxServer.
    ''' </summary>
    Private Function GetOffice365CasInfo_internal(ByVal Props As Dictionary(Of String, String)) As CASInfo
        Dim tmp As New CASInfo

        tmp.ServerName = Props.Item("InternalRpcClientServer")
        tmp.RPCoverHTTPExchangeProxyServer = Props.Item("ExternalMailboxServer")
        tmp.UserDN = Props.Item("UserDN")
        tmp.InternalMailboxServerDN = Props.Item("InternalMailboxServerDN")
        tmp.ExternalEwsUrl = Props.Item("ExternalEwsUrl")
        tmp.RPCoverHTTPProxyAuthticationMode = Props.Item("ExternalMailboxServerAuthenticationMethods")
        tmp.UserName = Props.Item("AutoDiscoverSMTPAddress")
        tmp.CasVersion = Props.Item("CasVersion")

        Return tmp
    End Function


    ''' <summary>
    ''' This overload only works when exactly one user is cached, for example after a single
    ''' ResolveUser. A cache of zero users throws the same exception as a cache of two.
    ''' </summary>
    Public ReadOnly Property GetOffice365CasInfo As CASInfo
        Get
            If _UserProps Is Nothing Then Throw New Exception("You must call ResolveUsers or ResolveUser first.")
            If _UserProps.Count <> 1 Then Throw New Exception("You must call GetOffice365CasInfo passing a specific user since more than one exists in the collection")

            ' With exactly one entry, First is that user regardless of key.
            Return GetOffice365CasInfo_internal(_UserProps.First.Value)

        End Get
    End Property


    ''' <summary>
    ''' Returns the cache field itself, so any change a caller makes to it alters what the
    ''' GetOffice365CasInfo properties read.
    ''' </summary>
    Public ReadOnly Property UserProps As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Return _UserProps
        End Get
    End Property

    ''' <summary>
    ''' Receives trace output from the autodiscover client when it is assigned to its TraceListener
    ''' property. Each Trace call appends to the file named at construction.
    ''' </summary>
    Public Class TraceListener
        Implements ITraceListener
        Private _file As String

        Public Sub New(ByVal fileName As String)
            _file = fileName
        End Sub


        Public Sub Trace(traceType As String, traceMessage As String) Implements ITraceListener.Trace
            ' The "s" format gives a sortable timestamp. No line break is added, so entries are
            ' separated only by whatever the trace message itself ends with. AppendAllText creates
            ' the file if it does not exist.
            IO.File.AppendAllText(_file, Now.ToString("s") & " :: " & traceType & vbTab & vbTab & traceMessage)
        End Sub
    End Class


    ''' <summary>
    ''' A serializable data holder filled by GetOffice365CasInfo_internal from one user's cached
    ''' settings.
    ''' </summary>
    <Serializable>
    Public Class CASInfo
        Public RPCoverHTTPExchangeProxyServer As String
        Public ServerName As String
        Public RPCoverHTTPProxyAuthticationMode As String
        Public UserName As String
        Public CasVersion As String
        Public UserDN As String
        Public InternalMailboxServerDN As String
        Public ExternalEwsUrl As String

        Public Overrides Function ToString() As String

            ' Writes one "Label: value" line per field, each ending with vbNewLine. A field that
            ' is Nothing prints as an empty value after its label.
            Return String.Empty & "CAS Version: " & CasVersion & vbNewLine & _
                "Server Name: " & ServerName & vbNewLine & _
                "RPCoverHTTP Exchange Proxy Server: " & RPCoverHTTPExchangeProxyServer & vbNewLine & _
                "RPCoverHTTP Proxy Authentication Mode: " & RPCoverHTTPProxyAuthticationMode & vbNewLine & _
                "User Name: " & UserName & vbNewLine &
                "UserDN: " & UserDN & vbNewLine &
                "Internal Mailbox Server DN: " & InternalMailboxServerDN & vbNewLine &
                "External Ews Url: " & ExternalEwsUrl & vbNewLine

        End Function
    End Class

    ''' <summary>
    ''' TLS setup runs before SetupClass so that the service's first request already has TLS 1.2
    ''' available.
    ''' </summary>
    Public Sub New(ByVal Credentials As System.Net.NetworkCredential, ByVal Mode As Mode)
        ' This opens or creates the key under the current user hive, which needs no administrator
        ' rights, and stores the flag there.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\AutoDiscover")
            key.SetValue("ForceTLS12", True)
        End Using

        ' SystemDefaultTlsVersions = 1 tells the .NET Framework runtime to use the TLS versions
        ' the operating system allows. These LocalMachine keys need write access to HKLM; without
        ' it the writes are skipped and TLS 1.2 is enabled for this process only.
        Try
            ' The four keys cover the 2.0 and 4.0 runtime versions in both the native and the
            ' Wow6432Node (32-bit) registry views. All four writes share one Try, so the first
            ' denied write skips the rest.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using

            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\.NETFramework\v4.0.30319")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using

            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using

            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v4.0.30319")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using
        Catch ex As UnauthorizedAccessException
        Catch ex As System.Security.SecurityException
        End Try

        ' Or keeps whatever protocols are already enabled and adds TLS 1.2. The setting is
        ' process-wide and affects every later ServicePointManager connection, not just this
        ' class.
        ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12

        SetupClass(Mode, Credentials)
    End Sub

    ''' <summary>
    ''' The token constructor always runs in Office365 mode. Its registry and TLS steps match the
    ''' credential constructor.
    ''' </summary>
    Public Sub New(ByVal authToken As String)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\AutoDiscover")
            key.SetValue("ForceTLS12", True)
        End Using

        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using

            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\.NETFramework\v4.0.30319")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using

            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using

            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v4.0.30319")
                key.SetValue("SystemDefaultTlsVersions", 1)
            End Using
        Catch ex As UnauthorizedAccessException
        Catch ex As System.Security.SecurityException
        End Try

        ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12

        ' This constructor has no parameter named Mode, so Mode.Office365 here refers to the enum
        ' member.
        SetupClass(Mode.Office365, authToken)
    End Sub

    ''' <summary>
    ''' Sends one batch request and matches each response back to the cache by the SmtpAddress the
    ''' server returned. A cached user whose response has no settings is removed from the cache. A
    ''' new user with no settings is never added. Failed addresses go into FailedUsers in the casing
    ''' the response carries, and only if a list was supplied.
    ''' </summary>
    Public Sub ResolveUsers(ByVal Users As List(Of String), Optional ByVal FailedUsers As List(Of String) = Nothing)

        ' GetUserProps supplies the same full setting list for every user in the batch.
        Dim response = _MSAutoDiscover.GetUsersSettings(Users, GetUserProps)

        For Each resp As GetUserSettingsResponse In response

            If _UserProps.ContainsKey(resp.SmtpAddress.ToLower) Then
                If resp.Settings.Count = 0 Then
                    'user could not be resolved or mabox doesn't exist.
                    If FailedUsers IsNot Nothing Then
                        FailedUsers.Add(resp.SmtpAddress)
                    End If
                    _UserProps.Remove(resp.SmtpAddress.ToLower)
                Else
                    ' Replaces the whole inner dictionary, so settings from an earlier resolve
                    ' that are missing now are dropped rather than merged.
                    _UserProps(resp.SmtpAddress.ToLower) = GetGenericProps(resp.Settings)
                End If
            Else
                If resp.Settings.Count = 0 Then
                    'user could not be resolved or mabox doesn't exist.
                    If FailedUsers IsNot Nothing Then
                        FailedUsers.Add(resp.SmtpAddress)
                    End If
                Else
                    _UserProps.Add(resp.SmtpAddress.ToLower, GetGenericProps(resp.Settings))
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' The single-user counterpart of ResolveUsers. Instead of reporting an empty result, it
    ''' throws. When TraceCall is True, the client's trace output for this one call is written to
    ''' AutoDiscoverTrace.txt in the application directory.
    ''' </summary>
    Public Sub ResolveUser(ByVal SmtpAddress As String, Optional TraceCall As Boolean = False)
        Try

            Dim response As GetUserSettingsResponse
            If TraceCall Then
                ' The old file is deleted first so the trace holds only this call. If the delete
                ' fails, that is ignored and new output is appended to the old content.
                If File.Exists(My.Application.Info.DirectoryPath & "\AutoDiscoverTrace.txt") Then
                    Try
                        File.Delete(My.Application.Info.DirectoryPath & "\AutoDiscoverTrace.txt")
                    Catch ex As Exception

                    End Try
                End If
                Try
                    ' SetupClass already set TraceEnabled, so attaching a listener is enough to
                    ' capture output. Any failure here is swallowed and the lookup goes ahead
                    ' untraced.
                    _MSAutoDiscover.TraceListener = New TraceListener(My.Application.Info.DirectoryPath & "\AutoDiscoverTrace.txt")

                Catch ex As Exception
                End Try

            End If
            response = _MSAutoDiscover.GetUserSettings(SmtpAddress, GetUserProps)
            If response.Settings.Count = 0 Then
                'no property was returned, so the user couldn't not be resolved
                Throw New Exception("No properties were returned, please check the username and try again.")
            End If

            ' The key comes from the SmtpAddress in the response, not from the argument, so the
            ' cache reflects the address the server reports.
            If _UserProps.ContainsKey(response.SmtpAddress.ToLower) Then
                _UserProps(response.SmtpAddress.ToLower) = GetGenericProps(response.Settings)
            Else
                _UserProps.Add(response.SmtpAddress.ToLower, GetGenericProps(response.Settings))
            End If

        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack intact. The Finally
            ' block still runs before it propagates.
            Throw
        Finally
            ' Detaching the listener on every exit path, including failure, keeps later calls on
            ' the shared client from writing to the trace file.
            If TraceCall Then _MSAutoDiscover.TraceListener = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns the enum-keyed settings into name-keyed strings. For example,
    ''' UserSettingName.CasVersion becomes the key "CasVersion", which is the form
    ''' GetOffice365CasInfo_internal looks up.
    ''' </summary>
    Private Function GetGenericProps(ByVal Settings As Dictionary(Of UserSettingName, Object)) As Dictionary(Of String, String)
        Dim tmp As New Dictionary(Of String, String)

        For Each kvp In Settings
            If tmp.ContainsKey([Enum].GetName(GetType(UserSettingName), kvp.Key)) Then
                tmp.Item([Enum].GetName(GetType(UserSettingName), kvp.Key)) = kvp.Value
            Else
                tmp.Add([Enum].GetName(GetType(UserSettingName), kvp.Key), kvp.Value.ToString)
            End If
        Next

        Return tmp
    End Function

    ''' <summary>
    ''' Builds a new array on each call listing every setting to request. A setting the server does
    ''' not return is simply absent from the response's Settings, and so from the cache. A setting
    ''' added here appears in UserProps under its enum name.
    ''' </summary>
    Private Function GetUserProps() As UserSettingName()
        Return {Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.UserDisplayName, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.UserDN, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.UserDeploymentId, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalMailboxServer, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalRpcClientServer, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalMailboxServerDN, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpVoicemailUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpEmailSubscriptionsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpTextMessagingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpDeliveryReportUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpRetentionPolicyTagsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpPublishingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpPhotoUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpConnectUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpTeamMailboxUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpTeamMailboxCreatingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpTeamMailboxEditingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpTeamMailboxHidingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEcpExtensionInstallationUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEwsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalEmwsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalOABUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalPhotosUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalUMUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalWebClientUrls, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.MailboxDN, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.PublicFolderServer, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ActiveDirectoryServer, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalMailboxServer, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalMailboxServerRequiresSSL, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalMailboxServerAuthenticationMethods, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpVoicemailUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpEmailSubscriptionsUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpTextMessagingUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpDeliveryReportUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpRetentionPolicyTagsUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpPublishingUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpPhotoUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpConnectUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpTeamMailboxUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpTeamMailboxCreatingUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpTeamMailboxEditingUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EcpExtensionInstallationUrlFragment, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpVoicemailUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpEmailSubscriptionsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpTextMessagingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpDeliveryReportUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpRetentionPolicyTagsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpPublishingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpPhotoUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpConnectUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpTeamMailboxUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpTeamMailboxCreatingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpTeamMailboxEditingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpTeamMailboxHidingUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEcpExtensionInstallationUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEwsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEmwsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalOABUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalPhotosUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalUMUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalWebClientUrls, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.CrossOrganizationSharingEnabled, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.AlternateMailboxes, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.CasVersion, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EwsSupportedSchemas, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalPop3Connections, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalPop3Connections, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalImapConnections, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalImapConnections, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalSmtpConnections, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalSmtpConnections, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalServerExclusiveConnect, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalEwsVersion, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.MobileMailboxPolicy, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.DocumentSharingLocations, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.UserMSOnline, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalMailboxServerAuthenticationMethods, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.MailboxVersion, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.SPMySiteHostURL, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.SiteMailboxCreationURL, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalRpcHttpServer, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalRpcHttpConnectivityRequiresSsl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InternalRpcHttpAuthenticationMethod, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExternalServerExclusiveConnect, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ExchangeRpcUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.ShowGalAsDefaultView, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.AutoDiscoverSMTPAddress, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InteropExternalEwsUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.InteropExternalEwsVersion, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.PublicFolderInformation, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.RedirectUrl, _
Microsoft.Exchange.WebServices.Autodiscover.UserSettingName.EwsPartnerUrl}
    End Function

    ''' <summary>
    ''' Copies the user name and password into WebCredentials. A Nothing creds argument throws
    ''' NullReferenceException at creds.UserName before the service is created.
    ''' </summary>
    Private Sub SetupClass(ByVal Mode As Mode, ByVal creds As NetworkCredential)
        _OperatingMode = Mode
        _Credentials = New WebCredentials(creds.UserName, creds.Password)
        _MSAutoDiscover = New AutodiscoverService
        ' Tracing is switched on permanently, but output only goes anywhere once ResolveUser
        ' attaches a TraceListener.
        _MSAutoDiscover.TraceEnabled = True
        _MSAutoDiscover.RedirectionUrlValidationCallback = AddressOf RedirectionUrlValidationCallback
        _MSAutoDiscover.Credentials = _Credentials

        ' In OnPremExchange mode Url is left unset, so the service locates the endpoint itself
        ' from the address being resolved.
        If Mode = Mode.Office365 Then
            Using regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\AutoDiscoverHelper", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)

                ' A value named Office365-URL under the current user key overrides the built-in
                ' default endpoint. Opening with ReadWriteSubTree creates the key if it is
                ' missing, so a read never fails for lack of the key.
                _MSAutoDiscover.Url = New Uri(regkey.GetValue("Office365-URL", "https://autodiscover-s.outlook.com/autodiscover/autodiscover.svc"))
            End Using
        End If

        _UserProps = New Dictionary(Of String, Dictionary(Of String, String))
    End Sub

    ''' <summary>
    ''' Mirrors the credential overload but authenticates with an OAuth token, leaving _Credentials
    ''' as Nothing.
    ''' </summary>
    Private Sub SetupClass(ByVal Mode As Mode, ByVal authToken As String)
        _OperatingMode = Mode
        _MSAutoDiscover = New AutodiscoverService
        _MSAutoDiscover.TraceEnabled = True
        _MSAutoDiscover.RedirectionUrlValidationCallback = AddressOf RedirectionUrlValidationCallback
        _MSAutoDiscover.Credentials = New OAuthCredentials(authToken)

        If Mode = Mode.Office365 Then
            Using regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\AutoDiscoverHelper", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)

                _MSAutoDiscover.Url = New Uri(regkey.GetValue("Office365-URL", "https://autodiscover-s.outlook.com/autodiscover/autodiscover.svc"))
            End Using
        End If

        _UserProps = New Dictionary(Of String, Dictionary(Of String, String))
    End Sub

    ''' <summary>
    ''' Approves an autodiscover redirect only when the target parses as an absolute URI with the
    ''' https scheme. An http address or a relative string that fails TryCreate returns False.
    ''' </summary>
    Private Function RedirectionUrlValidationCallback(ByVal redirectionUrl As String) As Boolean
        Dim redirectionValidated As Boolean = False
        Dim redirectionUri As Uri = Nothing

        If Uri.TryCreate(redirectionUrl, UriKind.Absolute, redirectionUri) Then
            redirectionValidated = String.Equals(redirectionUri.Scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase)
        End If

        ' Neither branch changes redirectionValidated, so both modes apply the same HTTPS-only
        ' test.
        Select Case _OperatingMode
            Case Mode.Office365
                'for Office365 accept any redirection over HTTPS.
            Case Mode.OnPremExchange
        End Select

        Return redirectionValidated
    End Function

End Class
