#Region "Imports"

Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

#End Region

#Region "LDAP and Utilities Class"
''' <summary>
''' Contains methods only for accessing GC's.
''' </summary>
''' <remarks></remarks>
Public Class LDAP

    Public Shared ReadOnly Const_MsExchangePoliciesExcludedGUID As String = "{26491CFC-9E50-4857-861B-0CB8DF22B5D7}"

#Region "GC Methods"

    ''' <summary>
    ''' Opened once when the LDAP type is first used and kept open for the life of the process;
    ''' the key is created if it does not exist.
    ''' </summary>
    Private Shared rkLdap As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control\GlobalCatalogOverrides", RegistryKeyPermissionCheck.ReadWriteSubTree)


    ''' <summary>
    ''' Gets all the GCs in a domain based on the directory entry provided.
    ''' </summary>
    ''' <param name="SortSameSiteAtTopOfList">Specify whether to place a GC in the same site at the top of the list.</param>
    ''' <param name="Entry">DirectoryEntry to get a list of all GCs from</param>
    ''' <returns>All GCs in a domain based on the directory entry provided</returns>
    ''' <remarks>
    ''' Preferred GCs and the OnlyUsePreferredGCs flag are read per domain from the registry key
    ''' "HKEY_CURRENT_USER\Software\Ellerix\LDAP\Control\GlobalCatalogOverrides".
    ''' </remarks>
    Public Shared Function GetGCsInDomain(ByVal SortSameSiteAtTopOfList As Boolean, ByVal Entry As DirectoryEntry) As DirectoryEntry()
        ' Domain GCs come back preferred first, then same-site ones when asked, then the rest.
        ' The registry key for the domain is created on the first call, and every GC found is
        ' recorded there as a value.
        Dim allDCs As New List(Of DirectoryEntry)
        ' Keys are prefixed so that ordinal case-insensitive order puts every "preferred..."
        ' entry first, then "samesite:", then "unordered:", with the host name breaking ties.
        ' For example, "preferred1:gc2.contoso.com" sorts before "preferred2:gc1.contoso.com",
        ' which sorts before "samesite:gc3.contoso.com" and then "unordered:gc4.contoso.com".
        ' Adding the same key twice raises ArgumentException.
        Dim SortList As New SortedDictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)

        Dim SiteName As String = ""
        Dim DName As String = ""

        Dim rkDomain As Microsoft.Win32.RegistryKey
        Dim onlyPreferrred As Boolean = False


        Using rDSE As DirectoryEntry = LDAP.Common.CloneDirEntry(Entry, "/RootDSE")
            Dim ServerName = LDAP.Common.GetStringProp(rDSE, "dsServiceName")

            DName = LDAP.Common.GetStringProp(rDSE, "defaultNamingContext")
            rkDomain = rkLdap.CreateSubKey(DName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            ' Seeds the flag at 0, so the per-domain key always shows the switch.
            If rkDomain.GetValue("OnlyUsePreferredGCs") Is Nothing Then
                rkDomain.SetValue("OnlyUsePreferredGCs", 0)
            End If

            Dim CountPreferredGCs As Integer = 0
            ' Counts values whose data begins with "preferred"; this count alone decides
            ' whether OnlyUsePreferredGCs takes effect.
            For Each v In rkDomain.GetValueNames
                If rkDomain.GetValue(v, "").ToString.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then CountPreferredGCs += 1
            Next

            ' When no host is preferred the flag is ignored, so setting the flag alone never
            ' leaves the list empty.
            If CountPreferredGCs > 0 Then
                ' The stored value converts implicitly to Boolean, and any non-zero number
                ' means only preferred GCs are returned.
                onlyPreferrred = rkDomain.GetValue("OnlyUsePreferredGCs", 0)
            End If

            If SortSameSiteAtTopOfList Then
                ' dsServiceName looks like "CN=NTDS
                ' Settings,CN=DC1,CN=Servers,CN=Site1,CN=Sites,CN=Configuration,DC=contoso,DC=com".
                ' Splitting on ",cn=" with text comparison gives "CN=NTDS Settings", "DC1",
                ' "Servers", "Site1", "Sites" and "Configuration,DC=contoso,DC=com".
                Dim queue As New Queue(Of String)(Split(ServerName, ",cn=", -1, CompareMethod.Text))

                Dim CurrentSiteName As String = ""
                ' Dequeues up to the "Sites" element and keeps the last one taken, "Site1", as
                ' the site name. The DN must contain a Sites RDN; otherwise the queue empties
                ' and Peek throws InvalidOperationException.
                While Not queue.Peek.Equals("sites", StringComparison.OrdinalIgnoreCase)
                    CurrentSiteName = queue.Dequeue
                End While

                ' Rebuilds the site suffix, for example
                ' "cn=Site1,cn=Sites,cn=Configuration,DC=contoso,DC=com". Search result paths
                ' of GCs in that site end with this suffix, which the same-site test below
                ' checks case-insensitively.
                SiteName = "cn=" & CurrentSiteName & ",cn=" & String.Join(",cn=", queue.ToArray)
            End If
        End Using


        ' The search covers the configuration partition, so GCs of every domain come back and
        ' are filtered below.
        Dim configDE As DirectoryEntry = LDAP.Common.GetConfigContainer(Entry)
        ' Bit 1 of options on an nTDSDSA object marks a global catalog. The OID is the LDAP
        ' bitwise-AND matching rule, so other option bits do not affect the match.
        Using gcDS As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, configDE, SearchScope.Subtree, "(&(objectCategory=nTDSDSA)(options:1.2.840.113556.1.4.803:=1))")
            Using src As SearchResultCollection = gcDS.FindAll
                For Each sr As SearchResult In src
                    Using de As DirectoryEntry = sr.GetDirectoryEntry
                        ' The nTDSDSA object sits under the server object, which holds
                        ' serverReference and dnsHostName.
                        Using dePrnt As DirectoryEntry = de.Parent
                            Dim SR1 = LDAP.Common.GetStringProp(dePrnt, "serverReference")

                            ' Keeps only servers whose serverReference has this domain's
                            ' naming context starting at its first "dc=" component. For
                            ' "CN=DC1,OU=Domain Controllers,DC=contoso,DC=com" with DName
                            ' "DC=contoso,DC=com", both indexes are equal. A server under
                            ' "DC=child,DC=contoso,DC=com" is skipped because DName starts
                            ' after its first "dc=".
                            If SR1.IndexOf(DName, StringComparison.OrdinalIgnoreCase) <> SR1.IndexOf("dc=", StringComparison.OrdinalIgnoreCase) Then Continue For

                            Dim hostName = LDAP.Common.GetStringProp(dePrnt, "dnsHostName")

                            ' Host names are the value names under the domain key. Data
                            ' beginning with "preferred" marks a host as preferred; blank or
                            ' any other data leaves it a regular GC.
                            Dim rval As String = rkDomain.GetValue(hostName)
                            If rval IsNot Nothing AndAlso rval.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                If rval.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                    ' The registry data forms the sort prefix, so hosts marked
                                    ' "preferred1" and "preferred2" are tried in that order.
                                    ' Each entry is a new clone carrying the caller's
                                    ' credentials, and the caller owns and disposes every
                                    ' returned entry.
                                    SortList.Add(rval & ":" & hostName, LDAP.Common.CloneDirEntry(Entry, "GC://" & hostName))
                                End If
                                ' Preferred hosts are added whatever OnlyUsePreferredGCs says,
                                ' and they skip the site test.
                                Continue For
                            End If

                            ' set the value in the registry now as blank
                            If rval Is Nothing Then rkDomain.SetValue(hostName, "", RegistryValueKind.String)
                            ' Only missing values are written above, so data an operator has
                            ' set is kept. With the flag in force, regular GCs are dropped
                            ' after being recorded.
                            If onlyPreferrred Then Continue For

                            ' regular GC found and prefered not in force, add to sort list for later.
                            If SortSameSiteAtTopOfList AndAlso sr.Path.EndsWith(SiteName, StringComparison.OrdinalIgnoreCase) Then
                                SortList.Add("samesite:" & hostName, LDAP.Common.CloneDirEntry(Entry, "GC://" & hostName))
                            Else
                                SortList.Add("unordered:" & hostName, LDAP.Common.CloneDirEntry(Entry, "GC://" & hostName))
                            End If
                        End Using
                    End Using
                Next
            End Using
        End Using
        configDE.Dispose()
        rkDomain.Close()

        ' With no GCs found, SortList.Count - 1 is -1 and this declares an empty array, so
        ' callers get a zero-length array, never Nothing.
        Dim iarray(SortList.Count - 1) As DirectoryEntry
        SortList.Values.CopyTo(iarray, 0)

        Return iarray
    End Function

    ''' <summary>
    ''' Returns all the GCs the current domain including checking for a registry flag: "HKEY_CURRENT_USER\Software\Ellerix\LDAP\Control\GlobalCatalogOverrides"
    ''' </summary>
    ''' <param name="DomainControlerName">Domain controller to bind too, You must supply a domain controller, a Domain name can be used in replacement. E.g. 1) "DC01.Contoso.com" 2) "contoso.com"</param>
    ''' <param name="cred">Network Credentials, including User, Password and Domain</param>
    ''' <param name="port">Port to attempt a connection on: Default = 389 (Optional).</param>
    ''' <param name="authtype">Authentication options used when establishing a DirectoryEntry class: Default = Secure + ServerBind (integrated) (optional)</param>
    ''' <returns>Returns all the GCs the current domain.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGCsInDomain(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByVal SortSameSiteAtTopOfList As Boolean = True) As DirectoryEntry()
        Dim allDCs As New List(Of DirectoryEntry)

        Dim userdn As String = ""

        If cred.UserName.IndexOfAny("@\".ToCharArray()) > 0 Then
            userdn = cred.UserName
        Else
            If cred.Domain.IndexOf("\") > 0 Then
                userdn = cred.Domain
            Else
                userdn = cred.Domain & "\" & cred.UserName
            End If
        End If

        Dim de As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", userdn, cred.Password, authtype)
        Dim config As String = LDAP.Common.GetStringProp(de, "ConfigurationNamingContext")
        de.Close()

        Try
            de = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & config, userdn, cred.Password, authtype)

            ' The returned entries are clones, so closing de in Finally does not affect them.
            Return GetGCsInDomain(SortSameSiteAtTopOfList, de)
        Finally
            de.Close()
        End Try
    End Function

    ''' <summary>
    ''' Gets the first available Global catalog for this domain.
    ''' </summary>
    ''' <param name="Entry">DirectoryEntry to based the credentials and path on</param>
    ''' <param name="SortSameSiteGCsToTop">If true, this check the same site GCs first.</param>
    ''' <param name="FailedGCs">Byref Optional string value, returns a list of all failed GC bind attempts</param>
    ''' <returns>A DirectoryEntry class used to contect to the first available Global catalog for this domain</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFirstGCInDomain(ByVal Entry As DirectoryEntry, ByVal SortSameSiteGCsToTop As Boolean, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        ' Candidates are tried in the order GetGCsInDomain returns them, so a preferred GC is
        ' tried before any same-site or other GC.
        Dim errBuilder As New System.Text.StringBuilder()

        Try
            Dim gcs = GetGCsInDomain(SortSameSiteGCsToTop, Entry)
            ' With no GCs, this message becomes FailedGCs and Nothing is returned.
            If gcs.Length = 0 Then
                errBuilder.AppendLine("No GC's located in the domain. Please make sure at least one GC is enabled via Sites and Services and try again.")
                Return Nothing
            End If

            For Each de In gcs

                Try
                    ' RefreshCache forces a real bind, because a DirectoryEntry does not
                    ' contact the server until it is first used.
                    de.RefreshCache()
                    Return de
                Catch ex As Exception
                    ' Failure text is collected only when the caller passes a non-Nothing
                    ' FailedGCs, such as an empty string.
                    If FailedGCs IsNot Nothing Then errBuilder.AppendLine("Failed to connect to the GC: " & de.Path & ex.Message)
                End Try

                Try
                    ' Entries that failed are closed, while the returned one stays open for
                    ' the caller.
                    de.Close()
                Catch ex As Exception
                End Try
            Next
        Finally
            ' Runs on every path, so FailedGCs is always overwritten, with an empty string
            ' when nothing was recorded.
            FailedGCs = errBuilder.ToString
        End Try


        Return Nothing
    End Function

    ''' <summary>
    ''' Overloaded method used when All the method parameters are known, But an active directory domain entry is not available.
    ''' </summary>
    ''' <param name="DomainControlerName">Domain controller to bind too, You must supply a domain controller, a Domain name can be used in replacement. E.g. 1) "DC01.Contoso.com" 2) "contoso.com"</param>
    ''' <param name="cred">Network Credentials, including User, Password and Domain</param>
    ''' <param name="SortSameSiteGCsToTop">If true, this check the same site GCs first.</param>
    ''' <param name="port">Port to attempt a connection on: Default = 389 (Optional).</param>
    ''' <param name="authtype">Authentication options used when establishing a DirectoryEntry class: Default = Secure + ServerBind (integrated) (optional)</param>
    ''' <param name="FailedGCs">Byref Optional string value, returns a list of all failed GC bind attempts</param>
    ''' <returns>A DirectoryEntry class used to contect to the first available Global catalog for this domain</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFirstGCInDomain(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, ByVal SortSameSiteGCsToTop As Boolean, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim userdn As String = ""

        ' Same user form as in GetGCsInDomain.
        If cred.UserName.IndexOfAny("@\".ToCharArray()) > 0 Then
            userdn = cred.UserName
        Else
            If cred.Domain.IndexOf("\") > 0 Then
                userdn = cred.Domain
            Else
                userdn = cred.Domain & "\" & cred.UserName
            End If
        End If

        Dim rootDE As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", userdn, cred.Password, authtype)
        Dim config As String = LDAP.Common.GetStringProp(rootDE, "ConfigurationNamingContext")
        rootDE.Dispose()

        Try
            rootDE = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & config, userdn, cred.Password, authtype)

            ' FailedGCs is passed through ByRef, so the caller sees the failures of the
            ' entry-based overload.
            Return GetFirstGCInDomain(rootDE, SortSameSiteGCsToTop, FailedGCs)
        Finally
            ' Disposes only the configuration entry; the returned GC entry is a separate
            ' clone.
            rootDE.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' This method will find all the GC's within a forest based on the provided Credentials and a Server.
    ''' </summary>
    ''' <param name="Entry">DirectoryEntry to based the credentials and path on</param>
    ''' <returns>A list of DirectoryEntry classes for all the GC's found in this forest</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllGCs(ByVal Entry As DirectoryEntry) As DirectoryEntry()
        ' Not filtered by domain; every GC in the forest is returned.
        Dim gcs As New List(Of DirectoryEntry)

        Dim ConfigDE As DirectoryEntry = LDAP.Common.GetConfigContainer(Entry)

        ' Uses a plain searcher rather than CreateDirectorySearcher, so paging, time limits
        ' and referral chasing keep their defaults.
        Using ds As New DirectorySearcher(ConfigDE, "(&(objectCategory=nTDSDSA)(options:1.2.840.113556.1.4.803:=1))")
            ds.SearchScope = SearchScope.Subtree

            Using src As SearchResultCollection = ds.FindAll
                For Each sr As SearchResult In src
                    Using de As DirectoryEntry = sr.GetDirectoryEntry
                        Using dePrnt As DirectoryEntry = de.Parent
                            ' Insert(0) leaves the entries in reverse of the search order.
                            gcs.Insert(0, LDAP.Common.CloneDirEntry(Entry, "GC://" & LDAP.Common.GetStringProp(dePrnt, "dnsHostName")))
                        End Using
                    End Using
                Next
            End Using
        End Using
        ConfigDE.Dispose()
        Return gcs.ToArray
    End Function


    ''' <summary>
    ''' This Method will find all the GCs in the current forest.
    ''' </summary>
    ''' <param name="DomainControlerName">Domain controller to bind too, You must supply a domain controller, a Domain name can be used in replacement. E.g. 1) "DC01.Contoso.com" 2) "contoso.com"</param>
    ''' <param name="cred">Network Credentials, including User, Password and Domain</param>
    ''' <param name="port">Port to attempt a connection on: Default = 389 (Optional).</param>
    ''' <param name="authtype">Authentication options used when establishing a DirectoryEntry class: Default = Secure + ServerBind (integrated) (optional)</param>
    ''' <returns>Returns all the GCs in the forest</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllGCs(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind) As DirectoryEntry()
        Dim allDCs As New List(Of DirectoryEntry)

        Dim userdn As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray()) > 0 Then
            userdn = cred.UserName
        Else
            If cred.Domain.IndexOf("\") > 0 Then
                userdn = cred.Domain
            Else
                userdn = cred.Domain & "\" & cred.UserName
            End If
        End If

        Dim de As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", userdn, cred.Password, authtype)
        Dim config As String = LDAP.Common.GetStringProp(de, "ConfigurationNamingContext")
        de.Close()

        Try
            de = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & config, userdn, cred.Password, authtype)

            Return GetAllGCs(de)
        Finally
            de.Close()
        End Try
    End Function

    ''' <summary>
    ''' Gets the first available Global catalog for this forest. It returns the first one to response back.
    ''' </summary>
    ''' <param name="Entry">DirectoryEntry to based the credentials and path on</param>
    ''' <param name="FailedGCs">Byref Optional string value, returns a list of all failed GC bind attempts</param>
    ''' <returns>A DirectoryEntry used to connect to a global catalog in this forest</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFirstGCInForest(ByVal Entry As DirectoryEntry, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim errBuilder As New System.Text.StringBuilder()
        Try
            ' GCs are tried in the reverse search order produced by GetAllGCs. FailedGCs
            ' follows the same rules as in GetFirstGCInDomain.
            Dim allGCs = LDAP.GetAllGCs(Entry)

            For Each de In allGCs
                Try
                    de.RefreshCache()
                    Return de
                Catch ex As Exception
                    If FailedGCs IsNot Nothing Then errBuilder.AppendLine("Failed to connect to the GC: " & de.Path & ex.Message)
                End Try

                Try
                    de.Dispose()
                Catch ex As Exception
                End Try
            Next
        Finally
            FailedGCs = errBuilder.ToString
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Overloaded method used when All the method parameters are known, But an active directory domain entry is not available.
    ''' </summary>
    ''' <param name="DomainControlerName">Domain controller to bind too, You must supply a domain controller, a Domain name can be used in replacement. E.g. 1) "DC01.Contoso.com" 2) "contoso.com"</param>
    ''' <param name="cred">Network Credentials, including User, Password and Domain</param>
    ''' <param name="FailedGCs">Byref Optional string value, returns a list of all failed GC bind attempts</param>
    ''' <param name="port">Port to attempt a connection on: Default = 389 (Optional).</param>
    ''' <param name="authtype">Authentication options used when establishing a DirectoryEntry class: Default = Secure + ServerBind (integrated) (optional)</param>
    ''' <returns>A DirectoryEntry used to connect to a global catalog in this forest</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFirstGCInForest(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim userdn As String = ""

        If cred.UserName.IndexOfAny("@\".ToCharArray()) > 0 Then
            userdn = cred.UserName
        Else
            If cred.Domain.IndexOf("\") > 0 Then
                userdn = cred.Domain
            Else
                userdn = cred.Domain & "\" & cred.UserName
            End If
        End If

        Dim rootDE As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", userdn, cred.Password, authtype)
        Dim config As String = LDAP.Common.GetStringProp(rootDE, "ConfigurationNamingContext")
        rootDE.Dispose()

        Try
            rootDE = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & config, userdn, cred.Password, authtype)

            Return GetFirstGCInForest(rootDE, FailedGCs)
        Finally
            rootDE.Dispose()
        End Try
    End Function

#End Region

#Region "Forest Object Method:"
    ''' <summary>
    ''' This Method is very fuzzy in what it returns depending on the parameters passed (Optional Parameters)
    ''' </summary>
    ''' <param name="domainController">An optional parameter specifying the DC to connect to</param>
    ''' <param name="domain">An optional parameter specifying the domain (must be = netbios, E.g. Contoso, Do not use contoso.local for the domain)</param>
    ''' <param name="userName">An optional parameter specifying the username to use when connecting to the DC</param>
    ''' <param name="password">An optional parameter specifying the password to use when connecting to the DC</param>
    ''' <returns>Returns back an Active Directory Forest class based on the optional parameters you supply. If you supply none it connects to the forest this is being run on. If you specify only a Domain controller than it connects to the forest to the DC with the credentials of the current user. The last one is credentials, the domain controller, the domain and the username must all be provided.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetForest(Optional ByVal domainController As String = "", Optional ByVal domain As String = "", Optional ByVal userName As String = "", Optional ByVal password As String = "") As Forest
        Dim frst As Forest = Nothing
        Dim context As DirectoryContext = Nothing

        If domainController <> "" Then
            ' Credentials are used only when both userName and domain are non-empty; otherwise
            ' the current user's credentials bind to domainController.
            If userName = String.Empty OrElse domain = String.Empty Then
                context = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.DirectoryServer, domainController)
            Else
                context = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.DirectoryServer, domainController, domain & "\" & userName, password)
            End If
        Else
            ' With no domainController, the forest of the current computer is used.
            context = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.Forest)
        End If

        Try
            ' Any failure is swallowed and Nothing is returned, so callers test for Nothing.
            frst = Forest.GetForest(context)
        Catch ex As Exception
        End Try

        Return frst
    End Function


#End Region

#Region "Classes: Common - Utilities"

    ''' <summary>
    ''' This class contains all the Common LDAP Methods, These are methods which generally are used by all the
    ''' other class structures. They are shared, so no instance of the class is needed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Common
        Private Shared _cachedDomains As New Dictionary(Of String, String)

        ''' <summary>
        ''' This method will remove the DirectoryEntry class from the Active Directory and delete it's contents. <remarks>(move it to the deleted Objects Container -reanimated)</remarks>
        ''' </summary>
        ''' <param name="DeToBeRemoved">Directory Entry to be Removed</param>
        ''' <param name="DontDeleteIfHasChildern">This Optional parameter if true will not delete the container if it contains any object, regardless of the object type. Use with caution.</param>
        ''' <returns>Returns a boolean value if of Succes on comming true or false</returns>
        ''' <remarks></remarks>
        Public Shared Function DeleteContainer(ByRef DeToBeRemoved As DirectoryEntry, Optional ByVal DontDeleteIfHasChildern As Boolean = False) As Boolean
            ' Nothing raises ArgumentException before the Try block; every later failure
            ' returns False.
            If DeToBeRemoved Is Nothing Then Throw New ArgumentException("DE")

            Dim prntEntry As DirectoryEntry = Nothing
            Try
                prntEntry = DeToBeRemoved.Parent

                If DontDeleteIfHasChildern Then
                    Dim items As DirectoryEntries = DeToBeRemoved.Children
                    Dim CountChildren As Integer = 0
                    For Each i As DirectoryEntry In items
                        CountChildren += 1
                    Next
                    If CountChildren = 0 Then
                        ' In this branch the caller's reference is neither disposed nor reset.
                        prntEntry.Children.Remove(DeToBeRemoved)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    prntEntry.Children.Remove(DeToBeRemoved)
                    DeToBeRemoved.Dispose()
                    ' DeToBeRemoved is ByRef, so the caller's variable is Nothing afterwards.
                    DeToBeRemoved = Nothing
                End If
                Return True
            Catch ex As Exception
                Return False
            Finally
                If prntEntry IsNot Nothing Then prntEntry.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Bits written to the new object's systemFlags.
        ''' </summary>
        Public Enum CreateObject_ConfigFlags As Integer
            CanMove = &H20000000
            CanRename = &H40000000
            DontMoveToDeletedObjectsOnDelete = &H2000000
            MoveAndDelete = CanMove Or CanRename
            AllFlags = CanMove Or CanRename Or DontMoveToDeletedObjectsOnDelete
        End Enum

        ''' <summary>
        ''' Creates "cn=Name" of class container under RootDE with the given systemFlags, then
        ''' applies Props one by one. Throws when the write probe or the create commit fails.
        ''' Attribute failures do not throw; they are returned in FailedProps, keyed by
        ''' attribute name, with the exception as the value.
        ''' </summary>
        Public Shared Function CreateContainer(ByVal RootDE As DirectoryEntry, ByVal Name As String, Optional ByVal Flags As CreateObject_ConfigFlags = CreateObject_ConfigFlags.AllFlags, Optional ByVal Props As Hashtable = Nothing, Optional ByRef FailedProps As Hashtable = Nothing) As System.DirectoryServices.DirectoryEntry
            CreateContainer = Nothing
            ' FailedProps is replaced even when the caller passed one in, so it never carries
            ' entries from an earlier call.
            FailedProps = New Hashtable

            If RootDE Is Nothing Then Throw New ArgumentException("DE")
            If Name = String.Empty Then Throw New ArgumentException("Name")
            ' This probe itself creates and deletes a temporary child container.
            If Not Utilities.VerifyWriteContainer(RootDE) Then Throw New ActiveDirectoryOperationException("You do not have the required permission to create objects in " & RootDE.Path & ".")

            Dim newDE As DirectoryEntry = RootDE.Children.Add("cn=" & Name, "container")
            ' Not committed here, so the flags travel with the create in the CommitChanges
            ' below.
            Call LDAP.Common.SetProp(newDE, "systemFlags", Flags, False)

            Try
                newDE.CommitChanges()
                If Props IsNot Nothing Then

                    For Each deInfo As DictionaryEntry In Props
                        Try
                            ' Each attribute commits on its own, so one rejected value does
                            ' not block the others.
                            Call LDAP.Common.SetProp(newDE, deInfo.Key, deInfo.Value, True)
                        Catch ex As Exception
                            FailedProps.Add(deInfo.Key, ex)
                            ' Reloads the cache, dropping the rejected uncommitted value so
                            ' the next commit does not send it again.
                            newDE.RefreshCache()
                        End Try
                    Next
                End If
                Return newDE
            Catch ex As Exception
                ' On failure the entry is disposed and the error rethrown.
                newDE.Dispose()
                Throw ex
            End Try
        End Function

