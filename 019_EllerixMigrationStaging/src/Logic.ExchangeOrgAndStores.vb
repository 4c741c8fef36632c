Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory

Partial Public Class Logic

    ''' <summary>
    ''' Builds an EXOrgInfo for the forest that domainController belongs to. The steps run in order:
    ''' create the domain controller object, derive the Exchange services container from the schema
    ''' DN, read the organization container, match address lists by name, fetch servers, then store
    ''' a legacy DN seed and the credentials. Construction and bind failures are rethrown. A missing
    ''' forest, or any failure after binding, ends the function without a Return, so it yields
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetExchangeOrgInfoFromForest(domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As EXOrgInfo
        Dim exOrgInfo As EXOrgInfo = Nothing
        Dim pDC As EllerixDomainController

        Try
            ' EllerixDomainController takes the user name before the domain, the reverse of this
            ' method's parameter order.
            pDC = New EllerixDomainController(domainController, ldapPort, userName, domain, password, True, False)
        Catch ex As Exception
            ' Construction failures reach the caller, so no forest lookup runs with an unusable
            ' controller object.
            Throw ex
        End Try

        Dim f1 As Forest = Nothing
        ' GetForest receives the same domain and credentials but not ldapPort. When it yields
        ' Nothing the method returns Nothing, even though the controller object was already built.
        f1 = GetForest(domainController, domain, userName, password)
        If Not f1 Is Nothing Then
            Dim exchconfig As String = String.Empty

            ' The schema naming context sits under the configuration partition, so swapping its
            ' first RDN gives the Exchange services container. For example,
            ' CN=Schema,CN=Configuration,DC=example,DC=com becomes CN=Microsoft
            ' Exchange,CN=Services,CN=Configuration,DC=example,DC=com. Replace is case-sensitive,
            ' so a name without exactly CN=Schema, passes through unchanged.
            exchconfig = f1.Schema.Name.Replace("CN=Schema,", "CN=Microsoft Exchange,CN=Services,")

            If exchconfig <> String.Empty Then
                Dim adPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exchconfig

                ' Set domain search
                Dim searchRoot As DirectoryEntry = Nothing
                Try

                    ' Get current user logon guid and retrieve user
                    If domain = String.Empty And userName = String.Empty Then
                        searchRoot = LDAP.Common.GetAdObject(adPath, "", "", "", False, False, Nothing)
                    Else
                        searchRoot = LDAP.Common.GetAdObject(adPath, domain, userName, password, False, False, Nothing)
                    End If

                    ' Reading Guid forces the DirectoryEntry to bind. A bad path or rejected
                    ' credentials therefore throw inside this Try and are rethrown, rather than
                    ' surfacing later during the search.
                    Dim userGuid = searchRoot.Guid.ToString()

                Catch ex As Exception

                    Throw ex
                End Try

                ' Created before the search so that, when no organization container is found, the
                ' address-list, server and credential steps below still fill in the object and
                ' return it.
                exOrgInfo = New EXOrgInfo

                Try

                    ' Two version numbers are used. exVersionCode comes from the domain controller
                    ' via GetExchangeVersion and picks the release. objVer, the organization
                    ' container's objectVersion, only splits the three shared codes below.
                    Dim exVersionCode As Integer = GetExchangeVersion(pDC)
                    Dim objVer As Integer = 0
                    Dim dirSearch As New DirectorySearcher(searchRoot)
                    Dim sr As SearchResult = Nothing

                    dirSearch.PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
                    dirSearch.PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
                    dirSearch.PropertiesToLoad.Add("name")
                    dirSearch.PropertiesToLoad.Add("objectGUID")
                    dirSearch.PropertiesToLoad.Add("whenCreated")
                    dirSearch.PropertiesToLoad.Add("whenChanged")
                    dirSearch.PropertiesToLoad.Add("objectVersion")

                    ' The organization container is a direct child of the Exchange services
                    ' container, so a one-level search reaches it. A non-zero PageSize turns on
                    ' paged results.
                    dirSearch.SearchScope = SearchScope.OneLevel
                    dirSearch.PageSize = 99
                    dirSearch.ReferralChasing = ReferralChasingOption.External

                    dirSearch.Filter = "(objectClass=msExchOrganizationContainer)"

                    ' FindOne takes the first match. When nothing matches, sr stays Nothing and
                    ' the block below is skipped, so the organization fields keep their defaults.
                    sr = dirSearch.FindOne()

                    If Not sr Is Nothing Then

                        ' A result without objectVersion throws here. The catch at the end then
                        ' swallows the exception, and the method returns Nothing.
                        objVer = sr.Properties("objectVersion")(0)

                        exOrgInfo.EllerixDC = pDC
                        exOrgInfo.DistinguishedName = sr.Properties(My.Resources.Strings.DistinguishedName)(0).ToString
                        exOrgInfo.LegacyExchangeDN = sr.Properties(My.Resources.Strings.LegacyExchangeDN)(0).ToString
                        exOrgInfo.Name = sr.Properties("name")(0).ToString
                        exOrgInfo.ExchangeVersionCode = exVersionCode
                        exOrgInfo.WhenChanged = sr.Properties("whenChanged")(0).ToString
                        exOrgInfo.WhenCreated = sr.Properties("whenCreated")(0).ToString
                        exOrgInfo.ExchangeConfigLocation = exchconfig

                        ' Case order matters. The three listed codes are split on objectVersion,
                        ' and only codes that fall outside every range reach the prefix tests. For
                        ' example 14625 maps to Exchange2010, 15312 to Exchange2013, 15317 to
                        ' Exchange2016, and 5000 to Unknown.
                        Select Case exOrgInfo.ExchangeVersionCode
                            Case 4397 To 4405
                                exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2000
                            Case 6870 To 10636
                                exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2003
                            Case 10637 To 14621
                                exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2007
                            Case 14622, 14726, 14732
                                ' For these codes an objectVersion below 12640, such as 11221,
                                ' gives Exchange2007. A value of 12640 or more, such as 13236,
                                ' gives Exchange2010.
                                If objVer < 12640 Then
                                    exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2007
                                Else
                                    exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2010
                                End If
                            Case Is >= 17000
                                exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2019
                            Case Else
                                If exOrgInfo.ExchangeVersionCode.ToString.StartsWith("14") Then
                                    exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2010
                                ElseIf exOrgInfo.ExchangeVersionCode.ToString.StartsWith("15") Then
                                    If exOrgInfo.ExchangeVersionCode < 15317 Then
                                        exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2013
                                    Else
                                        exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2016
                                    End If
                                Else
                                    exOrgInfo.ExchangeVersion = iBase.Exchange.Unknown
                                End If
                        End Select

                        Dim guid As Byte()
                        ' objectGUID arrives as a byte array. The Guid(Byte()) constructor reads
                        ' the first three fields little-endian, the same layout the directory
                        ' stores. A value of any other length leaves OrgGUID unset.
                        guid = sr.Properties("objectGUID")(0)
                        If guid.Length = 16 Then
                            exOrgInfo.OrgGUID = New System.Guid(guid).ToString
                        End If

                        ' Runs while searchRoot is still open and receives the partly filled
                        ' exOrgInfo. The stored value is the enum member's name, and Enum.GetName
                        ' yields Nothing for a value that has no named member.
                        Dim exFuncLevel As iBase.ExchangeOperatingMode = GetExchangeOperatingModeFromForest(exOrgInfo, domainController, ldapPort, domain, userName, password)
                        If Not IsNothing(exFuncLevel) Then
                            exOrgInfo.ExchangeFunctionalMode = System.Enum.GetName(GetType(iBase.ExchangeOperatingMode), exFuncLevel)
                        End If

                        searchRoot.Close()
                    End If

                    ' A second search from the same Exchange services container, this time over
                    ' the whole subtree, collects address book containers. It runs whether or not
                    ' the organization container was found.
                    dirSearch = New DirectorySearcher(searchRoot)
                    Dim sResults As SearchResultCollection = Nothing
                    dirSearch.PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
                    dirSearch.PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
                    dirSearch.PropertiesToLoad.Add("name")
                    dirSearch.PropertiesToLoad.Add("objectGUID")
                    dirSearch.PropertiesToLoad.Add("whenCreated")
                    dirSearch.PropertiesToLoad.Add("whenChanged")

                    dirSearch.SearchScope = SearchScope.Subtree
                    dirSearch.PageSize = 99
                    dirSearch.ReferralChasing = ReferralChasingOption.External

                    dirSearch.Filter = "(objectClass=AddressBookContainer)"

                    sResults = dirSearch.FindAll()

                    If Not sResults Is Nothing Then

                        For Each sr In sResults
                            ' Names are lower-cased and compared against fixed display names.
                            ' Containers with any other name are skipped. When two results share a
                            ' name, the later one overwrites the earlier.
                            Select Case LDAP.Common.GetSRStringProp(sr, "name", vbCr, False).ToLower
                                Case "all users"
                                    exOrgInfo.AllUsersAddressList = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "all contacts"
                                    exOrgInfo.AllContactsAddressList = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "all groups"
                                    exOrgInfo.AllGroupsAddressList = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "default global address list"
                                    exOrgInfo.DefaultGlobalAddressList = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "public folders"
                                    exOrgInfo.PublicFoldersAddressList = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)

                                Case "all groups(vlv)"
                                    exOrgInfo.allgroups_vlv = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "all contacts(vlv)"
                                    exOrgInfo.allcontacts_vlv = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "all mailboxes(vlv)"
                                    exOrgInfo.allmailboxes_vlv = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "all recipients(vlv)"
                                    exOrgInfo.allrecipients_vlv = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                                Case "mailboxes(vlv)"
                                    exOrgInfo.mailboxes_vlv = LDAP.Common.GetSRStringProp(sr, My.Resources.Strings.DistinguishedName, vbCr, False)
                            End Select


                        Next
                        sResults.Dispose()
                    End If
                    dirSearch.Dispose()

                    ' The server lookup reconnects using the connection parameters, not
                    ' searchRoot, and receives the partly filled exOrgInfo.
                    exOrgInfo.ExchangeServers = GetExchangeServers(exOrgInfo, domainController, ldapPort, domain, userName, password)

                    If Not exOrgInfo.ExchangeServers Is Nothing Then
                        If exOrgInfo.ExchangeServers.Count <> 0 Then
                            ' The first server's legacy DN becomes the recipients seed by swapping
                            ' its server suffix. For example,
                            ' /o=Org/ou=AG/cn=Configuration/cn=Servers/cn=EX01 with server name
                            ' EX01 becomes /o=Org/ou=AG/cn=Recipients/cn=. The match is
                            ' case-sensitive: a DN with different casing is kept whole, and the
                            ' fallback below then does not apply.
                            exOrgInfo.NewObjectLegDNSeed = exOrgInfo.ExchangeServers(0).LegacyExchangeDN.Replace("/cn=Configuration/cn=Servers/cn=" & exOrgInfo.ExchangeServers(0).ServerName, "/cn=Recipients/cn=")
                        End If
                    End If

                    ' In Visual Basic a Nothing string compares equal to String.Empty here. The
                    ' fallback therefore runs both when the seed was never set and when no server
                    ' was found.
                    If exOrgInfo.NewObjectLegDNSeed = String.Empty Then
                        ' Every version before Exchange2010, Unknown included, falls back to
                        ' "First Administrative Group".
                        If Not (exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2010 OrElse exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2013 OrElse exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2016 OrElse exOrgInfo.ExchangeVersion = iBase.Exchange.Exchange2019) Then
                            ' With an organization legacy DN of /o=Org this gives /o=Org/ou=First
                            ' Administrative Group/cn=Recipients/cn=.
                            exOrgInfo.NewObjectLegDNSeed = String.Format("{0}/ou=First Administrative Group/cn=Recipients/cn=", exOrgInfo.LegacyExchangeDN)
                        Else
                            exOrgInfo.NewObjectLegDNSeed = String.Format("{0}/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=", exOrgInfo.LegacyExchangeDN)
                        End If
                    End If

                    ' The connection parameters, password included, are kept on the result so that
                    ' its holder can reconnect with the same server, port and account.
                    exOrgInfo.Creds = New NetCredential
                    exOrgInfo.Creds.Domain = domain
                    exOrgInfo.Creds.LdapPort = ldapPort
                    exOrgInfo.Creds.Password = password
                    exOrgInfo.Creds.ServerName = domainController
                    exOrgInfo.Creds.Username = userName

                    ' The only Return in the method; every other path falls off the end and yields
                    ' Nothing.
                    Return exOrgInfo

                Catch ex As Exception


                End Try
            End If
        End If

    End Function

    ''' <summary>
    ''' Maps a filter type to an LDAP filter string. None and Custom give Nothing, while any type
    ''' without its own case gives String.Empty, so the two outcomes differ.
    ''' </summary>
    Public Shared Function GetSearchString(StringType As Ellerix.Migration.Staging.iBase.FilterSearchType) As String
        Select Case StringType
            Case iBase.FilterSearchType.None, iBase.FilterSearchType.Custom
                Return Nothing

            Case iBase.FilterSearchType.MailboxEnabledUser
                ' Mailbox-enabled users need both an alias and a home mailbox database. The
                ' negated cn terms drop objects whose names start with SystemMailbox{,
                ' DiscoverySearchMailbox or FederatedEmail., with * acting as a wildcard.
                Return "(&(objectCategory=person)(objectClass=user)(mailnickname=*)(homeMdb=*)(!cn=SystemMailbox{*)(!cn=DiscoverySearchMailbox*)(!cn=FederatedEmail.*))"

            Case iBase.FilterSearchType.MailEnabledContact
                ' Contacts count as mail-enabled only when they have both an alias and a
                ' targetAddress.
                Return "(&(objectCategory=person)(objectClass=contact)(mailnickname=*)(targetAddress=*))"

            Case iBase.FilterSearchType.MailEnabledGroup
                Return "(&(objectCategory=group)(mailnickname=*))"

            Case iBase.FilterSearchType.MailEnabledPublicFolder
                Return "(&(objectCategory=publicFolder)(mailnickname=*))"

            Case iBase.FilterSearchType.MailEnabledUser
                ' Same as the mailbox-enabled filter, except it requires targetAddress instead of
                ' homeMdb.
                Return "(&(objectCategory=person)(objectClass=user)(mailnickname=*)(targetAddress=*)(!cn=SystemMailbox{*)(!cn=DiscoverySearchMailbox*)(!cn=FederatedEmail.*))"

            Case Else
                Return String.Empty
        End Select
    End Function


    ''' <summary>
    ''' Returns the mailbox databases (msExchPrivateMDB objects) of one storage group as an untyped
    ''' ArrayList of EXStore. Without IsExchange2010 it searches beneath StorageGroupDN. With it, it
    ''' searches two levels up and keeps only databases whose msExchOwningServer equals
    ''' StorageGroupDN. Unlike GetExchangeStores, it loads no quota attributes.
    ''' </summary>
    Public Shared Function GetExchangeStoresFromBrowser(exStorageGroup As EXStorageGroup, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "", Optional IsExchange2010 As Boolean = False) As ArrayList
        ' Set adsi host 

        Dim exStore As ArrayList = Nothing

        Dim adPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exStorageGroup.StorageGroupDN

        ' Set domain search
        Dim searchRoot As DirectoryEntry = Nothing

        Try

            ' Get current user logon guid and retrieve user
            If domain = String.Empty And userName = String.Empty Then
                searchRoot = LDAP.Common.GetAdObject(adPath, "", "", "", False, False, Nothing)
            Else
                searchRoot = LDAP.Common.GetAdObject(adPath, domain, userName, password, False, False, Nothing)
            End If

            Dim userGuid = searchRoot.Guid.ToString()

        Catch ex As Exception

            ' A failed bind ends the function with Nothing, not an empty list.
            Exit Function
        End Try

        Try

            Dim dirSearch As DirectorySearcher = Nothing

            If Not IsExchange2010 Then
                dirSearch = New DirectorySearcher(searchRoot)
            Else
                ' Climbs from StorageGroupDN to its grandparent, disposing each entry once it is
                ' no longer needed. For CN=EX01,CN=Servers,CN=AG,... the search root becomes
                ' CN=AG,..., and the subtree search then covers that whole container.
                Dim p As DirectoryEntry = searchRoot.Parent
                searchRoot.Dispose()
                searchRoot = p.Parent
                p.Dispose()

                dirSearch = New DirectorySearcher(searchRoot)
            End If

            Dim sResults As SearchResultCollection = Nothing
            With dirSearch
                .PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
                .PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
                .PropertiesToLoad.Add("name")
                If IsExchange2010 Then
                    ' msExchOwningServer is loaded only in this mode because only the owner test
                    ' below reads it.
                    .PropertiesToLoad.Add("msExchOwningServer")
                End If
                .PropertiesToLoad.Add("msExchEDBOffline")
                .PropertiesToLoad.Add("whenCreated")

                .SearchScope = SearchScope.Subtree
                .PageSize = 99
                .ReferralChasing = ReferralChasingOption.External

                .Filter = "(objectClass=msExchPrivateMDB)"

                sResults = dirSearch.FindAll()
            End With

            If Not sResults Is Nothing Then
                ' The list is created only once a result collection exists. If an exception is
                ' thrown during the loop, the catch below swallows it and the partly filled list
                ' is returned.
                exStore = New ArrayList

                For Each sRes As System.DirectoryServices.SearchResult In sResults
                    ' In 2010 mode a database is kept only when its owning server DN equals
                    ' StorageGroupDN. In the other mode every result under the storage group is
                    ' kept.
                    If ((IsExchange2010) AndAlso (sRes.Properties("msExchOwningServer")(0).ToString = exStorageGroup.StorageGroupDN)) OrElse (Not IsExchange2010) Then
                        Dim exStoreEntry As New EXStore
                        exStoreEntry.DistinguishedName = sRes.Properties(My.Resources.Strings.DistinguishedName)(0).ToString
                        exStoreEntry.LegacyExchangeDN = sRes.Properties(My.Resources.Strings.LegacyExchangeDN)(0).ToString
                        exStoreEntry.Name = sRes.Properties("name")(0).ToString
                        ' A database without msExchEDBOffline is online.
                        exStoreEntry.DatabaseOffline = LDAP.Common.GetSRBooleanProp(sRes, "msExchEDBOffline", False)
                        ' Installed holds the creation time as text, formatted by the current
                        ' culture.
                        exStoreEntry.Installed = sRes.Properties("whenCreated")(0).ToString

                        exStore.Add(exStoreEntry)
                    End If

                Next
                sResults.Dispose()

                searchRoot.Close()

            End If

            dirSearch = Nothing

        Catch ex As Exception

        End Try


        Return exStore

    End Function

    ''' <summary>
    ''' Typed counterpart of GetExchangeStoresFromBrowser that also reads the three mailbox quota
    ''' limits; GetExchangeStorageGroupsFromServer calls it for each group. IsExchange2010OrHigher
    ''' switches between searching beneath the given DN and searching two levels up filtered by
    ''' owning server. Returns Nothing when the bind fails or no result collection comes back.
    ''' </summary>
    Public Shared Function GetExchangeStores(exStorageGroup As EXStorageGroup, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "", Optional IsExchange2010OrHigher As Boolean = False) As List(Of EXStore)
        Dim exStore As List(Of EXStore) = Nothing
        ' Set adsi host 
        Dim adPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exStorageGroup.StorageGroupDN

        ' Set domain search
        Dim searchRoot As DirectoryEntry = Nothing

        Try

            ' Get current user logon guid and retrieve user
            If domain = String.Empty And userName = String.Empty Then
                searchRoot = LDAP.Common.GetAdObject(adPath, "", "", "", False, False, Nothing)
            Else
                searchRoot = LDAP.Common.GetAdObject(adPath, domain, userName, password, False, False, Nothing)
            End If

            Dim userGuid = searchRoot.Guid.ToString()

        Catch ex As Exception

            Exit Function
        End Try

        Try
            Dim dirSearch As DirectorySearcher = Nothing

            If Not IsExchange2010OrHigher Then
                ' The searcher helper receives the filter and an empty property list; the
                ' properties to load are added just below.
                dirSearch = LDAP.Common.CreateDirectorySearcher(True, searchRoot, SearchScope.Subtree, "(objectClass=msExchPrivateMDB)", New String() {})
            Else
                ' Same two-level climb as in GetExchangeStoresFromBrowser, so a server DN leads to
                ' its administrative group.
                Dim p As DirectoryEntry = searchRoot.Parent
                searchRoot.Dispose()
                searchRoot = p.Parent
                p.Dispose()
                dirSearch = LDAP.Common.CreateDirectorySearcher(True, searchRoot, SearchScope.Subtree, "(objectClass=msExchPrivateMDB)", New String() {})
            End If

            With dirSearch
                .PropertiesToLoad.Add("distinguishedName")
                .PropertiesToLoad.Add("legacyExchangeDN")
                .PropertiesToLoad.Add("name")
                ' if exchange 2010 server then we are dealing with msExchOwningServer property 
                If IsExchange2010OrHigher = True Then
                    .PropertiesToLoad.Add("msExchOwningServer")
                End If
                .PropertiesToLoad.Add("msExchEDBOffline")
                .PropertiesToLoad.Add("mDBOverHardQuotaLimit")
                .PropertiesToLoad.Add("mDBOverQuotaLimit")
                .PropertiesToLoad.Add("mDBStorageQuota")
                .PropertiesToLoad.Add("whenCreated")

                .Filter = "(objectClass=msExchPrivateMDB)"

                ' Using disposes the result collection even when the loop throws. The catch below
                ' then lets the method return whatever the list already holds.
                Using dirSearchResults As SearchResultCollection = .FindAll()
                    If Not dirSearchResults Is Nothing Then
                        exStore = New List(Of EXStore)

                        For Each dirSearchResult As System.DirectoryServices.SearchResult In dirSearchResults
                            If ((IsExchange2010OrHigher) AndAlso (dirSearchResult.Properties("msExchOwningServer")(0).ToString = exStorageGroup.StorageGroupDN)) OrElse (Not IsExchange2010OrHigher) Then
                                Dim exStoreEntry As New EXStore
                                exStoreEntry.DistinguishedName = dirSearchResult.Properties("distinguishedName")(0).ToString
                                exStoreEntry.LegacyExchangeDN = dirSearchResult.Properties("legacyExchangeDN")(0).ToString
                                exStoreEntry.Name = dirSearchResult.Properties("name")(0).ToString
                                exStoreEntry.DatabaseOffline = LDAP.Common.GetSRBooleanProp(dirSearchResult, "msExchEDBOffline", False)
                                exStoreEntry.Installed = dirSearchResult.Properties("whenCreated")(0).ToString
                                ' mDBStorageQuota goes to the warning limit, mDBOverQuotaLimit to
                                ' the prohibit-send limit, and mDBOverHardQuotaLimit to the
                                ' prohibit send and receive limit. Values are stored as read, with
                                ' no unit conversion.
                                exStoreEntry.IssueWarningLimitKB = LDAP.Common.GetSRInt32Prop(dirSearchResult, "mDBStorageQuota", False)
                                exStoreEntry.ProhibitSendAndReceiveLimitKB = LDAP.Common.GetSRInt32Prop(dirSearchResult, "mDBOverHardQuotaLimit", False)
                                exStoreEntry.ProhibitSendLimitKB = LDAP.Common.GetSRInt32Prop(dirSearchResult, "mDBOverQuotaLimit", False)

                                exStore.Add(exStoreEntry)
                            End If
                        Next

                        searchRoot.Close()
                    End If
                End Using

            End With

            dirSearch = Nothing

        Catch ex As Exception

        End Try


        Return exStore

    End Function

    ''' <summary>
    ''' Lists the storage groups of one Exchange server, each with its databases attached. Servers
    ''' flagged 2010, 2013 or 2016 have no storage groups, so a single synthetic group standing for
    ''' the server's administrative group is returned. Other servers are searched for
    ''' msExchStorageGroup objects beneath the server entry.
    ''' </summary>
    Public Shared Function GetExchangeStorageGroupsFromServer(exServerInfo As EXServerInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As List(Of EXStorageGroup)
        Dim exStorageGroup As List(Of EXStorageGroup) = Nothing

        If exServerInfo.ServerIs2010 OrElse exServerInfo.ServerIs2013 OrElse exServerInfo.ServerIs2016 Then

            exStorageGroup = New List(Of EXStorageGroup)

            Dim objExStorageGroup As New EXStorageGroup

            ' Removing CN=<server>,CN=Servers, leaves the administrative group DN. For example,
            ' CN=EX01,CN=Servers,CN=AG,CN=Administrative Groups,... becomes
            ' CN=AG,CN=Administrative Groups,.... Is2010 is also set for 2013 and 2016 servers.
            objExStorageGroup.StorageGroupDN = exServerInfo.DistinguishedName.Replace(String.Format("CN={0},CN=Servers,", exServerInfo.ServerName), String.Empty)
            objExStorageGroup.StorageGroupCircularLoggingEnabled = False
            objExStorageGroup.StorageGroupName = "Exchange Administrative Group (FYDIBOHF23SPDLT)"
            objExStorageGroup.Is2010 = True
            objExStorageGroup.ExServerName = exServerInfo.ServerName
            objExStorageGroup.ExServerDN = exServerInfo.DistinguishedName
            objExStorageGroup.ExServerLegacyExchangeDN = exServerInfo.LegacyExchangeDN
            objExStorageGroup.StorageGroupInstalled = String.Empty


            ' A separate query object carries the server DN. GetExchangeStores in 2010 mode climbs
            ' two levels from that DN and keeps databases whose owning server equals it. Passing
            ' the group's administrative-group DN instead would climb too far and match no owner.
            Dim ownerQuery As New EXStorageGroup
            ownerQuery.StorageGroupDN = exServerInfo.DistinguishedName
            objExStorageGroup.MailStores = GetExchangeStores(ownerQuery, domainController, ldapPort, domain, userName, password, True)

            exStorageGroup.Add(objExStorageGroup)

        Else
            ' Set adsi host 
            Dim searchRoot As DirectoryEntry = Nothing
            Dim adPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exServerInfo.DistinguishedName

            ' Set domain search
            Try

                ' Get current user logon guid and retrieve user
                If domain = String.Empty And userName = String.Empty Then
                    searchRoot = LDAP.Common.GetAdObject(adPath, "", "", "", False, False, Nothing)
                Else
                    searchRoot = LDAP.Common.GetAdObject(adPath, domain, userName, password, False, False, Nothing)
                End If

                Dim userGuid = searchRoot.Guid.ToString()

            Catch ex As Exception

                ' A failed bind ends the function with Nothing.
                Exit Function
            End Try

            Try
                Dim dirSearch As New DirectorySearcher(searchRoot)

                Dim sResults As SearchResultCollection = Nothing
                With dirSearch
                    .PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
                    .PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
                    .PropertiesToLoad.Add("name")
                    .PropertiesToLoad.Add("msExchESEParamCircularLog")
                    .PropertiesToLoad.Add("whenCreated")

                    .PropertiesToLoad.Add("msExchOwningServer")

                    .SearchScope = SearchScope.Subtree
                    .PageSize = 99
                    .ReferralChasing = ReferralChasingOption.External

                    .Filter = "(objectClass=msExchStorageGroup)"

                    sResults = dirSearch.FindAll()

                End With

                If Not sResults Is Nothing Then
                    exStorageGroup = New List(Of EXStorageGroup)

                    For Each sRes As System.DirectoryServices.SearchResult In sResults
                        Dim exStorageGroupEntry As New EXStorageGroup

                        exStorageGroupEntry.StorageGroupDN = sRes.Properties(My.Resources.Strings.DistinguishedName)(0).ToString
                        ' CBool turns the attribute into a flag: 0 gives False and any other
                        ' number gives True. A group without the attribute throws here; the catch
                        ' ends the loop and the groups added so far are returned.
                        exStorageGroupEntry.StorageGroupCircularLoggingEnabled = CBool(sRes.Properties("msExchESEParamCircularLog")(0))
                        exStorageGroupEntry.StorageGroupName = sRes.Properties("name")(0).ToString
                        exStorageGroupEntry.StorageGroupInstalled = sRes.Properties("whenCreated")(0).ToString
                        exStorageGroupEntry.Is2010 = False
                        exStorageGroupEntry.ExServerName = exServerInfo.ServerName
                        exStorageGroupEntry.ExServerDN = exServerInfo.DistinguishedName
                        exStorageGroupEntry.ExServerLegacyExchangeDN = exServerInfo.LegacyExchangeDN

                        ' Each group's databases are searched beneath the group's own DN, which
                        ' costs one bind per group.
                        exStorageGroupEntry.MailStores = GetExchangeStores(exStorageGroupEntry, domainController, ldapPort, domain, userName, password, False)

                        exStorageGroup.Add(exStorageGroupEntry)
                    Next
                    sResults.Dispose()

                    searchRoot.Close()

                End If

            Catch ex As Exception

            End Try
        End If


        ' Nothing when the search threw before the list was created or no collection came back.
        Return exStorageGroup

    End Function


End Class
