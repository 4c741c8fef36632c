' Stand-in for the EWS Managed API (Microsoft.Exchange.WebServices): the Autodiscover service, the
' credentials and the trace listener that 008's AutoDiscoverHelper calls. There is no Exchange
' server here, so GetUserSettings answers from the directory (System.DirectoryServices): the
' mailbox user found by SMTP address, its database, the mailbox server and that server's
' RPC-over-HTTP and EWS virtual directories. The server asked is the Url's host, or the domain of
' the address when no Url is set.
Imports System.DirectoryServices

Namespace Microsoft.Exchange.WebServices.Data

    Public Interface ITraceListener
        Sub Trace(traceType As String, traceMessage As String)
    End Interface

    Public MustInherit Class ExchangeCredentials
        Friend UserName As String
        Friend Password As String
    End Class

    Public Class WebCredentials
        Inherits ExchangeCredentials

        Public Sub New(username As String, password As String)
            Me.UserName = username
            Me.Password = password
        End Sub
    End Class

    ''' <summary>
    ''' A sign-in token; there is no sign-in service here, so the directory is bound without a
    ''' user name.
    ''' </summary>
    Public Class OAuthCredentials
        Inherits ExchangeCredentials

        Public Sub New(token As String)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Exchange.WebServices.Autodiscover

    Public Delegate Function AutodiscoverRedirectionUrlValidationCallback(redirectionUrl As String) As Boolean

    Public Enum UserSettingName
        UserDisplayName
        UserDN
        UserDeploymentId
        InternalMailboxServer
        InternalRpcClientServer
        InternalMailboxServerDN
        InternalEcpUrl
        InternalEcpVoicemailUrl
        InternalEcpEmailSubscriptionsUrl
        InternalEcpTextMessagingUrl
        InternalEcpDeliveryReportUrl
        InternalEcpRetentionPolicyTagsUrl
        InternalEcpPublishingUrl
        InternalEcpPhotoUrl
        InternalEcpConnectUrl
        InternalEcpTeamMailboxUrl
        InternalEcpTeamMailboxCreatingUrl
        InternalEcpTeamMailboxEditingUrl
        InternalEcpTeamMailboxHidingUrl
        InternalEcpExtensionInstallationUrl
        InternalEwsUrl
        InternalEmwsUrl
        InternalOABUrl
        InternalPhotosUrl
        InternalUMUrl
        InternalWebClientUrls
        MailboxDN
        PublicFolderServer
        ActiveDirectoryServer
        ExternalMailboxServer
        ExternalMailboxServerRequiresSSL
        ExternalMailboxServerAuthenticationMethods
        EcpVoicemailUrlFragment
        EcpEmailSubscriptionsUrlFragment
        EcpTextMessagingUrlFragment
        EcpDeliveryReportUrlFragment
        EcpRetentionPolicyTagsUrlFragment
        EcpPublishingUrlFragment
        EcpPhotoUrlFragment
        EcpConnectUrlFragment
        EcpTeamMailboxUrlFragment
        EcpTeamMailboxCreatingUrlFragment
        EcpTeamMailboxEditingUrlFragment
        EcpExtensionInstallationUrlFragment
        ExternalEcpUrl
        ExternalEcpVoicemailUrl
        ExternalEcpEmailSubscriptionsUrl
        ExternalEcpTextMessagingUrl
        ExternalEcpDeliveryReportUrl
        ExternalEcpRetentionPolicyTagsUrl
        ExternalEcpPublishingUrl
        ExternalEcpPhotoUrl
        ExternalEcpConnectUrl
        ExternalEcpTeamMailboxUrl
        ExternalEcpTeamMailboxCreatingUrl
        ExternalEcpTeamMailboxEditingUrl
        ExternalEcpTeamMailboxHidingUrl
        ExternalEcpExtensionInstallationUrl
        ExternalEwsUrl
        ExternalEmwsUrl
        ExternalOABUrl
        ExternalPhotosUrl
        ExternalUMUrl
        ExternalWebClientUrls
        CrossOrganizationSharingEnabled
        AlternateMailboxes
        CasVersion
        EwsSupportedSchemas
        InternalPop3Connections
        ExternalPop3Connections
        InternalImapConnections
        ExternalImapConnections
        InternalSmtpConnections
        ExternalSmtpConnections
        InternalServerExclusiveConnect
        ExternalEwsVersion
        MobileMailboxPolicy
        DocumentSharingLocations
        UserMSOnline
        InternalMailboxServerAuthenticationMethods
        MailboxVersion
        SPMySiteHostURL
        SiteMailboxCreationURL
        InternalRpcHttpServer
        InternalRpcHttpConnectivityRequiresSsl
        InternalRpcHttpAuthenticationMethod
        ExternalServerExclusiveConnect
        ExchangeRpcUrl
        ShowGalAsDefaultView
        AutoDiscoverSMTPAddress
        InteropExternalEwsUrl
        InteropExternalEwsVersion
        PublicFolderInformation
        RedirectUrl
        EwsPartnerUrl
    End Enum

    Public Class GetUserSettingsResponse
        Public Property SmtpAddress As String
        Public ReadOnly Property Settings As New Dictionary(Of UserSettingName, Object)
    End Class

    Public Class GetUserSettingsResponseCollection
        Inherits List(Of GetUserSettingsResponse)
    End Class

    Public Class AutodiscoverService
        Public Property TraceEnabled As Boolean
        Public Property TraceListener As Data.ITraceListener
        Public Property RedirectionUrlValidationCallback As AutodiscoverRedirectionUrlValidationCallback
        Public Property Credentials As Data.ExchangeCredentials
        Public Property Url As Uri

        Public Function GetUserSettings(userSmtpAddress As String, ParamArray userSettingNames As UserSettingName()) As GetUserSettingsResponse
            Return GetUsersSettings({userSmtpAddress}, userSettingNames)(0)
        End Function

        ''' <summary>
        ''' One response per address, in order. An address with no mailbox user gets no settings.
        ''' </summary>
        Public Function GetUsersSettings(userSmtpAddresses As IEnumerable(Of String), ParamArray userSettingNames As UserSettingName()) As GetUserSettingsResponseCollection
            Dim responses As New GetUserSettingsResponseCollection
            For Each address In userSmtpAddresses
                Dim response As New GetUserSettingsResponse With {.SmtpAddress = address}
                Dim found = FindSettings(address)
                For Each name In userSettingNames
                    If found.ContainsKey(name) AndAlso Not String.IsNullOrEmpty(found(name)) Then response.Settings(name) = found(name)
                Next
                Trace("AutodiscoverResponse", address & ": " & String.Join(", ", response.Settings.Select(Function(kvp) kvp.Key.ToString & "=" & kvp.Value.ToString)))
                responses.Add(response)
            Next
            Return responses
        End Function

        Private Sub Trace(traceType As String, message As String)
            If TraceEnabled AndAlso TraceListener IsNot Nothing Then TraceListener.Trace(traceType, message & vbCrLf)
        End Sub

        Private Function Bind(host As String, dn As String) As DirectoryEntry
            Dim user As String = Nothing, password As String = Nothing
            If Credentials IsNot Nothing Then
                user = Credentials.UserName
                password = Credentials.Password
            End If
            Return New DirectoryEntry("LDAP://" & host & "/" & dn, user, password)
        End Function

        Private Shared Function Text(entry As DirectoryEntry, name As String) As String
            If entry Is Nothing OrElse Not entry.Properties.Contains(name) Then Return ""
            Return CStr(entry.Properties(name)(0))
        End Function

        Private Function FindSettings(address As String) As Dictionary(Of UserSettingName, String)
            Dim found As New Dictionary(Of UserSettingName, String)
            Dim host = If(Url IsNot Nothing, Url.Host, address.Substring(address.IndexOf("@") + 1))
            Trace("AutodiscoverRequest", "GetUserSettings " & address & " from " & host)

            Dim escaped = address.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
            Dim result = New DirectorySearcher(Bind(host, Text(Bind(host, "RootDSE"), "defaultNamingContext")),
                "(&(objectClass=user)(|(mail=" & escaped & ")(proxyAddresses=smtp:" & escaped & ")))").FindOne()
            If result Is Nothing Then Return found
            Dim user = result.GetDirectoryEntry()
            If Text(user, "homeMDB") = "" Then Return found

            Dim server = Bind(host, Text(Bind(host, Text(user, "homeMDB")), "msExchOwningServer"))
            Dim fqdn = ""
            For Each value As Object In server.Properties("networkAddress")
                If CStr(value).StartsWith("ncacn_ip_tcp:", StringComparison.OrdinalIgnoreCase) Then fqdn = CStr(value).Substring(13)
            Next
            found(UserSettingName.UserDisplayName) = Text(user, "displayName")
            found(UserSettingName.UserDN) = Text(user, "legacyExchangeDN")
            found(UserSettingName.AutoDiscoverSMTPAddress) = Text(user, "mail")
            found(UserSettingName.InternalMailboxServer) = fqdn
            found(UserSettingName.InternalRpcClientServer) = fqdn
            found(UserSettingName.InternalMailboxServerDN) = Text(server, "legacyExchangeDN")
            found(UserSettingName.ActiveDirectoryServer) = host

            ' "Version 15.1 (Build 31531.3)" is CAS version 15.01.1531.003: the build carries 30000.
            Dim version = System.Text.RegularExpressions.Regex.Match(Text(server, "serialNumber"), "Version (\d+)\.(\d+) \(Build (\d+)\.(\d+)\)")
            If version.Success Then
                found(UserSettingName.CasVersion) = CInt(version.Groups(1).Value) & "." & CInt(version.Groups(2).Value).ToString("00") & "." &
                    (CInt(version.Groups(3).Value) Mod 10000).ToString("0000") & "." & CInt(version.Groups(4).Value).ToString("000")
            End If

            For Each vdirResult As SearchResult In New DirectorySearcher(server, "(|(objectClass=msExchRpcHttpVirtualDirectory)(objectClass=msExchWebServicesVirtualDirectory))").FindAll()
                Dim vdir = vdirResult.GetDirectoryEntry()
                If vdir.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) Then
                    found(UserSettingName.ExternalMailboxServer) = HostOf(Text(vdir, "msExchExternalHostName"))
                    found(UserSettingName.InternalRpcHttpServer) = HostOf(Text(vdir, "msExchInternalHostName"))
                    found(UserSettingName.ExternalMailboxServerAuthenticationMethods) = AuthMethods(Text(vdir, "msExchExternalAuthenticationMethods"))
                    found(UserSettingName.InternalRpcHttpAuthenticationMethod) = AuthMethods(Text(vdir, "msExchInternalAuthenticationMethods"))
                Else
                    found(UserSettingName.InternalEwsUrl) = Text(vdir, "msExchInternalHostName")
                    found(UserSettingName.ExternalEwsUrl) = Text(vdir, "msExchExternalHostName")
                End If
            Next
            Return found
        End Function

        Private Shared Function HostOf(value As String) As String
            Dim uri As Uri = Nothing
            If Uri.TryCreate(value, UriKind.Absolute, uri) Then Return uri.Host
            Return value
        End Function

        ''' <summary>
        ''' The IIS authentication bits (1 Basic, 2 Ntlm, 8192 Negotiate) as names.
        ''' </summary>
        Private Shared Function AuthMethods(flags As String) As String
            Dim value As Integer
            If Not Integer.TryParse(flags, value) Then Return ""
            Dim names As New List(Of String)
            If (value And 1) <> 0 Then names.Add("Basic")
            If (value And 2) <> 0 Then names.Add("Ntlm")
            If (value And 8192) <> 0 Then names.Add("Negotiate")
            Return String.Join(", ", names)
        End Function
    End Class

End Namespace