#Region "SearchResult Property Methods"

        ''' <summary>
        ''' This method will return the requested property name from the SearchResult class provided. If multiple values on a property they are all returned as an array. If no property is present a NULL will be returned.
        ''' </summary>
        ''' <param name="SR">Search Result class</param>
        ''' <param name="PropName">LDAP Property name to extract</param>
        ''' <param name="AlwaysReturnAsArray">If set to true this method will ALWAYS return an array of values</param>
        ''' <returns>Returns a Object type for the porperty requested.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSRProp(ByVal SR As SearchResult, ByVal PropName As String, Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object
            If SR Is Nothing Then Throw New ArgumentNullException("SR")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

            ' Shapes returned: more than one value gives an Object() of all values. One value
            ' gives the value itself, or a one-element array with AlwaysReturnAsArray. A
            ' missing, empty or unreadable attribute gives Nothing, or a zero-length array
            ' with AlwaysReturnAsArray.
            Dim val As Object

            Try
                If SR.Properties.Contains(PropName) Then

                    If SR.Properties(PropName).Count > 1 Then
                        val = New Object(SR.Properties(PropName).Count - 1) {}
                        SR.Properties(PropName).CopyTo(val, 0)
                    ElseIf SR.Properties(PropName).Count = 1 Then

                        If AlwaysReturnAsArray Then
                            val = New Object() {SR.Properties(PropName)(0)}
                        Else
                            val = SR.Properties(PropName)(0)
                        End If

                    Else
                        If AlwaysReturnAsArray Then
                            val = New Object(-1) {}
                            Return val
                        End If
                        val = Nothing
                    End If
                Else
                    If AlwaysReturnAsArray Then
                        val = New Object(-1) {}
                        Return val
                    End If
                    val = Nothing
                End If
            Catch ex As Exception
                If AlwaysReturnAsArray Then
                    val = New Object(-1) {}
                    Return val
                End If
                val = Nothing
            End Try

            Return val
        End Function

        ''' <summary>
        ''' This method will always return a single value from the SearchResult Class if the property is present. As far as I know there is no multi-valued boolean properties.
        ''' </summary>
        ''' <param name="SR">SearchResult Class</param>
        ''' <param name="PropName">LDAP Property to retrieve</param>
        ''' <param name="ThrowErrorIfPropDoesNotExist">Optional Boolean, if true and the LDAP Property does not exist and error is thrown rather than normal functionantly which is to simply return false as the default value</param>
        ''' <remarks>Since this is a single value return there is no need for the ReturnEmtpyArrayOnFail parameter as most methods have</remarks>
        ''' <returns>Returns a boolean value for the LDAP Property which is requested</returns>
        Public Shared Function GetSRBooleanProp(ByVal SR As SearchResult, ByVal PropName As String, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Boolean
            If SR Is Nothing Then Throw New ArgumentNullException("SR")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

            ' ThrowErrorIfPropDoesNotExist defaults to True here, so a missing attribute
            ' raises NotImplementedException unless the caller passes False.
            If Not SR.Properties.Contains(PropName) Then
                If ThrowErrorIfPropDoesNotExist Then
                    Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
                Else : Return False
                End If
            End If

            Dim o As Object = GetSRProp(SR, PropName)
            ' Any non-Boolean value, including a multi-valued one returned as an array, raises
            ' a plain Exception.
            If TypeOf (o) Is Boolean Then
                Return CType(o, Boolean)
            Else
                Throw New Exception("The property" & PropName & " is not a boolean value type.")
            End If
        End Function

        ''' <summary>
        ''' This method will always return a single value from the SearchResult Class if the property is present. As fasr as I know there is no multi-valued Integer properties.
        ''' </summary>
        ''' <param name="SR">SearchResult Class</param>
        ''' <param name="PropName">LDAP Property to retrieve</param>
        ''' <param name="ThrowErrorIfPropDoesNotExist">Optional Boolean, if true and the LDAP Property does not exist and error is thrown rather than normal functionantly which is to simply return zero as the default value</param>
        ''' <remarks>Since this is a single value return there is no need for the ReturnEmtpyArrayOnFail parameter as most methods have</remarks>
        ''' <returns>Returns a Integer value of the LDAP property requested</returns>
        Public Shared Function GetSRInt32Prop(ByVal SR As SearchResult, ByVal PropName As String, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Int32
            ' Returning Nothing from an Int32 function yields 0, so 0 also stands for a
            ' missing attribute when not throwing, an unparseable string or a non-numeric
            ' value.
            GetSRInt32Prop = Nothing
            If SR Is Nothing Then Throw New ArgumentNullException("SR")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

            If Not SR.Properties.Contains(PropName) Then
                If ThrowErrorIfPropDoesNotExist Then
                    Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
                Else : Return Nothing
                End If
            End If

            Dim o As Object = GetSRProp(SR, PropName)
            If TypeOf (o) Is Integer Then
                Return CType(o, Integer)
            ElseIf TypeOf (o) Is String Then
                ' String values are parsed: "42" gives 42, while "4.2" gives 0.
                Dim i As Integer
                If Int32.TryParse(CStr(o), i) Then
                    Return i
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' This method will convert the search result into a string value depending on the parameters provided. Single values will be returned with no trouble, Multi values use a MultiValueDelimiter in order to separate the values on retrieval.
        ''' </summary>
        ''' <param name="SR">SearchResult Class which should contain the property</param>
        ''' <param name="PropName">LDAP Property Name</param>
        ''' <param name="MultiValueDelimiter">Used to Separate multi valued properties if present, defaults to a carriage return (vbCr)</param>
        ''' <param name="ThrowErrorIfPropDoesNotExist">Throws an error if the property does not exist and this is set to true</param>
        ''' <returns>Returns the property value in acceptable business string format</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSRStringProp(ByVal SR As SearchResult, ByVal PropName As String, Optional ByVal MultiValueDelimiter As String = vbCr, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = False) As String
            If SR Is Nothing Then Throw New ArgumentNullException("SR")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

            If Not SR.Properties.Contains(PropName) Then
                If ThrowErrorIfPropDoesNotExist Then
                    Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
                Else : Return ""
                End If
            End If

            ' Always an array here, possibly empty.
            Dim vals As Object() = CType(GetSRProp(SR, PropName, True), Object())

            ' Only string values are returned; if the first value is of any other type, the
            ' result is String.Empty.
            If vals.Length > 1 AndAlso TypeOf (vals(0)) Is String Then
                Dim sb As New StringBuilder
                For Each v As String In vals
                    sb.Append(v).Append(MultiValueDelimiter)
                Next
                ' Drops the trailing delimiter, so "a" and "b" joined with vbCr give "a" &
                ' vbCr & "b".
                sb.Remove(sb.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)
                Return sb.ToString
            ElseIf vals.Length = 1 AndAlso TypeOf (vals(0)) Is String Then
                Return CType(vals(0), String)
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' This function will convert the SearchResult Property Value to a Byte Array
        ''' </summary>
        ''' <param name="SR">The Search result Class</param>
        ''' <param name="PropName">The property we want to extract</param>
        ''' <param name="MultivaluedIndex">For multivalued Properties, it returns the first value by default. If the index is out of range the last value is returned</param>
        ''' <param name="ReturnEmptyArrayOnFail">Leaving this set as default will return an empty array. If it is passed as False NULL will be returned</param>
        ''' <returns>Returns a Byte Array or Null depending on the property and Parameters set</returns>
        Public Shared Function GetSRBinaryProp(ByVal SR As SearchResult, ByVal PropName As String, Optional ByVal MultivaluedIndex As Integer = 0, Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()
            If SR Is Nothing Then Throw New ArgumentNullException("SR")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

            ' A missing attribute with ReturnEmptyArrayOnFail set to False throws
            ' NotImplementedException, while later failures return Nothing.
            If Not SR.Properties.Contains(PropName) Then
                If ReturnEmptyArrayOnFail Then
                    Return New Byte() {}
                Else : Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
                End If
            End If

            Dim vals As Object() = CType(GetSRProp(SR, PropName, True), Object())

            If vals.Length > 1 Then
                ' An index past the end is clamped to the last value, so index 5 of 3 values
                ' reads index 2. A negative index is not clamped and raises
                ' IndexOutOfRangeException.
                If MultivaluedIndex >= vals.Length Then MultivaluedIndex = vals.Length - 1
                If vals(MultivaluedIndex) Is Nothing Then
                    If ReturnEmptyArrayOnFail Then
                        Return New Byte() {}
                    Else : Return Nothing
                    End If
                ElseIf TypeOf (vals(MultivaluedIndex)) Is Byte() Then
                    Return CType(vals(MultivaluedIndex), Byte())
                Else
                    If ReturnEmptyArrayOnFail Then
                        Return New Byte() {}
                    Else : Return Nothing
                    End If
                End If
            ElseIf vals.Length = 1 AndAlso TypeOf (vals(0)) Is Byte() Then
                If vals(0) Is Nothing Then
                    If ReturnEmptyArrayOnFail Then
                        Return New Byte() {}
                    Else : Return Nothing
                    End If
                Else : Return CType(vals(0), Byte())
                End If
            Else
                If ReturnEmptyArrayOnFail Then
                    Return New Byte() {}
                Else : Return Nothing
                End If
            End If
        End Function

#End Region
        ''' <summary>
        ''' Function to clone a DirectoryEntry class an optionally change the path
        ''' </summary>
        ''' <param name="source">Source Active Directory Entry</param>
        ''' <param name="NewPath">Optional Parameter to change the Path</param>
        ''' <param name="FlipGCtoLDAP">Optional Boolean Parameter to change the Source from a GC:// to a LDAP:// to match the behavior of other commands.</param>
        ''' <returns>Returns a DirectoryEntry class Cloned from the source with optionals</returns>
        ''' <remarks></remarks>
        Public Shared Function CloneDirEntry(ByVal source As DirectoryEntry, Optional ByVal NewPath As String = "", Optional ByVal FlipGCtoLDAP As Boolean = False) As DirectoryEntry
            ' Nothing binds here; the clone connects on first use.
            Dim retVal As New DirectoryEntry()

            If String.IsNullOrEmpty(NewPath) Then
                If Not FlipGCtoLDAP Then retVal.Path = source.Path Else retVal.Path = source.Path.Replace("GC:", "LDAP:")
            Else
                If NewPath.StartsWith("LDAP://") Then
                    retVal.Path = NewPath
                ElseIf NewPath.StartsWith("GC:") Then
                    If FlipGCtoLDAP Then retVal.Path = NewPath.Replace("GC:", "LDAP:") Else retVal.Path = NewPath
                Else
                    ' A leading "/" is dropped, so "/RootDSE" and "RootDSE" give the same
                    ' path.
                    If NewPath.StartsWith("/") Then NewPath = NewPath.Substring(1)
                    retVal.Path = String.Join("/", source.Path.Split("/".ToCharArray(), 4), 0, 3) & "/" & NewPath
                End If
            End If

            retVal.AuthenticationType = source.AuthenticationType
            retVal.Username = source.Username
            retVal.UsePropertyCache = source.UsePropertyCache
            ' DirectoryEntry.Password is write-only, so the non-public GetPassword method is
            ' called through reflection to copy it. If the runtime lacks that method,
            ' GetMethod returns Nothing and the call throws NullReferenceException.
            retVal.Password = source.GetType().GetMethod("GetPassword", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(source, Nothing)

            Return retVal
        End Function

        ''' <summary>
        ''' Parses a DirectoryEntry object's name to extract the domain and then looks it via LDAP to 
        ''' return the domain's actual Netbios representation.
        ''' </summary>
        ''' <param name="DE">DirectoryEntry object to retrieve NetBios designation from</param>
        ''' <returns>The NetBios representation of the domain, or an empty string if the domain could not be located.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetNetBIOSDomainNameFromDirObject(ByVal DE As System.DirectoryServices.DirectoryEntry) As String
            Dim dcName As String = DE.Path.Substring(DE.Path.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))

            If _cachedDomains.ContainsKey(dcName.ToLower) Then Return _cachedDomains(dcName.ToLower)

            Using RootDSE As DirectoryEntry = CloneDirEntry(DE, "/RootDSE")
                Using ConfigDN As DirectoryEntry = CloneDirEntry(DE, GetStringProp(RootDSE, "configurationNamingContext"))

                    ' crossRef objects in the configuration partition hold nCName equal to the
                    ' domain DN together with its netBIOSName, so the domain DN is escaped
                    ' into the filter.
                    Using ds As DirectorySearcher = CreateDirectorySearcher(False, ConfigDN, SearchScope.Subtree, "(ncname=" & EscapeFilterValue(dcName) & ")", "netBiosName")
                        Dim sr As SearchResult = ds.FindOne
                        If sr Is Nothing Then Return String.Empty
                        Return GetSRStringProp(sr, "netbiosname", , False)
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Parses a Distinguished Name to extract the domain and then looks it via LDAP to return the domain's
        ''' actual Netbios representation.
        ''' </summary>
        ''' <param name="RootDE">Root Directory Entry, typically RootDSE. This is used to bind to get the param "configurationNamingContext"</param>
        ''' <param name="DN">DiresctoryEntry distinguished name to query for</param>
        ''' <returns>The NetBios representation of the domain, or an empty string if the domain could not be located.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetNetBIOSDomainNameFromDirObject(ByVal RootDE As DirectoryEntry, ByVal DN As String) As String
            ' The DN must contain "dc=", as in the entry-based overload.
            Dim dcName As String = DN.Substring(DN.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))

            If _cachedDomains.ContainsKey(dcName.ToLower) Then Return _cachedDomains(dcName.ToLower)

            Using rDSE As DirectoryEntry = CloneDirEntry(RootDE, "/RootDSE")
                Using ConfigDN As DirectoryEntry = CloneDirEntry(RootDE, GetStringProp(rDSE, "configurationNamingContext"))

                    Using ds As DirectorySearcher = CreateDirectorySearcher(False, ConfigDN, SearchScope.Subtree, "(ncname=" & EscapeFilterValue(dcName) & ")", "netBiosName")
                        Dim sr As SearchResult = ds.FindOne
                        If sr Is Nothing Then Return String.Empty
                        Return GetSRStringProp(sr, "netbiosname", , False)
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Gets the members of a group from Active Directory. Utilizes range elements if required.
        ''' </summary>
        ''' <param name="SourceDE"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetGroupMembers(ByVal SourceDE As DirectoryEntry) As List(Of String)
            Dim members As New List(Of String)
            Try
                ' Base scope on the group itself, whose entry supplies the server and
                ' credentials.
                Using ds As DirectorySearcher = CreateDirectorySearcher(True, SourceDE, SearchScope.Base, "(objectClass=*)", "")
                    ds.Filter = "(objectClass=*)"

                    ' Reads member in ranged chunks of 1000: "member;range=0-999", then
                    ' "member;range=1000-1999", and so on.
                    Dim rangeStep As UInteger = 1000, rangeLow As UInteger = 0, rangeHi As UInteger = rangeLow + rangeStep - 1
                    Dim noMoreValues As Boolean = False, sourceFound As Boolean = False
                    Dim propName As String

                    Dim sResult As SearchResult

                    Do
                        If Not noMoreValues Then
                            propName = [String].Format("member;range={0}-{1}", rangeLow, rangeHi)
                        Else
                            '/ on last call to retrieve remaining values
                            propName = [String].Format("member;range={0}-*", rangeLow)
                        End If

                        ds.PropertiesToLoad.Clear()
                        ds.PropertiesToLoad.Add(propName)
                        sResult = ds.FindOne

                        ' A chunk is found under its exact requested name only while more
                        ' values remain. The server labels the last chunk "member;range=N-*",
                        ' so the requested name is missing and the loop switches to asking for
                        ' "member;range=N-*" with the same low bound. With 2500 members, 0-999
                        ' and 1000-1999 match, 2000-2999 misses, and then 2000-* returns the
                        ' last 500 and ends the loop.
                        If sResult.Properties.Contains(propName) Then
                            '/ retrieve the object and collect values
                            For Each o In sResult.Properties(propName)
                                ' Only string values are kept.
                                If o.GetType.Equals(GetType(String)) Then members.Add(o.ToString)
                            Next

                            If noMoreValues Then
                                sourceFound = True
                                '/ we are done                            
                            End If
                        Else
                            '/ on failure: a miss on the open-ended request means no values are left
                            If noMoreValues Then sourceFound = True
                            noMoreValues = True
                            '/ same as Not found, then last call to retrieve remaining values
                        End If

                        ' The bounds advance only until the open-ended request starts, so the
                        ' final request reuses the low bound of the chunk that missed.
                        If noMoreValues = False Then
                            rangeLow = rangeHi + 1
                            rangeHi = rangeLow + rangeStep - 1
                        End If
                    Loop While Not sourceFound
                End Using

            Catch ex As Exception
                Throw ex
            End Try

            Return members
        End Function

        ''' <summary>
        ''' Attempts to extract the Primary SMTP from the proxy addresses collection
        ''' </summary>
        ''' <param name="DE">Directory Entry (Required)</param>
        ''' <param name="Is55Object">XA/xx, 5.5 object (Optional Default = false)</param>
        ''' <returns>Returns the primary SMTP address, or an empty string</returns>
        ''' <remarks></remarks>
        Public Shared Function GetPrimarySMTPFromProxyAddresses(ByVal DE As DirectoryEntry, Optional ByVal Is55Object As Boolean = False) As String
            If Not Is55Object Then
                ' Check if the ProxyAddresses is not empty or a null reference.
                If Not GetStringProp(DE, My.Resources.Strings.ProxyAddresses) = "" Then

                    ' The line with "SMTP:" prefix defines the primary e-mail
                    ' address of an Active Directory object.
                    For Each proxyAddress As String In GetStringProp(DE, My.Resources.Strings.ProxyAddresses).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                        ' The case-sensitive "SMTP:" test picks the primary address, since
                        ' secondary addresses use lower-case "smtp:". The prefix is kept in
                        ' the returned value.
                        If proxyAddress.StartsWith("SMTP:") Then
                            Return proxyAddress
                        End If
                    Next
                End If
            Else
                ' For 5.5 objects rfc822Mailbox is returned without any prefix.
                If Not GetStringProp(DE, "rfc822Mailbox") = "" Then
                    Return GetStringProp(DE, "rfc822Mailbox")
                End If
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Gets the FQDN from a network address attribute string. Useful when Connecting only via a GC of a different domain.
        ''' </summary>
        ''' <param name="NetworkAddress">The Network Addresses property value collection. The ncacn_ip_tcp entry is identified and used from the collection.</param>
        ''' <returns>The hostname is returned without any other parts, or an empty string if no ncacn_ip_tcp entry is present.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetFQDNFromNetworkAddress(ByVal NetworkAddress As System.DirectoryServices.PropertyValueCollection) As String
            For Each na In NetworkAddress
                If TypeOf (na) Is String AndAlso CType(na, String).StartsWith("ncacn_ip_tcp", StringComparison.OrdinalIgnoreCase) Then
                    ' "ncacn_ip_tcp:dc1.contoso.com" gives "dc1.contoso.com". A matching entry
                    ' without ":" raises IndexOutOfRangeException.
                    Return CType(na, String).Split(":"c)(1)
                End If
            Next

            Return ""
        End Function

        ''' <summary>
        ''' Gets a LDAP String property value
        ''' </summary>
        ''' <param name="DE">Directory Entry (Required)</param>
        ''' <param name="PropName">Property Name (Required)</param>
        ''' <param name="MultiValueDelimiter">Multi Value attribute Delimiter (Optional) Default Value = vbCr</param>
        ''' <returns>Returns a String Value for the property - Null safe</returns>
        ''' <remarks></remarks>
        Public Shared Function GetStringProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, Optional ByVal MultiValueDelimiter As String = vbCr) As String
            If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

            Dim val As Object = GetProp(DE, PropName)

            ' Multi-valued attributes are joined with the delimiter, with the trailing one
            ' removed. Arrays whose first element is not a string, empty arrays and non-string
            ' scalars such as integers all give "".
            If TypeOf (val) Is System.Array Then
                If val.length > 0 AndAlso TypeOf (val(0)) Is String Then
                    Dim sb As New StringBuilder
                    For Each v As String In val
                        sb.Append(v).Append(MultiValueDelimiter)
                    Next
                    sb.Remove(sb.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)
                    Return sb.ToString
                End If
            ElseIf TypeOf (val) Is String Then
                Return CType(val, String)
            End If

            Return ""
        End Function

        ''' <summary>
        ''' Gets an LDAP Array property
        ''' </summary>
        ''' <param name="de">Directory Entry - Required</param>
        ''' <param name="PropName">Property Name (Required)</param>
        ''' <returns>All values of the property as an array</returns>
        ''' <remarks></remarks>
        Public Shared Function GetArrayProp(ByVal de As DirectoryEntry, ByVal PropName As String) As System.Array
            Return GetProp(de, PropName, True)
        End Function

        ''' <summary>
        ''' Gets an LDAP string property
        ''' </summary>
        ''' <param name="de">Required - Directory Entry</param>
        ''' <param name="PropName">Required - Property Name</param>
        ''' <returns>Returns all values in a property as string()</returns>
        ''' <remarks></remarks>
        Public Shared Function GetStringArray(ByVal de As DirectoryEntry, ByVal PropName As String) As String()
            Dim retVal As New List(Of String)
            ' GetArrayProp always returns an array, zero-length when the attribute is absent,
            ' so this never returns Nothing.
            For Each o In GetArrayProp(de, PropName)
                retVal.Add(o.ToString)
            Next
            Return retVal.ToArray
        End Function

