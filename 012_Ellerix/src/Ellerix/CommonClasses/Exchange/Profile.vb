' Manages a MAPI profile for Exchange. It opens the profile for administration, reads and writes
' its sections, and adds Exchange mailbox services, either from explicit server and mailbox DNs or
' from autodiscover XML. BeginProfileAdministration fills thisAdminProf and thisMsgSvcAdmin, and
' every section, service and provider accessor relies on them until EndProfileAdministration
' disposes them. The nested services and providers classes take a snapshot of their tables and
' hand out disposable wrappers, each opening its own section, with a native fallback when the
' normal open is refused. Option Compare Text makes VB operators such as = and <> case-insensitive
' here.
Option Compare Text

Namespace Ellerix.CommonClasses.Exchange
Partial Public Class Profile
    Inherits PropertiesClass

    ''' <summary>
    ''' Shared across all Profile instances: BeginImpersonation replaces it and EndImpersonation
    ''' undoes it, so only one impersonation context is tracked per process.
    ''' </summary>
    Private Shared _impersonation As System.Security.Principal.WindowsImpersonationContext
    ''' <summary>
    ''' Fixed UID of the section that EllerixConfigSection opens, retrying with write access when it
    ''' is not found.
    ''' </summary>
    Private Shared ReadOnly EllerixConfigUID As New Guid("00010CA1-C0DE-0000-0000-C1A550000000")

    ''' <summary>
    ''' Undoes any earlier context, impersonates through MAPI33.Helpers.Utils.Impersonate and
    ''' reports whether a context came back. Any exception from the impersonation yields False
    ''' instead of propagating. On the first call _impersonation is Nothing, so Undo throws and the
    ''' inner Catch absorbs it.
    ''' </summary>
    Public Shared Function BeginImpersonation(ByVal Domain As String, User As String, Password As String) As Boolean
        Try
            Try
                _impersonation.Undo()
            Catch ex As Exception

            End Try
            _impersonation = MAPI33.Helpers.Utils.Impersonate(Domain, User, Password, True)
            Return _impersonation IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reverts the shared impersonation context; errors from Undo, including the
    ''' NullReferenceException raised when no context exists, are swallowed.
    ''' </summary>
    Public Shared Sub EndImpersonation()
        Try
            _impersonation.Undo()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Computed once and cached in _isModernAuthProfile, so later reads never touch the profile
    ''' again. The answer starts as False and stays False for Outlook major versions up to 14.
    ''' Otherwise it becomes True when a string property of the global section contains _ADAL in any
    ''' case, the suffix AddExchangeMailboxFromADXml appends to the modern-auth object id.
    ''' </summary>
    Public ReadOnly Property IsModernAuthProfile As Boolean
        Get
            If _isModernAuthProfile.HasValue Then
                Return _isModernAuthProfile.Value
            Else
                _isModernAuthProfile = False
                If Not (AutoDiscoverUtils.OutlookExe.Version.Major > 14) Then
                    Return _isModernAuthProfile.Value
                Else
                    Try
                        ' BeginProfileAdministration returns at once if administration is already
                        ' open, but the Finally below still calls EndProfileAdministration, so a
                        ' caller that was mid-administration loses its open admin objects after
                        ' reading this property.
                        BeginProfileAdministration()
                        Dim section As PropertiesClass = GetGlobalExchangeSection()
                        Dim objectID As String = section(1025310751L, False).ValueAsString
                        ' A Nothing or empty value skips the test and leaves False; ToUpper makes
                        ' the match case-insensitive, so abc_adal also counts.
                        If Not String.IsNullOrEmpty(objectID) Then
                            If objectID.ToUpper().Contains("_ADAL") Then _isModernAuthProfile = True
                        End If
                        Return _isModernAuthProfile.Value
                    Finally
                        EndProfileAdministration()
                    End Try
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Opens any profile section by UID for read/write and wraps it in a new PropertiesClass.
    ''' Unlike GetGlobalExchangeSection it neither caches the section nor throws when both opening
    ''' routes fail; the wrapper is then built around Nothing.
    ''' </summary>
    Public Function GetPropertiesFromSection(ByVal SectionID As Guid) As PropertiesClass
        If Not _IsAdministering Then Throw New NotSupportedException("Cannot access profile sections unless the profile has been opened for administration.  Call BeginProfileAdministration prior to this call")
        Dim section As MAPI33.IProfSect
        ' First route: MAPI_MODIFY plus MAPI_FORCE_ACCESS through IMsgServiceAdmin; a nonzero
        ' HRESULT triggers the native fallback below.
        Dim hr = thisMsgSvcAdmin.OpenProfileSection(SectionID, New Guid, __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_MODIFY Or __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_FORCE_ACCESS, section)
        Dim SectionObj As IntPtr
        If hr <> 0 Then
            ' Fallback: takes the native pointer behind the service admin wrapper, reads the
            ' pointer stored at byte offset 72 of it and wraps that as IMAPIProfile, whose
            ' OpenSection is then tried with flags 0. The same sequence recurs in
            ' GetGlobalExchangeSection and in the ProfileServiceClass constructor.
            Dim unknown As System.IntPtr = CType(thisMsgSvcAdmin, __MAPI33__INTERNALS__.Unknown).NATIVEOBJECT
            Dim Profile As IMAPIProfile = CType(System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(System.Runtime.InteropServices.Marshal.ReadIntPtr(unknown, 72)), IMAPIProfile)
            System.Runtime.InteropServices.Marshal.Release(unknown)
            Try
                Dim hr2 = Profile.OpenSection(SectionID, 0, SectionObj)
                ' Exceptions from OpenSection are swallowed, so a failed fallback falls through to
                ' the wrapper with section still Nothing.
                If hr2 = 0 Then section = SectionObj
            Catch ex As Exception
            Finally
                ' Runs whether or not the open succeeded, releasing the raw section pointer and
                ' the runtime wrapper for IMAPIProfile.
                System.Runtime.InteropServices.Marshal.Release(SectionObj)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Profile)
            End Try
        End If
        Return New PropertiesClass(section, Nothing)
    End Function

    ''' <summary>
    ''' Call this before you do anything with configuring the profile.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BeginProfileAdministration() As Boolean
        ' Runs Utility.Initialize(True, False) on every call, even when administration is already
        ' open.
        Utility.Initialize(True, False)
        ' Re-entrant: a second call while administering returns True and reuses the same admin
        ' objects, and a single EndProfileAdministration then tears them down for every caller.
        If _IsAdministering Then Return True

        ' Opens the profile admin, then the service admin for the profile named _name with an
        ' empty password; _IsAdministering becomes True only when both succeed. On a partial
        ' failure thisAdminProf may already be set, which is why callers run
        ' EndProfileAdministration in their failure branches.
        If MAPI33.MAPI.AdminProfiles(0, thisAdminProf) = MAPI33.Error.Success Then
            If CType(thisAdminProf, __MAPI33__INTERNALS__.ProfAdmin).AdminServices(_name, "", IntPtr.Zero, 0, thisMsgSvcAdmin) = MAPI33.Error.Success Then
                _IsAdministering = True
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Retrieves the global profile section.
    ''' </summary>
    ''' <returns>A new PropertiesClass of the global profile section.</returns>
    ''' <remarks></remarks>
    Private Function GetGlobalExchangeSection() As Ellerix.CommonClasses.Exchange.PropertiesClass
        ' BeginProfileAdministration must have succeeded first; the same check guards
        ' GetPropertiesFromSection.
        If Not _IsAdministering Then Throw New NotSupportedException("Cannot access profile sections unless the profile has been opened for administration.  Call BeginProfileAdministration prior to this call")
        ' The global section stays cached in thisGlobalProfSect for the rest of the administration
        ' session. Each call still returns a fresh PropertiesClass over the same COM object, and
        ' EndProfileAdministration disposes and clears the cache.
        If thisGlobalProfSect IsNot Nothing Then
            Return New Ellerix.CommonClasses.Exchange.PropertiesClass(thisGlobalProfSect, Nothing)
        End If
        ' Same two-route open as GetPropertiesFromSection, aimed at the well-known global section
        ' UID.
        Dim hr = thisMsgSvcAdmin.OpenProfileSection(New Guid(MAPI33.WellKnownValues.ProfileSections.Global), New Guid, __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_MODIFY Or __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_FORCE_ACCESS, thisGlobalProfSect)
        If hr <> 0 Then
            Dim unknown As System.IntPtr = CType(thisMsgSvcAdmin, __MAPI33__INTERNALS__.Unknown).NATIVEOBJECT
            Dim Profile As IMAPIProfile = CType(System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(System.Runtime.InteropServices.Marshal.ReadIntPtr(unknown, 72)), IMAPIProfile)
            System.Runtime.InteropServices.Marshal.Release(unknown)
            Dim GlobalObj As IntPtr
            Try
                Dim hr2 = Profile.OpenSection(New Guid(MAPI33.WellKnownValues.ProfileSections.Global), 0, GlobalObj)
                If hr2 = 0 Then thisGlobalProfSect = GlobalObj
            Catch ex As Exception
            Finally
                System.Runtime.InteropServices.Marshal.Release(GlobalObj)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Profile)
            End Try
        End If
        ' Throws when both routes fail, so IsModernAuthProfile and GlobalSection never receive a
        ' wrapper over Nothing.
        If thisGlobalProfSect Is Nothing Then
            Throw New NullReferenceException("Could not gain access to the profile section")
        End If
        Return New PropertiesClass(thisGlobalProfSect, Nothing)
    End Function


    ''' <summary>
    ''' When administration is closed, it opens it, configures the named service and closes it
    ''' again. When it is already open, it reuses the session and leaves it open for the caller. In
    ''' both cases Using disposes the ProfileServiceClass, releasing its section. Services matches
    ''' the name case-insensitively and yields Nothing for an unknown name.
    ''' </summary>
    Public Function ConfigureService(ByVal ServiceName As String, ByVal AllowUI As Boolean, ByVal ParamArray props() As MAPI33.MapiTypes.Value) As Boolean
        If Not _IsAdministering Then
            Try
                BeginProfileAdministration()
                Using service = Services(ServiceName)
                    Return service.ConfigureService(props, AllowUI)
                End Using
            Finally
                EndProfileAdministration()
            End Try
        End If
        Using service = Services(ServiceName)
            Return service.ConfigureService(props, AllowUI)
        End Using
    End Function

    ''' <summary>
    ''' Convenience overload that configures with UI disallowed.
    ''' </summary>
    Public Function ConfigureService(ByVal ServiceName As String, ByVal ParamArray props() As MAPI33.MapiTypes.Value) As Boolean
        Return ConfigureService(ServiceName, False, props)
    End Function

    ''' <summary>
    ''' Clears the flag, then disposes the cached global section, the service admin and the profile
    ''' admin in that order. All three are set to Nothing so the next BeginProfileAdministration
    ''' reopens them. When nothing is open, the Nothing checks mean only the fields are reset.
    ''' </summary>
    Public Sub EndProfileAdministration()
        _IsAdministering = False
        If thisGlobalProfSect IsNot Nothing Then CType(thisGlobalProfSect, __MAPI33__INTERNALS__.Unknown).Dispose()
        If thisMsgSvcAdmin IsNot Nothing Then CType(thisMsgSvcAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
        If thisAdminProf IsNot Nothing Then CType(thisAdminProf, __MAPI33__INTERNALS__.Unknown).Dispose()
        thisGlobalProfSect = Nothing
        thisMsgSvcAdmin = Nothing
        thisAdminProf = Nothing
    End Sub


    ''' <summary>
    ''' Opens or reuses the cached global section; outside administration it throws
    ''' NotSupportedException.
    ''' </summary>
    Public ReadOnly Property GlobalSection As Ellerix.CommonClasses.Exchange.PropertiesClass
        Get
            Return GetGlobalExchangeSection()
        End Get
    End Property
    ''' <summary>
    ''' Set by BeginProfileAdministration and disposed and cleared by EndProfileAdministration;
    ''' Protected Friend lets the nested service and provider classes reach the service admin.
    ''' </summary>
    Protected Friend thisAdminProf As MAPI33.IProfAdmin

    Protected Friend thisMsgSvcAdmin As MAPI33.IMsgServiceAdmin
    Protected Friend thisProviderAdmin As MAPI33.IProviderAdmin
    Protected Friend thisGlobalProfSect As MAPI33.IProfSect

    Public ReadOnly Property IsAdministering As Boolean
        Get
            Return _IsAdministering
        End Get
    End Property

    Private _services As ProfileServicesClass

    ''' <summary>
    ''' Builds a new ProfileServicesClass on every read, so the service table is re-read each time;
    ''' this is how the mailbox methods find the MSEMS service right after CreateMsgService. Outside
    ''' administration it throws NotSupportedException.
    ''' </summary>
    Public ReadOnly Property Services() As ProfileServicesClass
        Get
            Return New ProfileServicesClass(Me)
        End Get
    End Property

    ''' <summary>
    ''' Named mutex shared by every process that opens the same name; it is created without initial
    ''' ownership, so constructing a Profile never blocks on it.
    ''' </summary>
    Friend ReadOnly _profileLocker As System.Threading.Mutex = New Threading.Mutex(False, "Mapi.Net.Profile-Management-Mutex")
    ''' <summary>
    ''' Creates this profile, must be called explicitly before it can be targeted for Outlook or MAPI
    ''' </summary>
    ''' <returns></returns>
    Public Function Create() As MapiResult
        ' A Nothing or empty name, which VB's = treats alike, is replaced with a GUID string that
        ' keeps its dashes, whereas the parameterless constructor strips them.
        If _name = String.Empty Then _name = Guid.NewGuid.ToString
        If _name.StartsWith("PS:ex2013") Then MsgBox("Attach Debugger for Profile create: " & _name)
        Try
            Dim Profile As MAPI33.IProfAdmin
            ' CreateProfile is called with an empty password and its HRESULT is wrapped in
            ' MapiResult. A failure to get IProfAdmin is reported with its own message, and any
            ' exception becomes a failed MapiResult rather than propagating. Using disposes the
            ' IProfAdmin afterwards.
            Dim hr = MAPI33.MAPI.AdminProfiles(0, Profile)
            If hr = MAPI33.Error.Success Then
                Using Profile
                    Return New MapiResult(CType(Profile, __MAPI33__INTERNALS__.ProfAdmin).CreateProfile(_name, "", IntPtr.Zero, 0))
                End Using
            Else
                Return New MapiResult(hr, "Failed to create the IProfAdmin interface")
            End If
        Catch ex As Exception
            Return New MapiResult(False, ex)
        End Try
    End Function

    ''' <summary>
    ''' Retrieve or Establish the RpcOverHttp settings for a profile, returns a NEW MAPI33.Helpers.Profile.RpcOnHttp object if none was established.
    ''' </summary>
    Public Property ROHSettings() As MAPI33.Helpers.Profile.RpcOnHttp
        Get
            ' Reads the RPC over HTTP settings straight from the named profile through the MAPI33
            ' helper, without needing BeginProfileAdministration.
            Dim Result As New MAPI33.Helpers.Profile.RpcOnHttp
            Result = MAPI33.Helpers.Profile.RpcOnHttp.Get(_name)
            Return Result
        End Get
        Set(ByVal value As MAPI33.Helpers.Profile.RpcOnHttp)
            ' Writes the settings into each provider of the MSEMS service whose ProviderID equals
            ' the well-known global section UID. Administration is ended on exit, including when
            ' the caller had it open. Exceptions inside the provider loop are swallowed; only
            ' failures outside it reach SetLastException.
            Try
                If BeginProfileAdministration() Then
                    Try
                        Using servicesClass = Services("MSEMS")
                            With servicesClass
                                Dim providers = .Providers
                                ' SaveChanges runs on every provider, matched or not and even when
                                ' value is Nothing; only the matching provider with a non-Nothing
                                ' value is changed.
                                For x = 0 To providers.Count - 1
                                    Using prov = providers(x)
                                        If prov.ProviderID = New Guid(MAPI33.WellKnownValues.ProfileSections.Global) Then
                                            If value IsNot Nothing Then
                                                ' Builds the flag word by OR-ing one constant per
                                                ' enabled option; with all five options on, it
                                                ' equals the word AddExchangeMailboxFromADXml writes
                                                ' unconditionally.
                                                Dim roh_flags As Integer = 0
                                                If value.HttpFirstOnFast Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_HTTP_FIRST_ON_FAST
                                                If value.HttpFirstOnSlow Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_HTTP_FIRST_ON_SLOW
                                                If value.MutuallyAuthenticate Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_ENABLE_MUTUAL_AUTH
                                                If value.UseRpcOnHttpMode Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_USE_ROH
                                                If value.UseSslOnly Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_USE_SSL_ONLY

                                                prov(Int32Tags.PR_ROH_FLAGS, 0) = roh_flags
                                                prov(StringTags.PR_ROH_PROXY_SERVER, "|") = value.ProxyServer
                                                ' An empty principal name leaves any principal
                                                ' already stored in the provider in place.
                                                If Not String.IsNullOrEmpty(value.ProxyServerPrincipalName) Then
                                                    prov(StringTags.PR_ROH_PROXY_PRINCIPAL_NAME, "|") = value.ProxyServerPrincipalName
                                                End If
                                                ' The ROHAuthMode value is stored as its integer, so
                                                ' NTLM is written as 2.
                                                prov(Int32Tags.PR_ROH_PROXY_AUTH_SCHEME, 0) = CInt(value.ProxyAuthenticationFlags)
                                            End If
                                        End If
                                        prov.SaveChanges()
                                    End Using
                                Next
                            End With
                        End Using
                    Catch ex As Exception
                    Finally
                        EndProfileAdministration()
                    End Try
                Else
                    ' Begin failed, possibly after opening the profile admin; ending here releases
                    ' whatever was opened.
                    EndProfileAdministration()
                End If
            Catch ex As Exception
                EndProfileAdministration()
                Me.SetLastException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Side channel into AddExchangeMailbox: AddExchangeMailboxFromADXml sets it just before the
    ''' call and resets it to empty right after. When it is non-empty, AddExchangeMailbox writes it
    ''' to the store provider and to the provider of profile type 1, each under its own numeric tag,
    ''' ignoring failures.
    ''' </summary>
    Public AddMailbox_Property_662A001F As String = ""

    ''' <summary>
    ''' Adds an Exchange mailbox to this profile from the XML returned by autodiscover.
    ''' </summary>
    ''' <param name="SmtpOrX500">The primary smtp address of the mailbox</param>
    ''' <param name="AutoDiscoverXMLData">The raw XML retrieved from autodiscover</param>
    ''' <param name="UseAdminPrivilege">Whether or not to attempt to use INBOX ownership</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddExchangeMailboxFromADXml(ByVal SmtpOrX500 As String, ByVal AutoDiscoverXMLData As String, ByVal AutoDiscoverUrlOrServer As String, Optional ByVal UseAdminPrivilege As Boolean = True, Optional ByVal MapiHttpHostServer As String = "", Optional ByVal ExplicitROHSettings As MAPI33.Helpers.Profile.RpcOnHttp = Nothing, Optional ByVal ExchangeMailboxRoleServerFQDN As String = "", Optional Creds As System.Net.NetworkCredential = Nothing) As Boolean
        ' XML that is empty or starts with ERROR means autodiscover failed, and the Else branch
        ' throws with the XML in the message. Otherwise the MapiHttp branch builds the MSEMS
        ' service itself with MapiHttp URLs. The other branch reads DNs from the XML, delegates to
        ' AddExchangeMailbox with one of three RPC over HTTP setups, then stores the autodiscover
        ' URL or server on the new service.
        If Not String.IsNullOrEmpty(AutoDiscoverXMLData) AndAlso Not AutoDiscoverXMLData.StartsWith("ERROR") Then
            If AutoDiscoverUtils.ExchangeSupportsMapiHttp(AutoDiscoverXMLData) Then
                ' The internal MapiHttp URL is preferred; the external one is used when the
                ' internal comes back empty.
                Dim MapiHttp = AutoDiscoverUtils.InteralMailStoreMapiHttpUrlFromADXml(AutoDiscoverXMLData, MapiHttpHostServer)
                'FROM ADXML - must be removed in the future perhaps ?
                If String.IsNullOrEmpty(MapiHttp) Then MapiHttp = AutoDiscoverUtils.ExternalMailStoreMapiHttpUrlFromADXml(AutoDiscoverXMLData, MapiHttpHostServer)
                Dim MapiHttpHost = System.Text.RegularExpressions.Regex.Match(MapiHttp, "//[^/]+").Value.Substring(2)
                Dim ifacePort = 443
                ' Port rules: a numeric :port after the host wins. Otherwise the fifth character
                ' decides, so http: (colon at index 4) gives 80 and https keeps 443.
                If MapiHttpHost.Contains(":") Then
                    Dim PortVal = MapiHttpHost.Substring(MapiHttpHost.IndexOf(":") + 1)
                    If IsNumeric(PortVal) Then ifacePort = Convert.ToInt32(PortVal)
                ElseIf MapiHttp(4) = ":" Then
                    ifacePort = 80
                End If
                ' Probes the host with a TCP connection before touching the profile. Only
                ' HostNotFound switches to the external URL and probes once more; any other socket
                ' failure, or a failure of the second probe, throws. An exception thrown inside
                ' the first Catch leaves this Try directly and is not handled by the Catch below
                ' it.
                Try
                    Dim tc = New System.Net.Sockets.TcpClient(MapiHttpHost, ifacePort)
                    tc.Close()
                Catch selectSectionEx As System.Net.Sockets.SocketException When selectSectionEx.SocketErrorCode = System.Net.Sockets.SocketError.HostNotFound
                    ' Passing an empty host server means MapiHttpHostServer has no influence on
                    ' the external URL chosen here.
                    MapiHttp = AutoDiscoverUtils.ExternalMailStoreMapiHttpUrlFromADXml(AutoDiscoverXMLData, "")
                    MapiHttpHost = System.Text.RegularExpressions.Regex.Match(MapiHttp, "//[^/]+").Value.Substring(2)
                    ifacePort = 443
                    If MapiHttpHost.Contains(":") Then
                        Dim PortVal = MapiHttpHost.Substring(MapiHttpHost.IndexOf(":") + 1)
                        If IsNumeric(PortVal) Then ifacePort = Convert.ToInt32(PortVal)
                    ElseIf MapiHttp(4) = ":" Then
                        ifacePort = 80
                    End If
                    Try
                        Dim tc = New System.Net.Sockets.TcpClient(MapiHttpHost, ifacePort)
                        tc.Close()
                    Catch ex As Exception
                        Throw New Exception("Failed to connect to the MapiHttp host returned by AutoDiscover '" & MapiHttpHost & "'. SocketException: " & ex.Message, ex)
                    End Try
                Catch ex As Exception
                    Throw New Exception("Failed to connect to the MapiHttp host returned by AutoDiscover '" & MapiHttpHost & "'. SocketException: " & ex.Message)
                End Try

                ' From here the flow mirrors the main AddExchangeMailbox overload: create an MSEMS
                ' service, find its store provider, configure each provider, then save each one.
                Try
                    Dim mapiError As New MAPI33.MAPIERROR()
                    If BeginProfileAdministration() Then
                        System.Threading.Thread.CurrentThread.Join(0)
                        Try
                            Dim hr As MAPI33.Error
                            Try
                                ' An SEHException from CreateMsgService is swallowed and leaves hr
                                ' at its default value.
                                hr = thisMsgSvcAdmin.CreateMsgService("MSEMS", "MSExchange", IntPtr.Zero, 0)
                            Catch ex As Runtime.InteropServices.SEHException
                            End Try
                            If hr = MAPI33.Error.Success Then
                                Dim EMSMDB_UID As New Guid(MAPI33.WellKnownValues.ProfileSections.Global)
                                ' Services returns the first service named MSEMS in table order,
                                ' compared case-insensitively.
                                Using MSEMS = Me.Services("MSEMS")
                                    ' Without PR_EMSMDB_SECTION_UID the global section UID is
                                    ' kept. A non-empty byte array overrides it; the Length test
                                    ' relies on VB treating a nonzero Integer as True.
                                    Dim emsdb_uid_bytes As Byte() = MSEMS(BinaryTags.PR_EMSMDB_SECTION_UID, 0)
                                    If emsdb_uid_bytes IsNot Nothing AndAlso emsdb_uid_bytes.Length Then EMSMDB_UID = New Guid(emsdb_uid_bytes)
                                    Dim providers = MSEMS.Providers
                                    For i = 0 To providers.Count - 1
                                        Using prov = providers(i)
                                            ' The provider whose ID matches the store section UID
                                            ' gets the mailbox settings; a provider whose
                                            ' PR_PROFILE_TYPE reads 1 gets the legacy DN, email
                                            ' address and MapiHttp URL.
                                            If prov.ProviderID = EMSMDB_UID Then
                                                prov(StringTags.PR_IAB_SEARCH_BASE, "|") = AutoDiscoverUtils.LegacyDNFromADXml(AutoDiscoverXMLData)
                                                Dim surl As Uri
                                                If AutoDiscoverUrlOrServer.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                                                    surl = New Uri(AutoDiscoverUrlOrServer)
                                                Else
                                                    surl = New Uri("https://" & AutoDiscoverUrlOrServer)
                                                End If
                                                prov(StringTags.PR_IAB_SIZE_LIMIT, "|") = surl.Host
                                                ' Same fixed values as AddExchangeMailbox, except
                                                ' the transport flags, which are 3 here and 0 there.
                                                prov(Int32Tags.PR_PROFILE_VERSION, 0) = 1281
                                                prov(Int32Tags.PR_INTERNET_CONVERSION_HINTS, 0) = 0
                                                prov(Int32Tags.PR_PROFILE_TRANSPORT_FLAGS, 0) = 3
                                                ' Online and on-premises mailboxes differ only in
                                                ' these two values: with UseAdminPrivilege True,
                                                ' online gets 0 Or 1 = 1 and 16384, and on-premises
                                                ' gets 2 Or 1 = 3 and 32768.
                                                If AutoDiscoverUtils.MSOnlineFromADXml(AutoDiscoverXMLData) Then
                                                    prov(Int32Tags.PR_MAX_RECEIVED_HEADERS, 0) = 0 Or If(UseAdminPrivilege, 1, 0)
                                                    prov(Int32Tags.PR_PROFILE_UI_STATE, 0) = 16384
                                                Else
                                                    prov(Int32Tags.PR_MAX_RECEIVED_HEADERS, 0) = 2 Or If(UseAdminPrivilege, 1, 0)
                                                    prov(Int32Tags.PR_PROFILE_UI_STATE, 0) = 32768
                                                End If
                                                ' Always 9 on this branch; only AddExchangeMailbox
                                                ' picks the alternate value for an anonymous auth
                                                ' package.
                                                prov(Int32Tags.PR_INTERNET_ADDRESS_CONVERSION, 0) = 9
                                                ' The MapiHttp URL goes under two tags and its nspi
                                                ' variant under two more. String.Replace is
                                                ' case-sensitive, so a URL spelled EMSMDB is copied
                                                ' unchanged.
                                                prov.AddProperty(MapiHttp, 1716650015)
                                                prov.AddProperty(MapiHttp, 1716715551)
                                                prov.AddProperty(MapiHttp.Replace("emsmdb", "nspi"), 1716781087)
                                                prov.AddProperty(MapiHttp.Replace("emsmdb", "nspi"), 1716846623)

                                                ' Modern-auth values are written only for online
                                                ' mailboxes with Outlook 15 or later, and only when
                                                ' a token comes back. Creds may be Nothing; the
                                                ' null-conditional operators then pass Nothing for
                                                ' user and password. The object id gets the _ADAL
                                                ' suffix that IsModernAuthProfile looks for.
                                                If AutoDiscoverUtils.MSOnlineFromADXml(AutoDiscoverXMLData) AndAlso AutoDiscoverUtils.OutlookExe.Version.Major >= 15 Then
                                                    Dim mAuthToken = AutoDiscoverUtils.RC.GetModernAuthToken(Creds?.UserName, Creds?.Password)
                                                    If mAuthToken IsNot Nothing Then
                                                        prov(StringTags.ModernAuthUpn, "|") = mAuthToken.UPN
                                                        prov.AddProperty("", 1024917535)
                                                        prov(StringTags.ModernAuthObjectID, "|") = mAuthToken.OID & "_ADAL"
                                                    End If
                                                End If
                                                ' The email address from the XML is written under a
                                                ' numeric tag; the profile-type-1 provider below
                                                ' gets the same value.
                                                prov.AddProperty(AutoDiscoverUtils.EmailAddressFromADXml(AutoDiscoverXMLData), 1715535903)

                                                ' All five RPC over HTTP flags are set
                                                ' unconditionally. The proxy is the MapiHttp host
                                                ' with an msstd: principal and NTLM proxy
                                                ' authentication; ExplicitROHSettings plays no part
                                                ' on this branch.
                                                Dim flags As Integer = 0
                                                flags = flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_HTTP_FIRST_ON_FAST
                                                flags = flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_HTTP_FIRST_ON_SLOW
                                                flags = flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_ENABLE_MUTUAL_AUTH
                                                flags = flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_USE_ROH
                                                flags = flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_USE_SSL_ONLY

                                                prov(Int32Tags.PR_ROH_FLAGS, 0) = flags
                                                prov(StringTags.PR_ROH_PROXY_SERVER, "|") = MapiHttpHost
                                                prov(StringTags.PR_ROH_PROXY_PRINCIPAL_NAME, "|") = "msstd:" & MapiHttpHost
                                                prov(Int32Tags.PR_ROH_PROXY_AUTH_SCHEME, 0) = CInt(ROHAuthMode.NTLM)

                                            ElseIf prov(Int32Tags.PR_PROFILE_TYPE, 0) = 1 Then
                                                prov(StringTags.PR_IAB_LOGFILE, "|") = AutoDiscoverUtils.LegacyDNFromADXml(AutoDiscoverXMLData)
                                                prov(Int32Tags.PR_RESOURCE_FLAGS, 0) = 6
                                                prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) = If(UseAdminPrivilege, 1, 0)
                                                prov.AddProperty(AutoDiscoverUtils.EmailAddressFromADXml(AutoDiscoverXMLData), 1715535903)
                                                prov.AddProperty(MapiHttp, 1716650015)
                                                prov.AddProperty(MapiHttp, 1716715551)
                                            ElseIf prov(Int32Tags.PR_RESOURCE_TYPE, 0) = 35 Then
                                            ElseIf prov(Int32Tags.PR_PROFILE_TYPE, 0) = 3 Then
                                            End If
                                            ' Each provider is saved, whether or not a branch
                                            ' above changed it.
                                            prov.SaveChanges()
                                        End Using
                                    Next
                                    Try
                                        ' The autodiscover URL or server is stored on the service
                                        ' section itself; a failure here does not undo the
                                        ' providers already saved.
                                        MSEMS.AddProperty(AutoDiscoverUrlOrServer, 524318)
                                    Catch ex As Exception
                                    End Try
                                End Using
                                Return True
                            Else
                                ' The HRESULT appears by name and in hexadecimal, so a value of
                                ' 0x80004005 ends the message with [80004005].
                                Me.SetLastException(New MapiException("Failed to create a message service in the profile. " & "Error: " & hr.ToString & " [" & hr.ToString("X") & "]", hr))
                            End If
                        Catch ex As Exception
                        Finally
                            ' Administration is ended on every exit from this branch, leaving the
                            ' profile closed for the caller.
                            EndProfileAdministration()
                        End Try
                    Else
                        EndProfileAdministration()
                        Return False
                    End If
                Catch ex As Exception
                    EndProfileAdministration()
                    Me.SetLastException(ex)
                    Return False
                End Try
            Else
                ' Non-MapiHttp path: all DNs are read from the XML up front, and ServerFromADXml
                ' becomes the server name AddExchangeMailbox uses for the home-server addresses
                ' and related provider values.
                Dim ExchangeServerDN = AutoDiscoverUtils.ServerFromADXml(AutoDiscoverXMLData)
                Dim ServerExpr = AutoDiscoverUtils.ServerExprFromADXml(AutoDiscoverXMLData)
                Dim ServerDN = AutoDiscoverUtils.ServerDNFromADXml(AutoDiscoverXMLData)
                Dim LegacyDN = AutoDiscoverUtils.LegacyDNFromADXml(AutoDiscoverXMLData)
                Dim OutlookAnywherePreferred = AutoDiscoverUtils.OutlookAnywherePreferredFromADXml(AutoDiscoverXMLData)

                ' Of the three branches below, only the OutlookAnywhere one uses uri, as its
                ' default proxy host.
                Dim uri As Uri
                If AutoDiscoverUrlOrServer.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                    uri = New Uri(AutoDiscoverUrlOrServer)
                Else
                    uri = New Uri("https://" & AutoDiscoverUrlOrServer)
                End If
                ' Caller-supplied RPC over HTTP settings take precedence over what the XML
                ' prefers. Online mailboxes always drop admin privilege. The side-channel value is
                ' the mailbox-role FQDN when one is given, otherwise the proxy server.
                If ExplicitROHSettings IsNot Nothing Then
                    Dim OutlookAnywhereAuthModeEXCH = AutoDiscoverUtils.OutlookAnywhereEXCHAuthPkgFromADXml(AutoDiscoverXMLData)
                    If AutoDiscoverUtils.MSOnlineFromADXml(AutoDiscoverXMLData) Then UseAdminPrivilege = False
                    If String.IsNullOrEmpty(ExchangeMailboxRoleServerFQDN) Then
                        AddMailbox_Property_662A001F = ExplicitROHSettings.ProxyServer
                    Else
                        AddMailbox_Property_662A001F = ExchangeMailboxRoleServerFQDN
                    End If

                    Dim MSEMSUID As Guid
                    ' An EXCH auth package of anonymous, in any case, selects the alternate
                    ' PR_INTERNET_ADDRESS_CONVERSION value in AddExchangeMailbox. MSEMSUID
                    ' receives the new service's UID through the ByRef Nullable parameter.
                    Dim added = Me.AddExchangeMailbox(ExchangeServerDN, ServerDN, LegacyDN, ExplicitROHSettings, True, Nothing, True, MSEMSUID, OutlookAnywhereAuthModeEXCH.Equals("anonymous", StringComparison.OrdinalIgnoreCase), UseAdminPrivilege)
                    AddMailbox_Property_662A001F = ""
                    If added Then
                        ' The new service's section is opened by UID and released in the Finally,
                        ' even if AddProperty throws.
                        ' AddExchangeMailbox has ended the administration; the service section
                        ' is opened through it again.
                        BeginProfileAdministration()
                        ' Targets the service just created even when the profile already holds
                        ' another MSEMS service, which a lookup by name could return instead.
                        Dim pbox = New ProfileServicesClass.ProfileServiceClass(Me, MSEMSUID)
                        Try
                            pbox.AddProperty(AutoDiscoverUrlOrServer, 524318)
                        Catch ex As Exception
                        Finally
                            pbox.Dispose()
                            EndProfileAdministration()
                        End Try
                    End If
                ElseIf OutlookAnywherePreferred Then
                    Dim OutlookAnywhereCommonName = AutoDiscoverUtils.OutlookAnywhereCertificatePrincipalNameFromADXml(AutoDiscoverXMLData)
                    Dim OutlookAnywhereHostname = uri.Host
                    Dim OutlookAnywhereUseSSL = AutoDiscoverUtils.OutlookAnywhereUseSSLADXml(AutoDiscoverXMLData)
                    Dim OutlookAnywhereAuthModeEXCH = AutoDiscoverUtils.OutlookAnywhereEXCHAuthPkgFromADXml(AutoDiscoverXMLData)
                    Dim OutlookAnywhereAuthModeEXPR = AutoDiscoverUtils.OutlookAnywhereEXPRAuthModeFromADXml(AutoDiscoverXMLData)

                    Dim MyRPCProxySettings = New MAPI33.Helpers.Profile.RpcOnHttp
                    With MyRPCProxySettings
                        .HttpFirstOnFast = True
                        .HttpFirstOnSlow = True
                        ' Mutual authentication is turned on only when the XML carries a
                        ' certificate principal name.
                        If Not String.IsNullOrEmpty(OutlookAnywhereCommonName) Then
                            .MutuallyAuthenticate = True
                            .ProxyServerPrincipalName = OutlookAnywhereCommonName
                        End If
                        If AutoDiscoverUtils.MSOnlineFromADXml(AutoDiscoverXMLData) Then OutlookAnywhereHostname = "outlook.office365.com"
                        .ProxyServer = OutlookAnywhereHostname
                        .UseRpcOnHttpMode = True
                        .UseSslOnly = OutlookAnywhereUseSSL
                        ' An EXPR auth mode of ntlm maps to NTLM and basic to Basic, both ignoring
                        ' case; anything else, including an empty string, gives Negotiate.
                        If OutlookAnywhereAuthModeEXPR.Equals("ntlm", StringComparison.OrdinalIgnoreCase) Then .ProxyAuthenticationFlags = ROHAuthMode.NTLM Else If OutlookAnywhereAuthModeEXPR.Equals("basic", StringComparison.OrdinalIgnoreCase) Then .ProxyAuthenticationFlags = ROHAuthMode.Basic Else .ProxyAuthenticationFlags = ROHAuthMode.Negotiate
                    End With
                    If AutoDiscoverUtils.MSOnlineFromADXml(AutoDiscoverXMLData) Then UseAdminPrivilege = False
                    ' On this branch the side-channel value is the server expression from the XML.
                    AddMailbox_Property_662A001F = ServerExpr
                    Dim MSEMSUID As Guid
                    ' The omitted arguments keep AddExchangeMailbox's defaults: no additional
                    ' global props, and home-server addresses written.
                    Dim added = Me.AddExchangeMailbox(ExchangeServerDN, ServerDN, LegacyDN, MyRPCProxySettings, True, ,, MSEMSUID, OutlookAnywhereAuthModeEXCH.Equals("anonymous", StringComparison.OrdinalIgnoreCase), UseAdminPrivilege)
                    AddMailbox_Property_662A001F = ""
                    If added Then
                        ' AddExchangeMailbox has ended the administration; the service section
                        ' is opened through it again.
                        BeginProfileAdministration()
                        Dim pbox = New ProfileServicesClass.ProfileServiceClass(Me, MSEMSUID)
                        Try
                            pbox.AddProperty(AutoDiscoverUrlOrServer, 524318)
                        Catch ex As Exception
                        Finally
                            pbox.Dispose()
                            EndProfileAdministration()
                        End Try
                    End If
                Else
                    Dim MSEMSUID As Guid
                    ' Plain RPC: only the service UID and auth flag are passed, so encryption,
                    ' home-server addresses and admin privilege take AddExchangeMailbox's defaults
                    ' of True; this method's UseAdminPrivilege argument is not forwarded.
                    If Me.AddExchangeMailbox(ExchangeServerDN, ServerDN, LegacyDN,,,,, MSEMSUID, False) Then
                        ' AddExchangeMailbox has ended the administration; the service section
                        ' is opened through it again.
                        BeginProfileAdministration()
                        Dim pbox = New ProfileServicesClass.ProfileServiceClass(Me, MSEMSUID)
                        Try
                            pbox.AddProperty(AutoDiscoverUrlOrServer, 524318)
                        Catch ex As Exception
                        Finally
                            pbox.Dispose()
                            EndProfileAdministration()
                        End Try
                    End If
                End If
            End If
            Return True
        Else
            ' The message combines server, address and raw XML, so the caller sees the
            ' autodiscover response that was rejected.
            Throw New Exception("Failed to get AutoDiscover info from '" & AutoDiscoverUrlOrServer & "' for '" & SmtpOrX500 & vbNewLine & vbNewLine & AutoDiscoverXMLData)
        End If
    End Function

    ''' <summary>
    ''' Online shortcut: autodiscover against a fixed Office 365 host, then the same flow as the URL
    ''' overload.
    ''' </summary>
    Public Function AddO365Mailbox(ByVal AutoDiscoverCreds As System.Net.NetworkCredential, ByVal SmtpOrX500 As String) As Boolean
        Return AddExchangeMailbox("autodiscover-s.outlook.com", AutoDiscoverCreds, SmtpOrX500)
    End Function

    ''' <summary>
    ''' Fetches autodiscover XML, asking for MapiHttp when the installed Outlook supports it. The
    ''' XML is passed on with UseAdminPrivilege False, along with the credentials used for the
    ''' modern-auth token.
    ''' </summary>
    Public Function AddExchangeMailbox(ByVal AutoDiscoverUrlOrServer As String, ByVal AutoDiscoverCreds As System.Net.NetworkCredential, ByVal SmtpOrX500 As String) As Boolean
        Dim ADXML = AutoDiscoverUtils.GetAutodiscoverXML(SmtpOrX500, AutoDiscoverUrlOrServer, AutoDiscoverCreds, AutoDiscoverUtils.OutlookSupportsMapiHttp, "")
        Return AddExchangeMailboxFromADXml(SmtpOrX500, ADXML, AutoDiscoverUrlOrServer, False, "", Nothing, "", AutoDiscoverCreds)
    End Function

    Public Function AddExchangeMailbox(ByVal ExchangeServerX500 As String, ByVal MailboxX500 As String, Optional ByVal ROHSettings As MAPI33.Helpers.Profile.RpcOnHttp = Nothing, Optional ByVal EncryptRPC As Boolean = True) As Boolean
        ' The server name is the text after the last /cn=, so /o=Org/ou=Site/cn=Servers/cn=EX01
        ' gives EX01. Without any /cn=, LastIndexOf gives -1 and the name starts at index 3.
        Dim svrname = ExchangeServerX500.Substring(ExchangeServerX500.LastIndexOf("/cn=") + 4) 'Should actually do a search by RDN value.
        Return AddExchangeMailbox(svrname, ExchangeServerX500, MailboxX500, ROHSettings, EncryptRPC)
    End Function

    ''' <summary>
    ''' Creates an MSEMS service and configures its providers. The store provider named by
    ''' PR_EMSMDB_SECTION_UID gets the mailbox, server and RPC over HTTP settings; providers of
    ''' profile type 1 or 3 or resource type 35 get their own server values. Returns True only after
    ''' every provider is saved. Every exception is caught and administration is ended on every
    ''' path, so ServiceUID is the handle left for follow-up writes.
    ''' </summary>
    Public Function AddExchangeMailbox(ByVal ExchangeServerName As String, ByVal ExchangeServerX500 As String, ByVal MailboxX500 As String, Optional ByVal ROHSettings As MAPI33.Helpers.Profile.RpcOnHttp = Nothing, Optional ByVal EncryptRPC As Boolean = True, Optional AdditionalGlobalProps() As MAPI33.MapiTypes.Value = Nothing, Optional ByVal SetHomeServerAddrs As Boolean = True, Optional ByRef ServiceUID As Guid? = Nothing, Optional AnonymousAuthPackage As Boolean = False, Optional UseAdminPrivilege As Boolean = True) As Boolean
        ' An empty server name hands over to the X500 overload, which derives the name from the
        ' server DN and calls back here.
        If String.IsNullOrEmpty(ExchangeServerName) Then Return AddExchangeMailbox(ExchangeServerX500, MailboxX500, ROHSettings, EncryptRPC)
        Try
            Dim mapiError As New MAPI33.MAPIERROR()
            If BeginProfileAdministration() Then
                System.Threading.Thread.CurrentThread.Join(0)
                Try
                    Dim hr As MAPI33.Error
                    Try
                        hr = thisMsgSvcAdmin.CreateMsgService("MSEMS", "MSExchange", IntPtr.Zero, 0)
                    Catch ex As Runtime.InteropServices.SEHException
                    End Try
                    If hr = MAPI33.Error.Success Then
                        Dim EMSMDB_UID As New Guid(MAPI33.WellKnownValues.ProfileSections.Global)
                        Using MSEMS = Me.Services("MSEMS")
                            ' Set before the providers are touched, so the caller gets the UID
                            ' even when a later provider write throws.
                            ServiceUID = MSEMS.ServiceID
                            Dim emsdb_uid_bytes As Byte() = MSEMS(BinaryTags.PR_EMSMDB_SECTION_UID, 0)
                            If emsdb_uid_bytes IsNot Nothing AndAlso emsdb_uid_bytes.Length Then EMSMDB_UID = New Guid(emsdb_uid_bytes)
                            Dim providers = MSEMS.Providers
                            For i = 0 To providers.Count - 1
                                Using prov = providers(i)
                                    If prov.ProviderID = EMSMDB_UID Then
                                        prov(StringTags.PR_IAB_SEARCH_BASE, "|") = MailboxX500
                                        prov(StringTags.PR_IAB_USER_NAME, "|") = ExchangeServerName
                                        prov(StringTags.PR_PROFILE_HOME_SERVER_DN, "|") = ExchangeServerX500
                                        prov(Int32Tags.PR_PROFILE_VERSION, 0) = 1281
                                        prov(Int32Tags.PR_INTERNET_CONVERSION_HINTS, 0) = 0
                                        prov(Int32Tags.PR_PROFILE_TRANSPORT_FLAGS, 0) = 0
                                        ' EncryptRPC and UseAdminPrivilege combine into one value:
                                        ' True/True gives 0 Or 1 = 1, False/True gives 3,
                                        ' False/False gives 2.
                                        prov(Int32Tags.PR_MAX_RECEIVED_HEADERS, 0) = If(EncryptRPC, 0, 2) Or If(UseAdminPrivilege, 1, 0)
                                        ' With EncryptRPC the value is 16384 Or 256 = 16640;
                                        ' without it, 256.
                                        prov(Int32Tags.PR_PROFILE_UI_STATE, 0) = If(EncryptRPC, 16384, 0) Or 256
                                        If AnonymousAuthPackage Then prov(Int32Tags.PR_INTERNET_ADDRESS_CONVERSION, 0) = -2147422207 Else prov(Int32Tags.PR_INTERNET_ADDRESS_CONVERSION, 0) = 9
                                        Try
                                            ' Errors writing the side-channel value are ignored so
                                            ' the remaining settings are still applied.
                                            If AddMailbox_Property_662A001F <> "" Then prov.AddProperty(AddMailbox_Property_662A001F, 1714028575)
                                        Catch ex As Exception

                                        End Try
                                        prov(Int32Tags.PR_PROFILE_MAX_RESTRICT, 0) = 1000000
                                        ' {0} is the full server name and {1} its first
                                        ' dot-separated label, so ex01.corp.local gives
                                        ' ncalrpc:ex01|ncacn_ip_tcp:ex01.corp.local|ncacn_spx:ex01
                                        ' and so on. A name made only of dots leaves no labels;
                                        ' index 0 then throws and the inner Catch ends the method
                                        ' with False.
                                        If SetHomeServerAddrs Then prov(StringTags.PR_PROFILE_HOME_SERVER_ADDRS, "|") = String.Format("ncalrpc:{1}|ncacn_ip_tcp:{0}|ncacn_spx:{1}|ncacn_np:{1}|netbios:{1}|ncacn_vns_spp:{1}", ExchangeServerName, ExchangeServerName.Split(".".ToCharArray, StringSplitOptions.RemoveEmptyEntries)(0)) Else prov(StringTags.PR_PROFILE_HOME_SERVER_ADDRS, "|") = ""

                                        ' The additional props are copied onto the store provider
                                        ' as given; the profile-type-1 provider takes only
                                        ' PR_PROFILE_OPEN_FLAGS from them, overriding its
                                        ' admin-privilege value.
                                        If AdditionalGlobalProps IsNot Nothing Then
                                            For Each prop In AdditionalGlobalProps
                                                prov.AddProperty(prop)
                                            Next
                                        End If
                                        ' RPC over HTTP values are written only when a proxy
                                        ' server is named; otherwise those properties keep what
                                        ' the new service already holds.
                                        If ROHSettings IsNot Nothing AndAlso Not String.IsNullOrEmpty(ROHSettings.ProxyServer) Then
                                            Dim roh_flags As Integer = 0
                                            If ROHSettings.HttpFirstOnFast Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_HTTP_FIRST_ON_FAST
                                            If ROHSettings.HttpFirstOnSlow Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_HTTP_FIRST_ON_SLOW
                                            If ROHSettings.MutuallyAuthenticate Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_ENABLE_MUTUAL_AUTH
                                            If ROHSettings.UseRpcOnHttpMode Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_USE_ROH
                                            If ROHSettings.UseSslOnly Then roh_flags = roh_flags Or MAPI33.Helpers.Profile.RpcOnHttp.PR_ROH_USE_SSL_ONLY

                                            prov(Int32Tags.PR_ROH_FLAGS, 0) = roh_flags
                                            prov(StringTags.PR_ROH_PROXY_SERVER, "|") = ROHSettings.ProxyServer
                                            If Not String.IsNullOrEmpty(ROHSettings.ProxyServerPrincipalName) Then
                                                prov(StringTags.PR_ROH_PROXY_PRINCIPAL_NAME, "|") = ROHSettings.ProxyServerPrincipalName
                                            End If
                                            prov(Int32Tags.PR_ROH_PROXY_AUTH_SCHEME, 0) = CInt(ROHSettings.ProxyAuthenticationFlags)
                                        End If
                                    ElseIf prov(Int32Tags.PR_PROFILE_TYPE, 0) = 1 Then
                                        prov(StringTags.PR_IAB_LOGFILE, "|") = MailboxX500
                                        prov(StringTags.PR_IAB_ERRLOGGING, "|") = ExchangeServerName
                                        prov(Int32Tags.PR_RESOURCE_FLAGS, 0) = 6
                                        prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) = If(UseAdminPrivilege, 1, 0)

                                        Try
                                            If AddMailbox_Property_662A001F <> "" Then prov.AddProperty(AddMailbox_Property_662A001F, 1714094111)
                                        Catch ex As Exception

                                        End Try


                                        If AdditionalGlobalProps IsNot Nothing Then
                                            For Each prop In AdditionalGlobalProps
                                                ' When several entries carry PR_PROFILE_OPEN_FLAGS,
                                                ' the last one wins.
                                                If prop.PropTag = Int32Tags.PR_PROFILE_OPEN_FLAGS Then prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) = DirectCast(prop, MAPI33.MapiTypes.MapiInt32).Value
                                            Next
                                        End If
                                    ElseIf prov(Int32Tags.PR_RESOURCE_TYPE, 0) = 35 Then
                                        ' Resource type 35 providers get the server name under two
                                        ' tags and the fixed value 16777216, which is &H1000000.
                                        prov(StringTags.PR_IAB_ERRLOGGING, "|") = ExchangeServerName
                                        prov(StringTags.PR_IAB_SEARCH_BASE, "|") = ExchangeServerName
                                        prov(Int32Tags.PR_MAX_RECEIVED_HEADERS, 0) = 16777216
                                    ElseIf prov(Int32Tags.PR_PROFILE_TYPE, 0) = 3 Then
                                        ' 15 already has bit 0 set, so the admin case stays 15 and
                                        ' the non-admin case clears that bit, giving 14.
                                        prov(Int32Tags.PR_RESOURCE_FLAGS, 0) = 64
                                        prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) = 15
                                        If UseAdminPrivilege Then
                                            prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) = prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) Or 1
                                        Else
                                            prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) = prov(Int32Tags.PR_PROFILE_OPEN_FLAGS, 0) And (Not 1)
                                        End If
                                        prov(StringTags.PR_PROFILE_SERVER_DN, "|") = ExchangeServerX500
                                        prov(StringTags.PR_IAB_ERRLOGGING, "|") = ExchangeServerName
                                    End If
                                    ' Saved per provider inside the loop, so a failure on a later
                                    ' provider leaves the earlier ones written.
                                    prov.SaveChanges()
                                End Using
                            Next
                        End Using
                        Return True
                    Else
                        Me.SetLastException(New MapiException("Failed to create a message service in the profile. " & "Error: " & hr.ToString & " [" & hr.ToString("X") & "]", hr))
                    End If
                Catch ex As Exception
                Finally
                    EndProfileAdministration()
                End Try
            Else
                EndProfileAdministration()
                Return False
            End If
        Catch ex As Exception
            EndProfileAdministration()
            Me.SetLastException(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Opens the config section of this profile. BeginProfileAdministration must have been called first.
    ''' </summary>
    ''' <param name="OpenForWriteAccess"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EllerixConfigSection(Optional ByVal OpenForWriteAccess As Boolean = False) As PropertiesClass
        Get
            ' Opens with no flags unless write access is requested, and a NotFound result is
            ' retried with MAPI_MODIFY added. There is no administration check here: without
            ' BeginProfileAdministration, thisMsgSvcAdmin is Nothing and the call raises
            ' NullReferenceException.
            Dim t As __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS = Nothing
            If OpenForWriteAccess Then t = t Or __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_MODIFY
            Dim x As MAPI33.IProfSect
            Dim hr = thisMsgSvcAdmin.OpenProfileSection(EllerixConfigUID, New Guid, t, x)
            If hr = MAPI33.Error.NotFound Then
                t = t Or __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_MODIFY
                hr = thisMsgSvcAdmin.OpenProfileSection(EllerixConfigUID, New Guid, t, x)
            End If
            Dim ThrowError As Boolean = False
            ' Any remaining failing HRESULT is handed to Utility.ThrowErrorOnFail with this
            ' message before the wrapper is built.
            Utility.ThrowErrorOnFail(hr, "Failed to open the config section in the profile.", Nothing)
            Return New PropertiesClass(x, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The message services of this profile.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ProfileServicesClass
        ''' <summary>
        ''' serviceIDs and serviceNames are parallel arrays filled once by the constructor from the
        ''' message service table, so the list stays fixed after construction.
        ''' </summary>
        Private serviceIDs() As Guid
        Private serviceNames() As String
        Private thatProfile As Profile

        Public ReadOnly Property ServiceName(ByVal index As Integer) As String
            Get
                Return serviceNames(index)
            End Get
        End Property

        Private _count As Integer

        Public ReadOnly Property Count() As Integer
            Get
                Return serviceIDs.Length
            End Get
        End Property

        ''' <summary>
        ''' Requires open administration. Each row of the table gives a service UID in column 0 and
        ''' its name in column 1.
        ''' </summary>
        Public Sub New(ByVal Profile As Profile)
            If Not Profile._IsAdministering Then Throw New NotSupportedException("Cannot enumerate properties nor elements of a profile without first calling BeginProfileAdministration")
            thatProfile = Profile
            Dim thisTable As MAPI33.IMAPITable
            If thatProfile.thisMsgSvcAdmin.GetMsgServiceTable(0, thisTable) = MAPI33.Error.Success Then
                Using thisTable
                    Dim setting = Utility.GetTableRows(thisTable, Nothing, New MAPI33.Tags() {MAPI33.Tags.PR_SERVICE_UID, MAPI33.Tags.PR_SERVICE_NAME})
                    ' setting is a two-column grid, so halving its total Length gives the row
                    ' count; three services give six cells and three entries.
                    Dim serviceCount As Integer = setting.Length / 2
                    serviceIDs = Array.CreateInstance(GetType(Guid), serviceCount)
                    ' VB array bounds are inclusive, so an upper bound of serviceCount - 1 yields
                    ' serviceCount elements.
                    serviceNames = New String(serviceCount - 1) {}
                    For I = 0 To setting.GetUpperBound(0)
                        serviceIDs(I) = New Guid(Utility.GetBinary(setting(I, 0)))
                        serviceNames(I) = Utility.GetString(setting(I, 1))
                    Next
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Each call opens a new section for the service at that index.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ProfileServiceClass
            Get
                ' An empty profile gets a descriptive IndexOutOfRangeException; an index past the
                ' end still fails on the array access.
                If serviceIDs.Length = 0 Then Throw New IndexOutOfRangeException("There are no services in this profile")
                Return New ProfileServiceClass(thatProfile, serviceIDs(Index))
            End Get
        End Property

        ''' <summary>
        ''' Returns a wrapper for the first service whose name matches case-insensitively, or
        ''' Nothing when none does. Each wrapper opens its own section and should be disposed, as
        ''' the callers in Profile do with Using.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As ProfileServiceClass
            Get
                If serviceIDs.Length = 0 Then Throw New IndexOutOfRangeException("There are no services in this profile")
                Dim res As ProfileServiceClass
                For x = 0 To serviceNames.GetUpperBound(0)
                    If serviceNames(x).Equals(name, StringComparison.OrdinalIgnoreCase) Then
                        res = New ProfileServiceClass(thatProfile, serviceIDs(x))
                        Exit For
                    End If
                Next
                Return res
            End Get
        End Property

#Region "ProfileSection..."
        ''' <summary>
        ''' Property wrapper over one message service's profile section, opened at construction and
        ''' released by Dispose. Providers, CreateProvider and RemoveProvider each get a fresh
        ''' IProviderAdmin for this service; CreateProvider and RemoveProvider release theirs before
        ''' returning.
        ''' </summary>
        Public Class ProfileServiceClass
            Inherits PropertiesClass
            Implements IDisposable

            Private thatProfile As Profile
            Private providerIDs() As Guid
            Private thisSection As MAPI33.IProfSect
            Private thisServiceUID As Guid

            Public Sub New(ByVal theProfile As Profile, ByVal ServiceUID As System.Guid)
                MyBase.New(False)
                thatProfile = theProfile
                thisServiceUID = ServiceUID
                ' Opened with MAPI_FORCE_ACCESS only. When that fails, the same native
                ' IMAPIProfile fallback as for the global section is used, and a constructor left
                ' without a section throws rather than building an empty wrapper.
                Dim hr2 = thatProfile.thisMsgSvcAdmin.OpenProfileSection(ServiceUID, New Guid, __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.MAPI_FORCE_ACCESS, thisSection)
                If hr2 <> 0 Then
                    Dim unknown As System.IntPtr = CType(thatProfile.thisMsgSvcAdmin, __MAPI33__INTERNALS__.Unknown).NATIVEOBJECT
                    Dim Profile As IMAPIProfile = CType(System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(System.Runtime.InteropServices.Marshal.ReadIntPtr(unknown, 72)), IMAPIProfile)
                    System.Runtime.InteropServices.Marshal.Release(unknown)
                    Dim GlobalObj As IntPtr
                    Try
                        Dim hr = Profile.OpenSection(ServiceUID, 0, GlobalObj)
                        If hr = 0 Then thisSection = GlobalObj
                    Catch ex As Exception
                    Finally
                        System.Runtime.InteropServices.Marshal.Release(GlobalObj)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Profile)
                    End Try
                End If
                If thisSection Is Nothing Then Throw New NullReferenceException("Could not gain access to the profile section")
                ' Binds the base PropertiesClass to the section only once it is known to exist.
                MyBase.ObjectWithProperties(thisSection, Nothing, True, 0)
            End Sub

            ''' <summary>
            ''' Unwraps each Utility.MapiProp to its MAPI value and configures without UI; an empty
            ''' argument list gives an empty array.
            ''' </summary>
            Public Function ConfigureService(ByVal ParamArray props() As Utility.MapiProp) As Boolean
                Dim _props(props.Length - 1) As MAPI33.MapiTypes.Value
                For x = 0 To props.Length - 1
                    _props(x) = props(x).Value
                Next
                Return ConfigureService(_props)
            End Function

            ''' <summary>
            ''' Returns True only when ConfigureMsgService succeeds on this service's UID;
            ''' SERVICE_UI_ALLOWED is set only when AllowUI is True.
            ''' </summary>
            Public Function ConfigureService(ByVal props() As MAPI33.MapiTypes.Value, Optional ByVal AllowUI As Boolean = False) As Boolean
                Dim t As __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS = Nothing
                If AllowUI Then t = __MAPI33__INTERNALS__.MsgServiceAdmin.FLAGS.SERVICE_UI_ALLOWED
                Dim res As New MapiResult(thatProfile.thisMsgSvcAdmin.ConfigureMsgService(thisServiceUID, IntPtr.Zero, t, props))
                With res
                    If .Success Then Return True
                End With
                Return False
            End Function

            ''' <summary>
            ''' Creates a provider in this service with modify and forced access, then reopens it by
            ''' its new UID through a fresh Providers enumeration. Returns Nothing when the provider
            ''' admin cannot be obtained; a failing CreateProvider result goes to
            ''' Utility.ThrowErrorOnFail. The provider admin is disposed in Finally either way.
            ''' </summary>
            Public Function CreateProvider(ByVal ProviderName As String) As ProfileProvidersClass.ProfileProviderClass
                Dim res As ProfileProvidersClass.ProfileProviderClass
                Dim thisProvAdmin As MAPI33.IProviderAdmin
                Try
                    If Utility.Success(thatProfile.thisMsgSvcAdmin.AdminProviders(thisServiceUID, 0, thisProvAdmin)) Then
                        Dim NewProviderID As Guid
                        Dim ProvError = CType(thisProvAdmin, __MAPI33__INTERNALS__.ProviderAdmin).CreateProvider(ProviderName, Nothing, IntPtr.Zero, CType(MAPI33.MAPI.FLAGS.MAPI_MODIFY Or MAPI33.MAPI.FLAGS.MAPI_FORCE_ACCESS, __MAPI33__INTERNALS__.ProviderAdmin.FLAGS), NewProviderID)
                        Utility.ThrowErrorOnFail(ProvError, Nothing)
                        res = Me.Providers(NewProviderID)
                    End If
                Finally
                    If thisProvAdmin IsNot Nothing Then CType(thisProvAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
                End Try
                Return res
            End Function

            ''' <summary>
            ''' Deletes a provider by UID through a temporary provider admin, disposed afterwards;
            ''' the result goes to Utility.ThrowErrorOnFail.
            ''' </summary>
            Public Sub RemoveProvider(ByVal ProviderID As System.Guid)
                Dim thisProvAdmin As MAPI33.IProviderAdmin
                Try
                    If Utility.Success(thatProfile.thisMsgSvcAdmin.AdminProviders(thisServiceUID, 0, thisProvAdmin)) Then
                        Dim ProvError = CType(thisProvAdmin, __MAPI33__INTERNALS__.ProviderAdmin).DeleteProvider(ProviderID)
                        Utility.ThrowErrorOnFail(ProvError, Nothing)
                    End If
                Finally
                    If thisProvAdmin IsNot Nothing Then CType(thisProvAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
                End Try
            End Sub

            ''' <summary>
            ''' Enumerates the providers anew on each read, so providers created after this object
            ''' was built are included.
            ''' </summary>
            Public ReadOnly Property Providers As ProfileProvidersClass
                Get
                    Return New ProfileProvidersClass(thatProfile, thisServiceUID)
                End Get
            End Property

            Public ReadOnly Property ProvidersCount() As Integer
                Get
                    Return providerIDs.Length
                End Get
            End Property

            Public ReadOnly Property ServiceID As Guid
                Get
                    Return thisServiceUID
                End Get
            End Property

            ''' <summary>
            ''' Disposes the section and swallows any error from it, so a repeated Dispose call does
            ''' not propagate an exception.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                Try
                    CType(thisSection, __MAPI33__INTERNALS__.Unknown).Dispose()
                Catch ex As Exception
                End Try
                GC.SuppressFinalize(Me)
            End Sub

        End Class
#End Region

    End Class

#Region "ProfileDataAndProviders..."
    ''' <summary>
    ''' Snapshot of one service's provider UIDs, taken at construction. Each indexer opens a new
    ''' IProviderAdmin and hands it to a new ProfileProviderClass, which opens the provider's
    ''' section in its constructor. The getter disposes the admin when it returns, and the provider
    ''' makes no further use of it after construction.
    ''' </summary>
    Public Class ProfileProvidersClass
        Implements IDisposable

        Private thatProfile As Profile
        Private thisServiceID As Guid
        Private providerIDs() As Guid
        Private thisAdminProvider As MAPI33.IProviderAdmin

        Public Sub New(ByVal theProfile As Profile, ByVal serviceUID As System.Guid)
            thatProfile = theProfile
            thisServiceID = serviceUID

            Dim thisTable As MAPI33.IMAPITable
            Dim thisProvAdmin As MAPI33.IProviderAdmin
            Try
                If Utility.Success(thatProfile.thisMsgSvcAdmin.AdminProviders(serviceUID, 0, thisProvAdmin)) Then
                    If Utility.Success(CType(thisProvAdmin, __MAPI33__INTERNALS__.ProviderAdmin).GetProviderTable(0, thisTable)) Then
                        Dim setting = Utility.GetTableRows(thisTable, Nothing, New MAPI33.Tags() {MAPI33.Tags.PR_PROVIDER_UID})
                        ' The table has one column, so its Length equals the row count. Only
                        ' MapiBinary cells are converted, packed from index 0 by zi, so non-binary
                        ' cells leave Guid.Empty slots at the end. For example, three rows with
                        ' one non-binary value give two UIDs and one Guid.Empty, while Count still
                        ' reports three.
                        providerIDs = Array.CreateInstance(GetType(Guid), setting.Length)
                        Dim zi As Integer
                        For Each value In setting
                            If TypeOf value Is MAPI33.MapiTypes.MapiBinary Then
                                providerIDs(zi) = New System.Guid(Utility.GetBinary(value))
                                zi += 1
                            End If
                        Next
                    End If
                End If
            Finally
                ' The provider admin and the table are both released even when reading the table
                ' throws.
                If thisProvAdmin IsNot Nothing Then CType(thisProvAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
                If thisTable IsNot Nothing Then CType(thisTable, __MAPI33__INTERNALS__.Unknown).Dispose()
            End Try


        End Sub


        Public ReadOnly Property Count() As Integer
            Get
                Return providerIDs.Length
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when AdminProviders fails; an index beyond the snapshot throws from the
        ''' array access.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ProfileProviderClass
            Get
                Dim thisProvAdmin As MAPI33.IProviderAdmin
                Try
                    If thatProfile.thisMsgSvcAdmin.AdminProviders(thisServiceID, 0, thisProvAdmin) = MAPI33.Error.Success Then
                        Return New ProfileProviderClass(thisProvAdmin, providerIDs(Index))
                    End If
                Finally
                    If thisProvAdmin IsNot Nothing Then CType(thisProvAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
                End Try
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal UID As Guid) As ProfileProviderClass
            Get
                Dim thisProvAdmin As MAPI33.IProviderAdmin
                Try
                    If thatProfile.thisMsgSvcAdmin.AdminProviders(thisServiceID, 0, thisProvAdmin) = MAPI33.Error.Success Then
                        Return New ProfileProviderClass(thisProvAdmin, UID)
                    End If
                Finally
                    If thisProvAdmin IsNot Nothing Then CType(thisProvAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
                End Try
            End Get
        End Property


        ''' <summary>
        ''' The Guid constructor needs exactly 16 bytes and throws ArgumentException otherwise.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal UID() As Byte) As ProfileProviderClass
            Get
                Dim thisProvAdmin As MAPI33.IProviderAdmin
                Try
                    If thatProfile.thisMsgSvcAdmin.AdminProviders(thisServiceID, 0, thisProvAdmin) = MAPI33.Error.Success Then
                        Return New ProfileProviderClass(thisProvAdmin, New Guid(UID))
                    End If
                Finally
                    If thisProvAdmin IsNot Nothing Then CType(thisProvAdmin, __MAPI33__INTERNALS__.Unknown).Dispose()
                End Try
            End Get
        End Property

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' disposedValue turns repeat calls into no-ops; it is set even when called with
            ' disposing False.
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        If thisAdminProvider IsNot Nothing Then CType(thisAdminProvider, __MAPI33__INTERNALS__.Unknown).Dispose()
                    Catch ex As Exception
                    End Try
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


#Region "Provider..."
        ''' <summary>
        ''' Property wrapper over one provider's profile section, which Dispose releases.
        ''' </summary>
        Public Class ProfileProviderClass
            Inherits PropertiesClass
            Implements IDisposable
            Private thatProviderAdmin As MAPI33.IProviderAdmin
            Private thisSection As MAPI33.IProfSect
            Private _providerID As Guid

            Public Sub New(ByVal providerAdmin As MAPI33.IProviderAdmin, ByVal providerID As Guid)
                MyBase.New(False)
                thatProviderAdmin = providerAdmin
                _providerID = providerID
                ' The first open uses modify plus forced access. On failure, the code writes byte
                ' 2 at offset 96 of the provider admin's native object and retries with modify
                ' only. If the retry also fails, the object is returned with no section bound.
                If Utility.Success(thatProviderAdmin.OpenProfileSection(providerID, New Guid, CType(MAPI33.MAPI.FLAGS.MAPI_MODIFY Or MAPI33.MAPI.FLAGS.MAPI_FORCE_ACCESS, __MAPI33__INTERNALS__.ProviderAdmin.FLAGS), thisSection)) Then
                    MyBase.ObjectWithProperties(thisSection, Nothing, True, 0)
                Else
                    Dim thatNativeObject = CType(thatProviderAdmin, __MAPI33__INTERNALS__.Unknown).NATIVEOBJECT
                    System.Runtime.InteropServices.Marshal.WriteByte(thatNativeObject, 96, 2) 'set storeflags on iesAdmin
                    System.Runtime.InteropServices.Marshal.Release(thatNativeObject)
                    Dim hr = thatProviderAdmin.OpenProfileSection(providerID, New Guid, CType(MAPI33.MAPI.FLAGS.MAPI_MODIFY, __MAPI33__INTERNALS__.ProviderAdmin.FLAGS), thisSection)
                    If Utility.Success(hr) Then
                        MyBase.ObjectWithProperties(thisSection, Nothing, True, 0)
                    End If
                End If
            End Sub

            Public ReadOnly Property ProviderID() As System.Guid
                Get
                    Return _providerID
                End Get
            End Property

            Public Sub Dispose() Implements IDisposable.Dispose
                CType(thisSection, __MAPI33__INTERNALS__.Unknown).Dispose()
                GC.SuppressFinalize(Me)
            End Sub
        End Class
#End Region

    End Class


#End Region

#Region "profile mutex to mutual prevent operating on the same profile from multiple threads simultaneously"
    ''' <summary>
    ''' Holds a named system mutex for its lifetime. The constructor blocks until the mutex is owned
    ''' and Dispose releases and closes it, so wrapping work in Using serializes it across threads
    ''' and processes that use the same name.
    ''' </summary>
    Private Class MutexThis : Implements IDisposable
        Private disposedValue As Boolean = False ' To detect redundant calls
        Private m As Threading.Mutex

        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        ' ReleaseMutex throws when the calling thread does not own the mutex, for
                        ' example if Dispose runs on another thread; that error is ignored so the
                        ' handle is still disposed.
                        Try : m.ReleaseMutex() : Catch : End Try
                        m.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub New(ByVal Name As String)
            Try
                ' Colons and backslashes become underscores because Windows reads a backslash in a
                ' mutex name as a namespace separator; C:\Profiles becomes C__Profiles.
                Name = Name.Replace(":", "_").Replace("\", "_")
                m = New Threading.Mutex(False, Name)
                If m IsNot Nothing Then
                    ' WaitOne blocks with no timeout. An AbandonedMutexException means the
                    ' previous owner exited without releasing; the wait still grants ownership, so
                    ' the exception is ignored.
                    m.WaitOne()
                End If
            Catch ex As System.Threading.AbandonedMutexException
            End Try
        End Sub

    End Class

#End Region

End Class
End Namespace