#Region "Server and RootDSE Search Methods"

        ''' <summary>
        ''' Gets a DirectoryEntry for a server using the user name and password supplied.
        ''' </summary>
        ''' <param name="Server">Server/DC must be a Domain Controller with GC enabled to function properly</param>
        ''' <param name="User">UserName (UPN Format String)</param>
        ''' <param name="Password">Password</param>
        ''' <param name="rootPath">Optional Parameter, unless searching 5.5 or XAxxxand niche things (rarely should)</param>
        ''' <returns>Returns a DirectoryEntry Class which is connected to the server using the path you supplied</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDirectoryEntry(ByVal Server As String, ByVal User As String, ByVal Password As String, Optional ByVal rootPath As String = "/RootDSE") As System.DirectoryServices.DirectoryEntry
            ' A bare "/" means the RootDSE.
            If rootPath = "/" Then rootPath = "/RootDSE"
            ' The RootDSE read below runs before Username and Password are set, so it uses the
            ' process's own credentials.
            Dim DE As New System.DirectoryServices.DirectoryEntry("LDAP://" & Server & rootPath)
            ' A default naming context starting with "o=" marks an X.500-style directory. The
            ' user is then rewritten to "cn=user,dc=domain,cn=admin" and Secure is not added.
            ' "admin1@site1" and "site1\admin1" both become "cn=admin1,dc=site1,cn=admin", and
            ' a name without "@", "\" or "/" is left as is.
            If GetStringProp(DE, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
                If User.Contains("@") Then
                    User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
                ElseIf User.Contains("\") Then
                    User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
                ElseIf User.Contains("/") Then
                    User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
                End If
            Else
                DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
            End If
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
            DE.Username = User
            DE.Password = Password
            Return DE
        End Function

        ''' <summary>
        ''' Binds with the current credentials and returns the RootDSE as a DirectoryEntry class
        ''' </summary>
        ''' <param name="Server">Server/DC must be a Domain Controller with GC enabled to function properly</param>
        ''' <param name="rootPath">Optional Parameter, unless searching 5.5 or XAxxxand niche things (rarely should)</param>
        ''' <returns>Returns a DirectoryEntry Class which is connected to the server using the path you supplied</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDirectoryEntry(ByVal Server As String, Optional ByVal rootPath As String = "/RootDSE") As System.DirectoryServices.DirectoryEntry
            If rootPath = "/" Then rootPath = "/RootDSE"
            Dim DE As New System.DirectoryServices.DirectoryEntry("LDAP://" & Server & rootPath)
            If Not GetStringProp(DE, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
                DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
            End If
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
            Return DE
        End Function

        ''' <summary>
        ''' Gets the default naming context entry from the DC Provided
        ''' </summary>
        ''' <param name="Server">NetBios or FQDN of the Domain controller</param>
        ''' <param name="User">Fully Qualified User name</param>
        ''' <param name="Password">Password</param>
        ''' <returns>Returns a DirectoryEntry Class for the default naming context of the given DC</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDefaultRootEntry(ByVal Server As String, ByVal User As String, ByVal Password As String) As System.DirectoryServices.DirectoryEntry
            Dim DE As New System.DirectoryServices.DirectoryEntry("LDAP://" & Server & "/RootDSE")
            Dim defaultNamingContext As String = GetStringProp(DE, "defaultnamingcontext")
            If defaultNamingContext.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
                If User.Contains("@") Then
                    User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
                ElseIf User.Contains("\") Then
                    User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
                ElseIf User.Contains("/") Then
                    User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
                End If
            Else
                DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
            End If
            DE.Path = DE.Path.Replace("/RootDSE", "/" & defaultNamingContext)
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
            DE.Username = User
            DE.Password = Password
            Return DE
        End Function

        ''' <summary>
        ''' Gets the default naming context entry from the DC Provided
        ''' </summary>
        ''' <param name="Server">NetBios or FQDN of the Domain controller</param>
        ''' <returns>Returns a DirectoryEntry Class for the default naming context of the given DC</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDefaultRootEntry(ByVal Server As String) As System.DirectoryServices.DirectoryEntry
            Dim DE As New System.DirectoryServices.DirectoryEntry("LDAP://" & Server & "/RootDSE")
            Dim defaultNamingContext As String = GetStringProp(DE, "defaultnamingcontext")
            ' X.500-style directories keep the current authentication type, while others get
            ' Secure.
            If defaultNamingContext.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
            Else
                DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
            End If
            DE.Path = DE.Path.Replace("/RootDSE", "/" & defaultNamingContext)
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
            Return DE
        End Function

        ''' <summary>
        ''' Get the default naming context entry from the domain controller used to bind to the AD provider
        ''' </summary>
        ''' <param name="entry">Entry to be used to bind to the AD Provider</param>
        ''' <returns>Returns the default naming context Directory Entry class for the AD supplied in the DirectoryEntry class passed to this method</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDefaultRootEntry(ByVal entry As System.DirectoryServices.DirectoryEntry) As System.DirectoryServices.DirectoryEntry
            ' Inherits the credentials and authentication type of entry unchanged.
            Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")
            Dim defaultNamingContext As String = GetStringProp(DE, "defaultnamingcontext")

            DE.Path = DE.Path.Replace("/RootDSE", "/" & defaultNamingContext)
            Return DE
        End Function

        ''' <summary>
        ''' Gets the configuration container from the supplied entry.
        ''' </summary>
        ''' <param name="entry">DirectoryEntry to base path and credentials on</param>
        ''' <returns>DirectoryEntry, or null if not found</returns>
        ''' <remarks></remarks>
        Public Shared Function GetConfigContainer(ByVal entry As DirectoryEntry) As DirectoryEntry
            ' Reading SchemaClassName binds each naming context, and non-matching ones are
            ' closed.
            Dim entries As DirectoryEntry() = GetRootEntries(entry)

            For Each de In entries
                If de.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then Return de
                de.Close()
            Next

            ' Nothing when no configuration partition is listed. GetGCsInDomain passes this
            ' result to CreateDirectorySearcher, which rejects Nothing with
            ' ArgumentNullException.
            Return Nothing
        End Function

        ''' <summary>
        ''' This method will attempt to get all the Root Entries in an order determined by Microsoft. Getting a 
        ''' Forest from an ADForest object does not result in the same order.
        ''' </summary>
        ''' <param name="server">Server to connect to</param>
        ''' <param name="User">User to execute query with</param>
        ''' <param name="Password">Password of the user, not encrypted</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetRootEntries(ByVal server As String, ByVal User As String, ByVal Password As String) As DirectoryEntry()
            Dim DE As New System.DirectoryServices.DirectoryEntry("LDAP://" & server & "/RootDSE")
            If GetStringProp(DE, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
                If User.Contains("@") Then
                    User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
                ElseIf User.Contains("\") Then
                    User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
                ElseIf User.Contains("/") Then
                    User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
                End If
            Else
                DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
            End If
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
            DE.Username = User
            DE.Password = Password

            ' namingContexts arrives joined with vbCr by GetStringProp and is split again. An
            ' empty value gives an upper bound of -1, so retvals is zero-length.
            Dim NamingContexts() As String = GetStringProp(DE, "namingContexts").Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            Dim retvals(NamingContexts.GetUpperBound(0)) As DirectoryEntry
            For i = 0 To NamingContexts.GetUpperBound(0)
                ' Each clone shares the server, credentials and authentication flags set
                ' above.
                retvals(i) = CloneDirEntry(DE, NamingContexts(i))
            Next

            Return retvals
        End Function

        ''' <summary>
        ''' This method will attempt to get all the Root Entries in an order determined by Microsoft. Getting a 
        ''' Forest from an ADForest object does not result in the same order.
        ''' </summary>
        ''' <param name="Entry">DirectoryEntry to get the roots on</param>
        ''' <returns>DirectoryEntry classes</returns>
        ''' <remarks></remarks>
        Public Shared Function GetRootEntries(ByVal entry As DirectoryEntry) As DirectoryEntry()
            ' The RootDSE clone carries the caller's credentials; only the Secure and
            ' ServerBind flags are added.
            Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")

            If Not GetStringProp(DE, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
                DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
            End If
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind

            Dim NamingContexts() As String = GetStringProp(DE, "namingContexts").Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            Dim retvals(NamingContexts.GetUpperBound(0)) As DirectoryEntry
            For i = 0 To NamingContexts.GetUpperBound(0)
                retvals(i) = CloneDirEntry(DE, NamingContexts(i))
            Next

            Return retvals
        End Function

#End Region

#Region "Directory Searcher Methods"

        ''' <summary>
        ''' Creates a Preconfigured DirectorySearcher class to work with.
        ''' </summary>
        ''' <param name="CacheResults">Search Results Cache, Set this to false for large search operations</param>
        ''' <param name="RootDE">Root Directory Entry to perform the search on contains ADSPath and optionally Username and Password (Required)</param>
        ''' <param name="Scope">Search Scope: One, Base or SubTree (Required)</param>
        ''' <param name="Filter">Search Filter in proper LDAP filter format E.g. (&amp;(objectCategory=User))</param>
        ''' <returns>Returns a DirectorySearchter with search filters and other performance customizations</returns>
        ''' <remarks></remarks>
        Public Shared Function CreateDirectorySearcher(ByVal CacheResults As Boolean, ByVal RootDE As System.DirectoryServices.DirectoryEntry, ByVal Scope As System.DirectoryServices.SearchScope, ByVal Filter As String, ByVal ParamArray PropertiesToLoad() As String) As System.DirectoryServices.DirectorySearcher
            If RootDE Is Nothing Then Throw New ArgumentNullException("RootDE parameter is null")
            ' A ParamArray called with no names arrives as an empty array, not Nothing, and an
            ' empty list loads all attributes.
            If PropertiesToLoad Is Nothing Then Throw New ArgumentNullException("PropertiesToLoad parameter is null or empty.")

            Dim DS As New DirectorySearcher(RootDE)

            With DS
                .PropertiesToLoad.Clear()
                If PropertiesToLoad IsNot Nothing AndAlso PropertiesToLoad.Length <> 0 Then .PropertiesToLoad.AddRange(PropertiesToLoad)
                .SearchScope = Scope
                ' A non-zero PageSize turns on paged searches, so FindAll can return more
                ' results than the server's size limit.
                .PageSize = 99
                ' Only external referrals are chased.
                .ReferralChasing = ReferralChasingOption.External
                .Filter = Filter
                ' Server, page and client limits are all five minutes.
                .ServerTimeLimit = New TimeSpan(0, 5, 0)
                .CacheResults = CacheResults
                .ClientTimeout = New TimeSpan(0, 5, 0)
                .ServerPageTimeLimit = New TimeSpan(0, 5, 0)
            End With

            Return DS
        End Function

        ''' <summary>
        ''' Escapes the characters that would change the structure of an LDAP search filter.
        ''' </summary>
        ''' <param name="value">Value to be placed in a filter</param>
        ''' <returns>The escaped value</returns>
        ''' <remarks></remarks>
        Friend Shared Function EscapeFilterValue(ByVal value As String) As String
            If value Is Nothing Then Return value
            ' "a*(b)\" becomes "a\2a\28b\29\5c", and Nothing is returned as Nothing. The backslash goes
            ' first, so the escapes added after it are not escaped again.
            Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
        End Function

#End Region

        ''' <summary>
        ''' Returns Nothing for an empty DN or when both bind attempts fail. Only the second
        ''' failure is reported, through refEx.
        ''' </summary>
        Public Shared Function GetAdObject(ByVal ObjectDN As String, Optional ByVal domain As String = "", Optional ByVal Username As String = "", Optional ByVal Password As String = "", Optional ByVal Is55 As Boolean = False, Optional ByVal ServerLessBind As Boolean = False, Optional ByRef refEx As Exception = Nothing) As System.DirectoryServices.DirectoryEntry
            GetAdObject = Nothing
            If ObjectDN <> String.Empty Then

                Dim bindOptions As AuthenticationTypes = AuthenticationTypes.Secure
                ' ReadonlyServer lets a read-only domain controller answer the serverless
                ' bind.
                If ServerLessBind Then bindOptions = AuthenticationTypes.Secure Or AuthenticationTypes.ReadonlyServer

                Dim connectionstring As String
                If (ObjectDN.Contains("LDAP://")) Or (ObjectDN.Contains("GC://")) Then
                    connectionstring = ObjectDN
                Else
                    connectionstring = "LDAP://" & ObjectDN
                End If

                Try
                    ' The first failure is discarded, and the retry re-escapes each RDN value.
                    ' For example, "CN=Room 1, East,OU=Rooms,DC=contoso,DC=com" becomes
                    ' "CN=Room 1\2C East,OU=Rooms,DC=contoso,DC=com".
                    Return DoADBind(Username, Password, domain, bindOptions, connectionstring, Is55)
                Catch ex As Exception
                End Try

                Try
                    connectionstring = TranslateDNPath(connectionstring)
                    Return DoADBind(Username, Password, domain, bindOptions, connectionstring, Is55)
                Catch ex As Exception
                    refEx = ex
                    Return Nothing
                End Try

            End If
            Return Nothing
        End Function

        Private Shared Function DoADBind(ByVal Username As String, ByVal password As String, ByVal domain As String, ByVal BindOptions As AuthenticationTypes, ByVal Connectionstring As String, ByVal is55 As Boolean) As DirectoryEntry
            Dim ADObject As DirectoryEntry = Nothing
            Dim AppandedUser As String = ""

            ' 5.5 binds rewrite the user into "cn=user,dc=domain,cn=admin" form. A plain name
            ' takes the domain argument, so "admin1" with domain "site1" becomes
            ' "cn=admin1,dc=site1,cn=admin".
            If is55 Then
                If Username.Contains("@") Then
                    AppandedUser = "cn=" & Username.Split("@"c)(0) & ",dc=" & Username.Split("@"c)(1) & ",cn=admin"
                ElseIf Username.Contains("/") Then
                    AppandedUser = "cn=" & Username.Split("/"c)(1) & ",dc=" & Username.Split("/"c)(0) & ",cn=admin"
                ElseIf Username.Contains("\") Then
                    AppandedUser = "cn=" & Username.Split("\"c)(1) & ",dc=" & Username.Split("\"c)(0) & ",cn=admin"
                Else
                    AppandedUser = "cn=" & Username & ",dc=" & domain & ",cn=admin"
                End If
                ' 5.5 binds use ServerBind alone, dropping Secure and ReadonlyServer.
                BindOptions = AuthenticationTypes.ServerBind
            Else
                If String.IsNullOrEmpty(domain) Then
                    AppandedUser = Username
                Else
                    AppandedUser = domain & "\" & Username
                End If
            End If

            ' With no username, or a plain username and no domain, the bind uses the current
            ' credentials and AppandedUser is not used.
            If String.IsNullOrEmpty(Username) OrElse (String.IsNullOrEmpty(domain) AndAlso Username.IndexOfAny("@\/".ToCharArray) = -1) Then
                ADObject = New DirectoryEntry(Connectionstring)
            Else
                If Not Connectionstring.StartsWith("LDAP://cn=", StringComparison.OrdinalIgnoreCase) Then
                    ADObject = New DirectoryEntry(Connectionstring, AppandedUser, password, BindOptions Or AuthenticationTypes.ServerBind)
                Else
                    ADObject = New DirectoryEntry(Connectionstring, AppandedUser, password, BindOptions)
                End If
            End If

            If Not Connectionstring.Contains("GC://") AndAlso Not is55 Then
                ' Reading NativeGuid forces the bind, so a bad path or bad credentials fail
                ' here rather than at the caller's first use. GC and 5.5 entries are returned
                ' unbound.
                Dim s = ADObject.NativeGuid
            End If

            Return ADObject
        End Function

        Private Shared Function TranslateDNPath(ByVal inputStr As String) As String
            ' Only these attribute types start an RDN; a comma followed by anything else stays
            ' inside the value.
            Dim Attributes As String = "DC|CN|OU|O|STREET|L|ST|C|UID"

            ' Each match is one RDN value, running from after "TYPE=" up to the next ",TYPE="
            ' or the end of the string. The named group precede keeps the attribute type as it
            ' was written.
            Dim DnRegEx As String = String.Format("(?<=(?:,|^)(?<precede>{0})=).+?(?:(?=,(?:{0})=)|$)", Attributes)

            Dim Server As String = ""
            Dim Port As String = ""
            Dim ConnectionType As String = ""
            Dim stringWithOutAdsPath As String = ExtractDN(inputStr, Server, Port, ConnectionType)

            Dim adsPrefix As String = ""
            If ConnectionType <> "" Then
                adsPrefix = ConnectionType & "://"
                If Server <> "" Then
                    adsPrefix = adsPrefix & Server
                    If Port <> "" Then
                        adsPrefix = adsPrefix & ":" & Port
                    End If
                    adsPrefix = adsPrefix & "/"
                End If
            End If

            Dim result As New StringBuilder("")

            Try
                Dim rx As New Regex(DnRegEx, RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
                Dim matches As MatchCollection = rx.Matches(stringWithOutAdsPath)

                Dim currToken As String
                If (matches.Count > 0) Then
                    For Each m As Match In matches
                        currToken = TranslateToken(m.Value)
                        ' An empty or unencodable value aborts the whole path with
                        ' ArgumentException.
                        If String.IsNullOrEmpty(currToken) Then
                            Throw New ArgumentException(String.Format("TranslateDNPath: invalid RDN {0}", m.Value))
                        Else
                            If (result.Length > 0) Then
                                result.Append(String.Format(",{0}={1}", m.Groups("precede").Value, currToken))
                            Else
                                result.Append(String.Format("{0}={1}", m.Groups("precede").Value, currToken))
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw (ex)
            End Try

            Return adsPrefix & result.ToString
        End Function

        Private Shared Function TranslateToken(ByVal inputStr As String) As String
            Const RESERVED_CHAR_SET As String = "[/<>;""=,+\r\n]"
            Const NO_CHANGE_PATTERN_FORBACKSLASH As String = "(?<=\\)(?<reserved>[/<>;""=,+\r\n])|(?<=\\)(?<reserved>\\)(?![/<>;""=,+\r\n])"
            Const NO_CHANGE_PATTERN As String = "(?<!\\)(?<reserved>[/<>;""=,+\r\n])|(?<reserved>\\)(?![0-9a-f]{2})"

            Dim Encoded As String

            If (inputStr Is Nothing OrElse inputStr = "") Then
                ' Empty or Nothing input gives Nothing.
                Encoded = Nothing
            Else
                ' <space> at the beginning -> \20
                If inputStr.StartsWith(" ") Then
                    inputStr = "\" & 32.ToString("X2") & inputStr.Substring(1)
                ' # at the beginning -> \23; \ at the beginning is unaffected.
                ElseIf inputStr.StartsWith("#") Then
                    inputStr = "\" & 35.ToString("X2") & inputStr.Substring(1)
                End If

                ' <space> at the end -> \20 (unless it is escaped with a \)
                If inputStr.EndsWith(" ") AndAlso Not inputStr.EndsWith("\ ") Then inputStr = inputStr.Substring(0, inputStr.Length - 1) & "\20"

                ' No reserved characters: leave it as is.
                If Regex.IsMatch(inputStr, RESERVED_CHAR_SET) = False Then Return inputStr

                Try
                    ' The first pass keeps the backslash of an already escaped character and
                    ' replaces that character with its hex code, so "a\,b" becomes "a\2Cb".
                    inputStr = EncodeTokenIntoHexByPattern(inputStr, NO_CHANGE_PATTERN_FORBACKSLASH, "reserved", True)
                    ' The second pass escapes bare reserved characters as "\" plus hex, so
                    ' "a,b" becomes "a\2Cb" and "a+b" becomes "a\2Bb". A backslash not
                    ' followed by two characters from [0-9a-f] becomes "\5C".
                    Encoded = EncodeTokenIntoHexByPattern(inputStr, NO_CHANGE_PATTERN, "reserved", False)
                Catch
                    ' Any failure yields an empty string, which TranslateDNPath rejects with
                    ' ArgumentException.
                    Encoded = String.Empty
                End Try
            End If

            Return Encoded
        End Function

        Public Shared Function ExtractDN(ByVal inputStr As String, ByRef server As String, ByRef port As String, ByRef connectionType As String) As String
            Dim Attributes As String = "CN|OU|DC|O|STREET|L|ST|C|UID"

            Dim ret As String = ""

            Dim DnRegEx As String = String.Format("(?:^(?<ConnType>LDAP|GC)://(?:(?<server>[\w!@#$%^&()-_'{{}}.~]+?)(?::(?<port>\d+))?/)?)?(?<dn>(?:{0})=.+)", Attributes)

            Dim m As Match = Regex.Match(inputStr, DnRegEx, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If (m.Success) Then
                ret = m.Groups("dn").Value
                ' The scheme is upper-cased, so "ldap" becomes "LDAP".
                If (m.Groups("ConnType").Success) Then connectionType = m.Groups("ConnType").Value.ToUpper
                If (m.Groups("server").Success) Then server = m.Groups("server").Value
                If (m.Groups("port").Success) Then port = m.Groups("port").Value
            Else
                Throw New ArgumentException("ObjectDN parameter is invalid in ExtractADSPrefix")
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Copies the text between matches and replaces each captured reserved character with
        ''' its two-digit hex code, preceded by "\" unless ignoreBackSlash is set. Captures are
        ''' single characters, so copying resumes one position past each.
        ''' </summary>
        Private Shared Function EncodeTokenIntoHexByPattern(ByVal inputStr As String, ByVal pattern As String, ByVal replGrp As String, Optional ByVal ignoreBackSlash As Boolean = True, Optional ByVal matchOptions As RegexOptions = (RegexOptions.IgnoreCase Or RegexOptions.Singleline)) As String
            Dim matches As MatchCollection = Regex.Matches(inputStr, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim retStr As New StringBuilder

            If (matches.Count > 0) Then
                Dim ConcatenatedIndex As Integer = 0
                Dim CurrentReplGrpIndex As Integer
                Dim CurrentReplGrpValue As String
                For Each m As Match In matches
                    CurrentReplGrpIndex = m.Groups(replGrp).Captures(0).Index
                    CurrentReplGrpValue = m.Groups(replGrp).Value
                    retStr.Append(inputStr.Substring(ConcatenatedIndex, CurrentReplGrpIndex - ConcatenatedIndex))
                    If ignoreBackSlash Then
                        ' Asc gives the character code; "," is 44, which becomes "2C".
                        retStr.Append(Asc(m.Groups(replGrp).Value).ToString("X2"))
                    Else
                        retStr.Append("\")
                        retStr.Append(Asc(m.Groups(replGrp).Value).ToString("X2"))
                    End If
                    ConcatenatedIndex = m.Groups(replGrp).Captures(0).Index + 1
                Next
                retStr.Append(inputStr.Substring(ConcatenatedIndex, inputStr.Length - ConcatenatedIndex))
            Else
                retStr.Append(inputStr)
            End If
            Return retStr.ToString
        End Function

        ''' <summary>
        ''' Gets DirectoryEntry classes for all the Exchange servers with the CAS role in the given site.
        ''' </summary>
        ''' <param name="configContainer">Config Container of a GC</param>
        ''' <param name="siteDN">Site DN, not full path just the DN e.g. CN=Site1,CN=Sites,CN=Configuration,DC=Contoso,DC=Com</param>
        ''' <returns>Returns the DirectoryEntry classes found for the input provided.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetCASServersForSite(ByVal configContainer As DirectoryEntry, ByVal siteDN As String) As DirectoryEntry()
            Dim CASServer As New List(Of DirectoryEntry)
            ' Bit 4 of msExchCurrentServerRoles is tested with the bitwise-AND rule, and the
            ' site DN is escaped before it is compared with msExchServerSite.
            Using searcher As DirectorySearcher = CreateDirectorySearcher(False, configContainer, SearchScope.Subtree, "(&(msexchserversite=" & EscapeFilterValue(siteDN) & ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=4))", My.Resources.Strings.DistinguishedName)
                Using src As SearchResultCollection = searcher.FindAll
                    If src Is Nothing Then Return CASServer.ToArray
                    For Each sr As SearchResult In src
                        ' sr.Path already carries the scheme and server, so the clone keeps
                        ' them and takes only the container's credentials.
                        CASServer.Add(CloneDirEntry(configContainer, sr.Path))
                    Next
                End Using
            End Using
            Return CASServer.ToArray
        End Function

#Region "DirectoryEntry Property Methods"

        Public Shared Sub SetProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal Value As Object, ByVal CommmitChanges As Boolean)
            If DE Is Nothing Then Throw New ArgumentNullException("DE")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")
            ' Nothing is rejected, so this method cannot clear an attribute.
            If Value Is Nothing Then Throw New ArgumentException("Value")

            Try
                ' Loads the current value of this one attribute before the assignment. If the
                ' targeted refresh fails, a full refresh is tried and its failure ignored, so
                ' the write still proceeds.
                If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName})
            Catch ex As Exception
                Try
                    DE.RefreshCache()
                Catch
                End Try
            End Try

            ' Replaces all existing values with Value.
            DE.Properties(PropName).Value = Value
            ' With False the change stays in the cache until a later CommitChanges, which
            ' CreateContainer relies on.
            If CommmitChanges Then DE.CommitChanges()
        End Sub

        ''' <summary>
        ''' Gets a LDAP Property of a directory entry. Nothing is returned if it is unable to get a Value.
        ''' </summary>
        ''' <param name="DE">DirectoryEntry (Required)</param>
        ''' <param name="PropName">Property Name (Required)</param>
        ''' <param name="AlwaysReturnAsArray">Forces an array to be returned, of zero Length if no value is returned (Optional)</param>
        ''' <returns>The value of the LDAP Property, or Null. Multivalued attributes are returned as an array of objects.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object
            If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")
            Dim propVal As Object

            Try
                ' Attributes not yet in the cache are loaded one at a time.
                If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName})
            Catch ex As Exception
                ' If this fallback refresh fails, the exception reaches the caller.
                DE.RefreshCache()
            End Try

            Try
                If DE.Properties.Contains(PropName) Then
                    ' Value gives the scalar for one value and an Object() for several.
                    propVal = DE.Properties(PropName).Value
                    ' A Byte() value is already an Array and is returned as is, not wrapped.
                    If AlwaysReturnAsArray AndAlso Not TypeOf propVal Is Array Then propVal = New Object() {propVal}
                Else
                    If AlwaysReturnAsArray Then
                        propVal = Array.CreateInstance(GetType(Object), 0)
                    Else : propVal = Nothing
                    End If
                End If
            Catch ex As Exception
                Try
                    DE.RefreshCache()
                Catch
                End Try
                If AlwaysReturnAsArray Then
                    propVal = Array.CreateInstance(GetType(Object), 0)
                Else : propVal = Nothing
                End If
            End Try

            Return propVal
        End Function

        ''' <summary>
        ''' Gets an LDAP Property and attempts to return the value as a Byte Array.
        ''' </summary>
        ''' <param name="DE">DirectoryEntry class object (Required)</param>
        ''' <param name="PropName">Property Name to obtain values from (Required)</param>
        ''' <param name="ReturnEmptyArrayOnFail">Return an empty array instead of NULL if the attribute is not a byte array</param>
        ''' <returns>Returns a Byte array of values</returns>
        ''' <remarks></remarks>
        Public Shared Function GetBinaryProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()
            If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")
            Dim o As Object = GetProp(DE, PropName)

            ' Only a single Byte() value passes. A multi-valued binary attribute comes back as
            ' an Object() whose first element is a Byte(), not a Byte, and so yields the empty
            ' result.
            If TypeOf (o) Is Array AndAlso o.length > 0 AndAlso TypeOf (o(0)) Is Byte Then
                ' Copies into a new array, so callers can change it without touching the
                ' cache.
                Dim tmp(o.length - 1) As Byte
                For i As Integer = 0 To CInt(o.length - 1)
                    tmp(i) = o(i)
                Next
                Return tmp
            ElseIf ReturnEmptyArrayOnFail Then
                Return New Byte() {}
            Else : Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Gets an LDAP Property and attempts to return the value as a boolean.
        ''' </summary>
        ''' <param name="DE">DirectoryEntry class which is connected to the object (Required)</param>
        ''' <param name="PropName">LDAP Property name (Required)</param>
        ''' <returns>Returns false as a default unless the LDAP Property returns as a Boolean</returns>
        ''' <remarks>Multi-Valued Issues should never occur</remarks>
        Public Shared Function GetBooleanProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As Boolean
            If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")
            Dim o As Object = GetProp(DE, PropName)

            ' Missing or non-Boolean values give False, since Nothing converts to False.
            If TypeOf (o) Is Boolean Then
                Return CType(o, Boolean)
            Else : Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Gets a LDAP Property and attempts to return the object as a Int32
        ''' </summary>
        ''' <param name="DE">Directory entry class which is connected to the object (Required)</param>
        ''' <param name="PropName">LDAP Property (Required)</param>
        ''' <returns>Returns Zero (0) as default, or a Int32 value is returned</returns>
        ''' <remarks></remarks>
        Public Shared Function GetInt32Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As Int32
            ' Zero stands for missing, non-numeric and unparseable values alike.
            GetInt32Prop = Nothing

            If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
            If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")
            Dim o As Object = GetProp(DE, PropName)

            If TypeOf (o) Is Int32 Then
                Return CType(o, Int32)
            ElseIf TypeOf (o) Is String Then
                Dim i As Int32
                If Int32.TryParse(o, i) Then
                    Return i
                Else : Return Nothing
                End If
            Else : Return Nothing
            End If
        End Function

#End Region

    End Class

    ''' <summary>
    ''' This class houses methods which are based on the use of the common class but are asigned by a developer as to their actual usage.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Utilities

        ''' <summary>
        ''' Matches "xx=value" pieces with attribute types of one or two letters. A value runs
        ''' through characters U+0020 to U+00FF until a comma that starts another such type; any
        ''' character outside that range ends the match.
        ''' </summary>
        Private Shared rxDN As New Regex("[a-z]{1,2}=(?:[ -ÿ](?!,[a-z]{1,2}=))*[ -ÿ]", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        ''' <summary>
        ''' This method removes all values other than the OU and Primary Org to get the site down to its bare detailes.
        ''' </summary>
        ''' <param name="dn">DN to be stripped of all ou's</param>
        ''' <returns>The site OU with the Primary Organization if it is provided</returns>
        ''' <remarks>This does not support X500 Path Structures.</remarks>
        Public Shared Function GetSiteDn(ByVal dn As String) As String
            ' Anchored at the end, so the DN must finish with "ou=...,o=...". The result is
            ' lower-cased and trimmed: "cn=Recipients,ou=Site A,o=Org" gives "ou=site
            ' a,o=org", and no match gives "".
            Const RegExBase As String = "ou=(?<Site>[ -ÿ]+?),o=(?<org>[ -ÿ]+)$"
            Const rxOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Dim sb As New StringBuilder

            Dim m As Match = Regex.Match(dn, RegExBase, rxOptions)
            If m.Success Then
                sb.Append("ou=")
                sb.Append(m.Groups("Site").Value.ToLower.Trim)
                sb.Append(",o=")
                sb.Append(m.Groups("org").Value.ToLower.Trim)
            End If

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Gets a directory Property value (Configuration,Schema,defaultnamingcontext)
        ''' </summary>
        ''' <param name="DC">Domain Controller - FQDN is preferred</param>
        ''' <param name="contextName">Naming context name requested -> an empty string is always returned when the contextName is not present </param>
        ''' <param name="Port">Port to bind to usually 389 as a default value</param>
        ''' <param name="Username">Network Username (Only provide this if you are not logged on with the credentials)</param>
        ''' <param name="password">Network Password (Only provide this if you are not logged in with the Users credentials)</param>
        ''' <param name="domain">Domain as netbios</param>
        ''' <returns>Returns a String Value for the context name</returns>
        ''' <remarks></remarks>
        Public Shared Function GetNamingContextFromRootDse(ByVal DC As String, ByVal contextName As String, Optional ByVal Port As Integer = 389, Optional ByVal Username As String = "", Optional ByVal password As String = "", Optional ByVal domain As String = "") As String
            If DC = String.Empty Then Throw New ArgumentNullException("DC")

            Using de As System.DirectoryServices.DirectoryEntry = LDAP.Common.GetAdObject("LDAP://" & DC & ":" & Port.ToString & "/RootDse", domain, Username, password)
                If de Is Nothing Then Throw New ActiveDirectoryOperationException("Unable to bind to the RootDSE of " & DC & ".")
                If de.Properties.Contains(contextName) Then
                    Return CType(de.Properties(contextName).Value, String)
                Else : Return String.Empty
                End If
            End Using
        End Function

        ''' <summary>
        ''' Gets the Config Naming Context from the RootDSE
        ''' </summary>
        ''' <param name="DC">Domain Controller - Provide the FQDN for fastest lookup</param>
        ''' <param name="Port">Port to bind too [usually 389]</param>
        ''' <param name="Username">UserName to bind too - users current credentials are used if not specified</param>
        ''' <param name="password">Password - required if username is specified</param>
        ''' <param name="domain">Domain to bind to - required if username is specified</param>
        ''' <returns>Returns the path to the configuration per the RootDSE Properties attribute.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetConfigNamingContextDn(ByVal DC As String, Optional ByVal Port As Integer = 389, Optional ByVal Username As String = "", Optional ByVal password As String = "", Optional ByVal domain As String = "") As String
            If DC = String.Empty Then Throw New ArgumentNullException("DC")
            Return GetNamingContextFromRootDse(DC, "configurationNamingContext", Port, Username, password, domain)
        End Function

#Region "Proxy Address Methods"

        ''' <summary>
        ''' Gets the proxy addresses of an object.
        ''' </summary>
        ''' <param name="DirEntry">DirectoryEntry class of the object</param>
        ''' <param name="Is55Object">5.5 Object or X500 it doesn't use ProxyAddresses</param>
        ''' <param name="AdditionalAddressToSearch">This address is added if not present(Optional)</param>
        ''' <returns>All proxy addresses of the object as an Array of strings</returns>
        ''' <remarks></remarks>
        Public Shared Function GetProxyAddressesFromDirEntry(ByVal DirEntry As System.DirectoryServices.DirectoryEntry, Optional ByVal Is55Object As Boolean = False, Optional ByVal AdditionalAddressToSearch As String = "") As String()
            If DirEntry Is Nothing Then Return New String() {}

            ' For non-5.5 objects an absent proxyAddresses returns an empty array, and
            ' AdditionalAddressToSearch is not added in that case.
            If Not Is55Object AndAlso LDAP.Common.GetStringProp(DirEntry, My.Resources.Strings.ProxyAddresses) = "" Then
                Return New String() {}
            Else
                Try
                    Dim ProxyAddresses As New List(Of String)

                    If Not Is55Object Then
                        ' Copy each proxy address line to the list of strings.
                        For Each Address In LDAP.Common.GetStringProp(DirEntry, My.Resources.Strings.ProxyAddresses).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                            ProxyAddresses.Add(Address)
                        Next
                    Else
                        If LDAP.Common.GetStringProp(DirEntry, "otherMailbox", vbCr) <> "" Then
                            For Each proxyAddress As String In LDAP.Common.GetStringProp(DirEntry, "otherMailbox", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                                ' otherMailbox entries have the form "type$address", and
                                ' entries without "$" are skipped.
                                If proxyAddress.Contains("$") Then
                                    Dim segments As String() = proxyAddress.Split("$".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                                    Dim convertedAddress As String = String.Empty
                                    For i = 0 To segments.Length - 1
                                        If i = 1 Then convertedAddress = convertedAddress & ":"
                                        ' Only the first "$" becomes ":", so "X500$/o=Org$x"
                                        ' gives "X500:/o=Org$x". Empty segments are dropped by
                                        ' the split, so "A$$B" gives "A:B".
                                        If i > 1 Then convertedAddress = convertedAddress & "$" & segments(i) Else convertedAddress = convertedAddress & segments(i)
                                    Next
                                    ProxyAddresses.Add(convertedAddress)
                                End If
                            Next
                        End If

                        ' Added with upper-case "SMTP:", the primary-address form.
                        If LDAP.Common.GetStringProp(DirEntry, "rfc822Mailbox") <> "" Then ProxyAddresses.Add("SMTP:" & LDAP.Common.GetStringProp(DirEntry, "rfc822Mailbox"))
                        If LDAP.Common.GetStringProp(DirEntry, "textEncodedORaddress") <> "" Then ProxyAddresses.Add("X400:" & LDAP.Common.GetStringProp(DirEntry, "textEncodedORaddress"))

                    End If

                    ' The comparison is case-sensitive, so a copy with different casing is
                    ' still added.
                    If AdditionalAddressToSearch <> String.Empty AndAlso Not ProxyAddresses.Contains(AdditionalAddressToSearch) Then ProxyAddresses.Add(AdditionalAddressToSearch)

                    Return ProxyAddresses.ToArray
                Catch
                    ' Any failure gives an empty array.
                    Return New String() {}
                End Try
            End If
        End Function


#End Region

#Region "Extension Attributes"

        ''' <summary>
        ''' Builds an String array of all Exchange Extension Attributes
        ''' </summary>
        ''' <param name="DE">Required Parameter Directory Entry (proper object)</param>
        ''' <param name="Is55">Not used.</param>
        ''' <returns>Returns a String Array of 15 values</returns>
        ''' <remarks></remarks>
        Public Shared Function GetExtensionAttributesFromDirEntry(ByVal DE As System.DirectoryServices.DirectoryEntry, Optional ByVal Is55 As Boolean = False) As String()
            ' Slots 0 to 14 hold extensionAttribute1 to extensionAttribute15. Unset attributes
            ' leave Nothing in their slot; only a read error stores "".
            Dim retVal(14) As String
            Dim lowerLimit As Int32 = 1

            Do
                Try
                    If LDAP.Common.GetStringProp(DE, "extensionAttribute" & lowerLimit.ToString) <> "" Then
                        retVal(lowerLimit - 1) = LDAP.Common.GetStringProp(DE, "extensionAttribute" & lowerLimit.ToString)
                    End If
                Catch ex As Exception
                    retVal(lowerLimit - 1) = ""
                End Try
                lowerLimit += 1
            Loop Until lowerLimit > 15

            Return retVal
        End Function

#End Region

#Region "Utility Properties"

        ''' <summary>
        ''' This method determines if a Distinquished name is already used/exists
        ''' </summary>
        ''' <param name="de">System.DirectoryServices.DirectoryEntry Object for the container (required)</param>
        ''' <param name="ObjectCN">The proposed CN</param>
        ''' <returns>Boolean value, if an object exists a value of true is returned</returns>
        ''' <remarks>Uses Native Methods to determine if a Common Name is already assigned.</remarks>
        Public Shared Function DoesObjectExistInContainer(ByVal de As System.DirectoryServices.DirectoryEntry, ByVal ObjectCN As String) As Boolean
            If de Is Nothing Then Throw New ArgumentException("DE")
            If ObjectCN = String.Empty Then Throw New ArgumentException("ObjectCN")
            ' "cn=" is prefixed unless already present, so both "Name" and "CN=Name" work.
            If Not ObjectCN.StartsWith("cn=", StringComparison.InvariantCultureIgnoreCase) Then
                ObjectCN = "cn=" & ObjectCN
            End If

            Try
                ' Find throws rather than returning Nothing when the child is absent. The one
                ' COM error pair tested below counts as absent, and every other error is
                ' rethrown.
                If de.Children.Find(ObjectCN) IsNot Nothing Then
                    Return True
                Else : Return False
                End If
            Catch ex As DirectoryServicesCOMException
                If ex.ErrorCode = -2147016656 AndAlso ex.ExtendedError = 8333 Then Return False
                Throw (ex)
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function

        ''' <summary>
        ''' This method tests a DirectoryEntry to see if it accepts new objects. It is faily CPU intensive since it attempts a write
        ''' </summary>
        ''' <param name="De">DirectoryEntry to test write permissions on</param>
        ''' <param name="Is55">Optional Parameter, default is false. Assuming the object is a 5.5 object which requires a different write test</param>
        ''' <returns>Returns true of false if the object can accept new child objects.</returns>
        ''' <remarks></remarks>
        Public Shared Function VerifyWriteContainer(ByVal De As DirectoryEntry, Optional ByVal Is55 As Boolean = False) As Boolean
            ' A fresh GUID name keeps the probe from colliding with an existing child.
            Dim CNToCheck As String = "cn=" & System.Guid.NewGuid.ToString
            Dim DE2 As DirectoryEntry = Nothing

            Try
                If Is55 Then
                    DE2 = De.Children.Add(CNToCheck, "Remote-Address")
                    DE2.Properties("uid").Value = System.Guid.NewGuid.ToString
                    DE2.Properties("Target-Address").Value = System.Guid.NewGuid.ToString.Replace("-", "").Replace("{", "").Replace("}", "") & "@ellerix.com"
                Else
                    DE2 = De.Children.Add(CNToCheck, "container")
                End If
                ' This commit creates the object, which is the write being tested.
                DE2.CommitChanges()

                De.Children.Remove(DE2)
                De.CommitChanges()
                DE2.Dispose()

                ' Any failure returns False, including one while removing the probe after it
                ' was committed, in which case the probe stays in the container.
                Return True
            Catch ex As Exception
                If DE2 IsNot Nothing Then DE2.Dispose()
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This method tests a DirectoryEntry to see if it accepts new objects. It is fairly CPU intensive since it attempts a wirte.
        ''' </summary>
        ''' <param name="ContainerPath">String path to be used as an ADS Path</param>
        ''' <param name="UserName">Optional Paramter, but if you set it Domain must have a value. Name of the user, can be in UPN or DOMAIN\User form</param>
        ''' <param name="domain">Optional Parameter AD or LDS Domain name. Required Parameter only if using the Domain\User Logon</param>
        ''' <param name="Password">Optional Parameter, Password to be used to bind to Active directory.</param>
        ''' <param name="Is55">Optional Paramter, for Domains which contain pre XA and/or 5.5 servers reqires the object to be bound by the 5.5 attributes.[Default Value = False] </param>
        ''' <returns>Returns True or False depending on whether you have write access to the object</returns>
        ''' <remarks></remarks>
        Public Shared Function VerifyWriteContainer(ByVal ContainerPath As String, Optional ByVal UserName As String = "", Optional ByVal domain As String = "", Optional ByVal Password As String = "", Optional ByVal Is55 As Boolean = False) As Boolean
            Dim retBool As Boolean = False

            If ContainerPath <> String.Empty Then
                If Not ContainerPath.StartsWith("LDAP://") Then
                    ContainerPath = "LDAP://" & ContainerPath
                End If

                Dim DE As DirectoryEntry = Nothing
                Dim AppandedUser As String = String.Empty

                If UserName <> String.Empty Then
                    Try
                        ' GetAdObject returns Nothing on failure rather than throwing, and
                        ' Nothing gives False below.
                        DE = LDAP.Common.GetAdObject(ContainerPath, domain, UserName, Password, Is55)
                    Catch ex As Exception
                        Return retBool
                    End Try
                Else
                    Try
                        DE = New DirectoryEntry(ContainerPath)
                        ' Reading NativeGuid forces the bind, so an unreachable path returns
                        ' False here.
                        DE.NativeGuid.ToString()
                    Catch ex As Exception
                        Return retBool
                    End Try
                End If

                If DE IsNot Nothing Then
                    retBool = VerifyWriteContainer(DE, Is55)
                    DE.Dispose()
                End If
            End If

            Return retBool
        End Function

        ''' <summary>
        ''' Gets the Display Name from the distinguised name provided
        ''' </summary>
        ''' <param name="adObjectPath">Distinguised name</param>
        ''' <param name="gc">Required - search context</param>
        ''' <returns>Returns the Display name or a blank string if any error is thrown by the search</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDisplayNameFromDN(ByVal adObjectPath As String, ByVal gc As GlobalCatalog) As String
            Dim displayName As String = String.Empty

            If Not adObjectPath = String.Empty AndAlso Not gc Is Nothing Then
                Try
                    Using searcher As DirectorySearcher = gc.GetDirectorySearcher, searchRoot As DirectoryEntry = searcher.SearchRoot
                        Dim matchingObject As SearchResult = Nothing

                        searcher.PropertiesToLoad.Add("DisplayName")
                        searcher.SearchScope = SearchScope.Subtree
                        searcher.PageSize = 99
                        searcher.ReferralChasing = ReferralChasingOption.External
                        ' The DN is escaped before it goes into the filter.
                        searcher.Filter = "(distinguishedName=" & LDAP.Common.EscapeFilterValue(adObjectPath) & ")"
                        matchingObject = searcher.FindOne

                        ' Was a search result found?
                        If matchingObject IsNot Nothing Then
                            ' An object without DisplayName throws here, and the catch returns "".
                            displayName = matchingObject.Properties("DisplayName")(0).ToString()
                        End If
                    End Using
                Catch ex As Exception
                End Try
            End If

            Return displayName
        End Function

        ''' <summary>
        ''' Converts a Distinguised name to an X500 format string
        ''' </summary>
        ''' <param name="DN">Distinguised name E.g. CN=XXX,OU=XXX,O=XXX</param>
        ''' <returns>X500 DN Fomated string. E.g. "/o=First Organization/ou=Site/cn=Recipients/cn=&lt;user defined&gt;"</returns>
        ''' <remarks></remarks>
        Public Shared Function ConvertDNtoX500(ByVal DN As String) As String
            Dim sb As New StringBuilder
            ' RDNs are prepended, reversing their order: "CN=Recipients,OU=Site,O=Org" gives
            ' "/O=Org/OU=Site/CN=Recipients".
            For Each m As Match In rxDN.Matches(DN)
                If m.Value.EndsWith("""") Then
                    Dim tmp() As String = m.Value.Split("=".ToCharArray, 2)
                    ' A quoted value has its quotes stripped, so CN="A B" gives /CN=A B.
                    sb.Insert(0, "/" & tmp(0) & "=" & tmp(1).Trim(""""c))
                Else
                    sb.Insert(0, "/" & m.Value)
                End If
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Attempts to remove any illegal Email Prefix values from the string provided, replacing them with the string provided in defaultChar
        ''' </summary>
        ''' <param name="inputStr">String to be cleaned, must not be null</param>
        ''' <param name="onError">Receives the error text, and null will always be returned if this is set</param>
        ''' <param name="defaultChar">The replacement for any illegal characters</param>
        ''' <returns>Returns the cleaned up version of the Email prefix</returns>
        ''' <remarks></remarks>
        Public Shared Function CleanMailAlias(ByVal inputStr As String, Optional ByRef onError As String = Nothing, Optional ByVal defaultChar As String = "a") As String
            ' Input longer than 64 characters returns Nothing and sets onError; otherwise
            ' onError is left as passed. Nothing as input throws.
            If inputStr.Length > 64 Then
                onError = "Mail Alias is more than 64 characters"
                Return Nothing
            Else
                'prefix: Illegal characters include: SPACE ( ) < > @ , ; : \ " [ ] or any character whose ACSII code is less than 33 or greater than 126. Illegal at start and end: .
                Dim RegExPrefix As String = "(?:(?:[^A-Za-z_0-9!#$%&'*+.\-/=?^_`{|}~¡-ÿ])+?)|^\.|\.$"
                ' Each disallowed character is replaced on its own, as is a leading or
                ' trailing dot. With the default "a", "a b." becomes "aaba". Characters from ¡
                ' to ÿ are allowed.
                Return Regex.Replace(inputStr, RegExPrefix, defaultChar, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
        End Function

        ''' <summary>
        ''' Prints all the AD attributes and Values provided from a Directory Entry Class.
        ''' </summary>
        ''' <param name="DE"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function DirPropsToString(ByVal DE As System.DirectoryServices.DirectoryEntry) As String
            Dim sb As New System.Text.StringBuilder
            Try
                ' A refresh failure is ignored, and names come from whatever is cached.
                DE.RefreshCache()
            Catch ex As Exception
            End Try

            Dim propNames As New List(Of String)

            For Each s As String In DE.Properties.PropertyNames
                ' Names are upper-cased so Sort orders them regardless of case.
                propNames.Add(s.ToUpper)
            Next

            ' PROXYADDRESSES is always listed, so the report shows "<not set>" when it is
            ' absent.
            If Not propNames.Contains("PROXYADDRESSES") Then propNames.Add("PROXYADDRESSES")
            propNames.Sort()


            For Each pName As String In propNames
                Try
                    Dim o As Object = LDAP.Common.GetProp(DE, pName)

                    If o Is Nothing Then
                        sb.AppendLine().AppendLine().Append(pName & ": <not set>")
                    ElseIf TypeOf (o) Is System.Array Then
                        If CType(o, System.Array).Length = 1 Then
                            sb.AppendLine().AppendLine().Append(pName & ": ")
                            ' DateTime is tested before ValueType because DateTime is itself a
                            ' value type.
                            If TypeOf (o(0)) Is DateTime Then
                                Try
                                    sb.Append(CType(o(0), Date).ToString("f"))
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(o(0)) & ", not representable as string>")
                                End Try
                            ElseIf TypeOf (o(0)) Is System.ValueType Then
                                Try
                                    sb.AppendLine().Append(New String(" "c, pName.Length) & ": " & o(0).ToString)
                                Catch ex As Exception
                                    sb.AppendLine().Append(New String(" "c, pName.Length) & ": <property type, " & TypeName(o(0)) & ", is not representable as string")
                                End Try
                            ElseIf TypeOf (o(0)) Is String Then
                                Try
                                    sb.Append(o(0))
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(o(0)) & ", not representable as string>")
                                End Try
                            ElseIf TypeOf (o(0)) Is Int32 OrElse TypeOf (o(0)) Is Int64 OrElse TypeOf (o(0)) Is Single OrElse TypeOf (o(0)) Is Double OrElse TypeOf (o(0)) Is Int16 OrElse TypeOf (o(0)) Is UInt32 OrElse TypeOf (o(0)) Is UInt64 OrElse TypeOf (o(0)) Is UInt16 OrElse TypeOf (o(0)) Is Byte OrElse TypeOf (o(0)) Is SByte Then
                                Try
                                    sb.Append(o(0).ToString)
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(o(0)) & ", not representable as string>")
                                End Try
                            ElseIf o(0) Is Nothing Then
                                sb.Append("<not set>")
                            Else
                                sb.Append("<property type, " & TypeName(o(0)) & ", not representable as string>")
                            End If
                        ElseIf CType(o, System.Array).Length = 0 Then
                            sb.Append("<not set>")
                        Else
                            sb.AppendLine().AppendLine().Append(pName & ":...")
                            For Each val As Object In CType(o, System.Array)
                                If TypeOf (val) Is DateTime Then
                                    Try
                                        sb.Append(CType(val, Date).ToString("f"))
                                    Catch ex As Exception
                                        sb.Append("<property type, " & TypeName(val) & ", not representable as string>")
                                    End Try
                                ElseIf TypeOf (val) Is Byte Then
                                    ' Bytes of a binary value print as hex, so {1, 255} gives
                                    ' "01,FF,".
                                    sb.Append(CType(val, Byte).ToString("X2") & ",")
                                ElseIf TypeOf (val) Is System.ValueType Then
                                    Try
                                        sb.AppendLine().Append(New String(" "c, pName.Length) & ": " & val.ToString)
                                    Catch ex As Exception
                                        sb.AppendLine().Append(New String(" "c, pName.Length) & ": <property type, " & TypeName(val) & ", not representable as string")
                                    End Try
                                ElseIf TypeOf (val) Is String Then
                                    Try
                                        sb.AppendLine().Append(New String(" "c, pName.Length) & ": " & val)
                                    Catch ex As Exception
                                        sb.Append("<property type, " & TypeName(val) & ", not representable as string>")
                                    End Try
                                ElseIf TypeOf (val) Is Int32 OrElse TypeOf (val) Is Int64 OrElse TypeOf (val) Is Single OrElse TypeOf (val) Is Double OrElse TypeOf (val) Is Int16 OrElse TypeOf (val) Is UInt32 OrElse TypeOf (val) Is UInt64 OrElse TypeOf (val) Is UInt16 Then
                                    Try
                                        sb.AppendLine().Append(New String(" "c, pName.Length) & ": " & val.ToString)
                                    Catch ex As Exception
                                        sb.Append("<property type, " & TypeName(val) & ", not representable as string>")
                                    End Try
                                ElseIf val Is Nothing Then
                                    sb.Append("<not set>")
                                Else
                                    Try
                                        sb.AppendLine().Append(New String(" "c, pName.Length) & ": <property type not representable as string>")
                                    Catch ex As Exception
                                        sb.Append("<property type, " & TypeName(val) & ", not representable as string>")
                                    End Try
                                End If
                            Next
                        End If
                    Else
                        sb.AppendLine().AppendLine().Append(pName & ": ")
                        If TypeOf (o) Is DateTime Then
                            Try
                                sb.Append(CType(o, Date).ToString("f"))
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(o) & ", not representable as string>")
                            End Try
                        ElseIf TypeOf (o) Is System.ValueType Then
                            Try
                                sb.Append(": " & o.ToString)
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(o) & ", not representable as string")
                            End Try
                        ElseIf TypeOf (o) Is String Then
                            sb.Append(o)
                        ElseIf TypeOf (o) Is Int32 OrElse TypeOf (o) Is Int64 OrElse TypeOf (o) Is Single OrElse TypeOf (o) Is Double OrElse TypeOf (o) Is Int16 OrElse TypeOf (o) Is UInt32 OrElse TypeOf (o) Is UInt64 OrElse TypeOf (o) Is UInt16 OrElse TypeOf (o) Is Byte OrElse TypeOf (o) Is SByte Then
                            Try
                                sb.Append(o.ToString)
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(o) & ", not representable as string>")
                            End Try
                        ElseIf o Is Nothing Then
                            sb.Append("<not set>")
                        Else
                            Try
                                sb.Append("<property type not representable as string>")
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(o) & ", not representable as string>")
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    sb.AppendLine().AppendLine().Append(pName & ": <unable to get value>")
                End Try
            Next

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Tests whether the most specific object class of a search result matches the class name given.
        ''' </summary>
        ''' <param name="SR">SearchResult class to test must not be null</param>
        ''' <param name="objectClassName">Name of the Object Class to test for, must not be null</param>
        ''' <param name="IgnoreCase">Optional parameter, Default Value = true.[Sets the Case test for value]</param>
        ''' <returns>Returns a true or false value on whether the class matches</returns>
        ''' <remarks></remarks>
        Public Shared Function ObjectBelongsToThisClass(ByVal SR As System.DirectoryServices.SearchResult, ByVal objectClassName As String, Optional ByVal IgnoreCase As Boolean = True) As Boolean
            If SR Is Nothing Then Throw New ArgumentNullException("SR")
            If String.IsNullOrEmpty(objectClassName) Then Throw New ArgumentNullException("objectClassName")

            ' The last objectClass value is taken as the most specific class. The search must
            ' have loaded objectclass; otherwise the count is 0 and index -1 throws.
            Dim v As String = CType(SR.Properties("objectclass")(SR.Properties("objectclass").Count - 1), String)
            If (IgnoreCase AndAlso v.Equals(objectClassName, StringComparison.CurrentCultureIgnoreCase)) OrElse (Not IgnoreCase AndAlso v.Equals(objectClassName)) Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

    End Class

#End Region

End Class


#End Region
