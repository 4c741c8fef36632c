' Finds global catalog servers and domain controllers in an Active Directory forest by searching
' the configuration partition for nTDSDSA objects and returning a DirectoryEntry for each matching
' server. The domain-scoped searches keep only servers whose serverReference falls directly in the
' caller's domain. They record every host they see as a value under a per-user registry key for
' that domain, and a value whose data starts with "preferred" marks a preferred host. They order
' results through a SortedDictionary whose key prefix puts preferred hosts first, then same-site
' hosts, then the rest. The credential overloads read ConfigurationNamingContext from RootDSE,
' bind to that partition and delegate, and the GetFirst methods return the first entry that
' answers a RefreshCache.
Imports System.IO
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports System.Collections.Generic
Imports System.Net
Imports System.DirectoryServices.ActiveDirectory
Imports System.Text

Public Class ActiveDirectory
    ''' <summary>
    ''' Opened once per process under HKCU with read/write access and shared by every call. Each
    ''' domain gets a subkey named by its defaultNamingContext, holding the OnlyUsePreferredGCs and
    ''' OnlyUsePreferredDCs switches plus one string value per discovered host name.
    ''' </summary>
    Private Shared rkLdap As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control\GlobalCatalogOverrides", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
    Public Shared Function GetGCsInDomain(ByVal SortSameSiteAtTopOfList As Boolean, ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim GClist As New List(Of System.DirectoryServices.DirectoryEntry)
        ' Keys are "prefix:host" and sort ordinally ignoring case, so "preferred…" (p) precedes
        ' "samesite:" (s), which precedes "unordered:" (u). Within a group, hosts sort by name.
        ' For example, "preferred:b.x", "samesite:a.x" and "unordered:c.x" come out in that order.
        Dim GCtable As New SortedDictionary(Of String, System.DirectoryServices.DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
        Dim SameSuffix As String = ""
        Dim DomainPath As String = ""
        Dim rkAD As Microsoft.Win32.RegistryKey
        ' Stays False unless the domain's registry key already holds at least one value whose data
        ' starts with "preferred".
        Dim OnlyUsePreferredGCs As Boolean = False
        Dim tmpDirEntry As DirectoryEntry
        '// Create read the current registry setting for the domain.
        Using RootDSE = Common.CloneDirEntry(Entry, "/RootDSE", "")
            Dim dsServiceName As String = Common.GetStringProp(RootDSE, "dsServiceName", vbCr)
            DomainPath = Common.GetStringProp(RootDSE, "defaultNamingContext", vbCr)
            ' The subkey name is the domain DN, for example "DC=x,DC=y", and it is created if it
            ' does not exist yet.
            rkAD = rkLdap.CreateSubKey(DomainPath, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            '// Create the DWORD regitsry key to enable us to specify the preferred GCs
            '// the value is 0 by default to enable 
            If rkAD.GetValue("OnlyUsePreferredGCs") Is Nothing Then
                ' Seeded as DWORD 0 so the switch is present for editing; with 0, preferred hosts
                ' are only sorted first and the others are still returned.
                rkAD.SetValue("OnlyUsePreferredGCs", 0)
            End If
            Dim intPrefferedGCs As Integer = 0
            For Each key In rkAD.GetValueNames
                ' GetValue with a default of "" lets missing values compare safely. A DWORD such
                ' as the switch turns into "0" and never counts as preferred.
                If rkAD.GetValue(key, "").ToString.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                    intPrefferedGCs += 1
                End If
            Next
            ' The switch only takes effect once a preferred host exists, so setting it to 1 with
            ' nothing marked cannot empty the result.
            If intPrefferedGCs > 0 Then
                OnlyUsePreferredGCs = CBool(rkAD.GetValue("OnlyUsePreferredGCs", 0))
            End If
            
            If SortSameSiteAtTopOfList Then
                ' This finds the caller's site from dsServiceName. For "CN=NTDS
                ' Settings,CN=DC1,CN=Servers,CN=SiteA,CN=Sites,CN=Configuration,DC=x,DC=y" the
                ' pieces dequeued up to "Sites" leave siteName = "SiteA". SameSuffix then becomes
                ' "cn=SiteA,cn=Sites,cn=Configuration,DC=x,DC=y".
                Dim dsiSplit As New Queue(Of String)(Microsoft.VisualBasic.Split(dsServiceName, ",cn=", , CompareMethod.Text))
                Dim siteName As String = ""
                ' dsServiceName must contain a "Sites" component; otherwise the queue runs empty
                ' and Peek throws InvalidOperationException.
                Do Until dsiSplit.Peek.Equals("sites", StringComparison.OrdinalIgnoreCase)
                    siteName = dsiSplit.Dequeue
                Loop
                SameSuffix = "cn=" & siteName & ",cn=" & String.Join(",cn=", dsiSplit.ToArray)
            End If

        End Using
        ' The configuration container is the search root for nTDSDSA objects and is disposed only
        ' after the search finishes.
        tmpDirEntry = Common.GetConfigContainer(Entry, "")
        ' The 1.2.840.113556.1.4.803 bitwise-AND matching rule keeps nTDSDSA objects whose options
        ' has bit 1 set, the global catalog flag.
        Using ADDSSchCon = Common.CreateDirectorySearcher(False, tmpDirEntry, DirectoryServices.SearchScope.Subtree, "(&(objectCategory=nTDSDSA)(options:1.2.840.113556.1.4.803:=1))", New String() {})
            Using DSAs = ADDSSchCon.FindAll
                For Each dsa As SearchResult In DSAs
                    Using DSADirEntry = dsa.GetDirectoryEntry()
                        ' The parent of the NTDS Settings object is the server object, which holds
                        ' serverReference and dnsHostName.
                        Using serverobject = DSADirEntry.Parent
                            Dim serverRef As String = Common.GetStringProp(serverobject, "serverReference", vbCr)
                            ' The server is kept only when the domain DN begins at the first "dc="
                            ' in serverReference. "CN=DC1,OU=Domain Controllers,DC=x,DC=y" against
                            ' "DC=x,DC=y" gives equal indexes and is kept. A child domain
                            ' "…,DC=c,DC=x,DC=y" finds the domain DN later and is skipped, and an
                            ' absent domain DN gives -1 and is skipped too.
                            If ((serverRef.IndexOf(DomainPath, StringComparison.OrdinalIgnoreCase)) <> (serverRef.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))) Then
                                Continue For
                            End If
                            Dim dnshostname As String = Common.GetStringProp(serverobject, "dnsHostName", vbCr)
                            ' The registry value named after the host; CStr leaves Nothing when no
                            ' such value exists, which marks a host seen for the first time.
                            Dim RegHost = CStr(rkAD.GetValue(dnshostname))
                            If RegHost Is Nothing OrElse Not RegHost.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                If RegHost Is Nothing Then
                                    ' New hosts are written with empty data, which is not
                                    ' preferred. Changing the data to start with "preferred" later
                                    ' promotes that host on subsequent calls.
                                    rkAD.SetValue(dnshostname, "", Microsoft.Win32.RegistryValueKind.String)
                                End If
                                ' In preferred-only mode, non-preferred hosts are still recorded
                                ' above but left out of the result.
                                If OnlyUsePreferredGCs Then
                                    Continue For
                                End If
                                ' dsa.Path is the NTDS Settings object's full path, so it ends
                                ' with SameSuffix only for servers in the caller's site. When
                                ' sorting is off, every non-preferred host goes under
                                ' "unordered:".
                                If SortSameSiteAtTopOfList AndAlso dsa.Path.EndsWith(SameSuffix, StringComparison.OrdinalIgnoreCase) Then 'same Metro location group as this device
                                    ' A repeated dnsHostName is reported as DuplicateNameException
                                    ' with the serverReference, rather than the ArgumentException
                                    ' that Add would raise.
                                    If GCtable.ContainsKey("samesite:" & dnshostname) Then Throw New DuplicateNameException("The dnsHostName '" & dnshostname & "' from '" & serverRef & "' already exists in the GC list being build.  This represents a configuration issue in the environment that must be addressed.")
                                    GCtable.Add("samesite:" & dnshostname, Common.CloneDirEntry(Entry, "GC://" & dnshostname, ""))
                                Else 'all the rest of the DCs keeping in mind that - I will be using this for the near term
                                    If GCtable.ContainsKey("unordered:" & dnshostname) Then Throw New DuplicateNameException("The dnsHostName '" & dnshostname & "' from '" & serverRef & "' already exists in the GC list being build.  This represents a configuration issue in the environment that must be addressed.")
                                    GCtable.Add("unordered:" & dnshostname, Common.CloneDirEntry(Entry, "GC://" & dnshostname, ""))
                                End If
                            Else
                                If RegHost.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                    If GCtable.ContainsKey(RegHost & ":" & dnshostname) Then Throw New DuplicateNameException("The dnsHostName '" & dnshostname & "' from '" & serverRef & "' already exists in the GC list being build.  This represents a configuration issue in the environment that must be addressed.")
                                    ' The registry data itself becomes the prefix, so data such as
                                    ' "preferred1" and "preferred2" give an explicit order among
                                    ' preferred hosts.
                                    GCtable.Add(RegHost & ":" & dnshostname, Common.CloneDirEntry(Entry, "GC://" & dnshostname, ""))
                                End If
                            End If
                        End Using
                    End Using
                Next
            End Using
        End Using
        tmpDirEntry.Dispose()
        rkAD.Close()
        ' Values are copied in sorted key order; with no match the result is a zero-length array,
        ' not Nothing.
        Dim tmpArray() As DirectoryEntry = CType(Array.CreateInstance(GetType(DirectoryEntry), GCtable.Count), DirectoryEntry())
        GCtable.Values.CopyTo(tmpArray, 0)
        Return tmpArray
    End Function
    ''' <summary>
    ''' Binds with explicit credentials and a port, defaulting to 389 with Secure and ServerBind,
    ''' then delegates to the DirectoryEntry overload with the configuration partition as Entry.
    ''' </summary>
    Shared Function GetGCsInDomain(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByVal SortSameSiteAtTopOfList As Boolean = True) As DirectoryEntry()
        Dim GClist As New List(Of System.DirectoryServices.DirectoryEntry)
        Dim dseRoot As DirectoryEntry
        Dim cfgPath As String
        Dim cred4login As String = ""
        ' A UserName with "@" or "\" after its first character is used as is. Otherwise a Domain
        ' containing "\" after its first character is used alone, and anything else becomes
        ' "Domain\UserName", for example "corp" and "svc" giving "corp\svc".
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            cred4login = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            cred4login = cred.Domain
        Else
            cred4login = cred.Domain & "\" & cred.UserName
        End If
        ' The first bind only reads ConfigurationNamingContext from RootDSE on the given server
        ' and port; it is closed before the second bind.
        dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", cred4login, cred.Password, authtype)
        cfgPath = Common.GetStringProp(dseRoot, "ConfigurationNamingContext", vbCr)
        dseRoot.Close()
        Try
            dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & cfgPath, cred4login, cred.Password, authtype)
            Return GetGCsInDomain(SortSameSiteAtTopOfList, dseRoot)
        Finally
            ' Closes the configuration entry whether the delegate returns or throws.
            dseRoot.Close()
        End Try
    End Function
    ''' <summary>
    ''' Tries each domain GC in the same order as GetGCsInDomain and returns the first whose
    ''' RefreshCache succeeds, or Nothing. FailedGCs collects failures only when the caller passes a
    ''' non-Nothing string, and it is always overwritten on exit, empty when nothing was collected.
    ''' </summary>
    Public Shared Function GetFirstGCInDomain(ByVal Entry As DirectoryEntry, ByVal SortSameSiteGCsToTop As Boolean, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim firstGC As DirectoryEntry = Nothing
        Dim sb As New System.Text.StringBuilder
        Try
            For Each dnsGC As DirectoryEntry In GetGCsInDomain(SortSameSiteGCsToTop, Entry)
                Try
                    ' RefreshCache forces an actual bind, so an unreachable GC throws here and the
                    ' loop moves on to the next one.
                    dnsGC.RefreshCache()
                    firstGC = dnsGC
                    Exit For
                Catch ex As Exception
                    ' The exception message follows the path directly, with no separator between
                    ' them.
                    If FailedGCs IsNot Nothing Then sb.AppendLine("Failed to connect to the GC: " & dnsGC.Path & ex.Message.ToString)
                End Try
                ' Only reached after a failed bind, because success leaves the loop; errors from
                ' Close are ignored so the next GC is still tried.
                Try
                    dnsGC.Close()
                Catch
                End Try
            Next
        Finally
            FailedGCs = sb.ToString
        End Try
        Return firstGC
    End Function
    ''' <summary>
    ''' Same credential and configuration-partition sequence as the GetGCsInDomain overload, passing
    ''' FailedGCs through ByRef to the DirectoryEntry overload.
    ''' </summary>
    Public Shared Function GetFirstGCInDomain(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, ByVal SortSameSiteGCsToTop As Boolean, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim dseRoot As DirectoryEntry
        Dim cfgPath As String
        Dim cred4login As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            cred4login = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            cred4login = cred.Domain
        Else
            cred4login = cred.Domain & "\" & cred.UserName
        End If
        dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", cred4login, cred.Password, authtype)
        cfgPath = Common.GetStringProp(dseRoot, "ConfigurationNamingContext", vbCr)
        dseRoot.Dispose()
        Try
            dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & cfgPath, cred4login, cred.Password, authtype)
            Return GetFirstGCInDomain(dseRoot, SortSameSiteGCsToTop, FailedGCs)
        Finally
            dseRoot.Dispose()
        End Try
    End Function
    Public Shared Function GetAllGCs(ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim GClist As New List(Of System.DirectoryServices.DirectoryEntry)
        Dim config As DirectoryEntry = Common.GetConfigContainer(Entry, "")
        Using ADSch = New System.DirectoryServices.DirectorySearcher(config, "(&(objectCategory=nTDSDSA)(options:1.2.840.113556.1.4.803:=1))")
            ADSch.SearchScope = SearchScope.Subtree
            Using DSAs = ADSch.FindAll
                For Each dsa As SearchResult In DSAs
                    Using objectDirEntry = dsa.GetDirectoryEntry()
                        Using objectServer = objectDirEntry.Parent
                            GClist.Insert(0, Common.CloneDirEntry(Entry, "GC://" & Common.GetStringProp(objectServer, "dnsHostName", vbCr), ""))
                        End Using
                    End Using
                Next
            End Using
        End Using
        config.Dispose()

        Return GClist.ToArray
    End Function
    Public Shared Function GetAllDCsInForest(ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim DClist As New List(Of System.DirectoryServices.DirectoryEntry)
        Dim config As DirectoryEntry = Common.GetConfigContainer(Entry, "")
        Using ADSch = New System.DirectoryServices.DirectorySearcher(config, "(&(objectCategory=nTDSDSA)(!objectClass=nTDSDSARO))")
            ADSch.SearchScope = SearchScope.Subtree
            Using DSAs = ADSch.FindAll
                For Each dsa As SearchResult In DSAs
                    Using objectDirEntry = dsa.GetDirectoryEntry()
                        Using objectServer = objectDirEntry.Parent
                            DClist.Insert(0, Common.CloneDirEntry(Entry, objectServer.Path, ""))
                        End Using
                    End Using
                Next
            End Using
        End Using
        config.Dispose()

        Return DClist.ToArray
    End Function
    ''' <summary>
    ''' Same flow as GetGCsInDomain but for writable domain controllers, returning clones of
    ''' server-object paths. It shares the domain's registry key, so a host marked preferred there
    ''' is preferred for both lists.
    ''' </summary>
    Public Shared Function GetAllDCsInDomain(ByVal SortSameSiteToTopOfList As Boolean, ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim DClist As New List(Of System.DirectoryServices.DirectoryEntry)
        Dim DCtable As New SortedDictionary(Of String, System.DirectoryServices.DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
        Dim SameSuffix As String = ""
        Dim DomainPath As String = ""
        Dim rkAD As Microsoft.Win32.RegistryKey
        Dim OnlyUsePreferredDCs As Boolean = False
        '// Create read the current registry setting for the domain.
        Using RootDSE = Common.CloneDirEntry(Entry, "/RootDSE", "")
            Dim dsServiceName As String = Common.GetStringProp(RootDSE, "dsServiceName", vbCr)
            DomainPath = Common.GetStringProp(RootDSE, "defaultNamingContext", vbCr)

            rkAD = rkLdap.CreateSubKey(DomainPath, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            '// Create the DWORD regitsry key to enable us to specify the preferred DCs
            '// the value is 0 by default to enable 
            If rkAD.GetValue("OnlyUsePreferredDCs") Is Nothing Then
                ' A separate switch from OnlyUsePreferredGCs, so preferred-only mode can differ
                ' between GC and DC lookups.
                rkAD.SetValue("OnlyUsePreferredDCs", 0)
            End If
            Dim intPrefferedDCs As Integer = 0
            For Each key In rkAD.GetValueNames
                If rkAD.GetValue(key, "").ToString.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                    intPrefferedDCs += 1
                End If
            Next
            ' As with GCs, the switch is honoured only when at least one preferred value exists.
            If intPrefferedDCs > 0 Then
                OnlyUsePreferredDCs = CBool(rkAD.GetValue("OnlyUsePreferredDCs", 0))
            End If
            If SortSameSiteToTopOfList Then
                ' Same site parse as in GetGCsInDomain; dsServiceName must contain a "Sites"
                ' component.
                Dim dsiSplit As New Queue(Of String)(Microsoft.VisualBasic.Split(dsServiceName, ",cn=", , CompareMethod.Text))
                Dim siteName As String = ""
                Do Until dsiSplit.Peek.Equals("sites", StringComparison.OrdinalIgnoreCase)
                    siteName = dsiSplit.Dequeue
                Loop
                SameSuffix = "cn=" & siteName & ",cn=" & String.Join(",cn=", dsiSplit.ToArray)
            End If
        End Using

        Dim tmpDirEntry = Common.GetConfigContainer(Entry, "")
        Using ADDSSchCon = Common.CreateDirectorySearcher(False, tmpDirEntry, DirectoryServices.SearchScope.Subtree, "(&(objectCategory=nTDSDSA)(!objectClass=nTDSDSARO))", New String() {})
            Using DSAs = ADDSSchCon.FindAll
                For Each dsa As SearchResult In DSAs
                    Using DSADirEntry = dsa.GetDirectoryEntry()
                        Using serverobject = DSADirEntry.Parent
                            Dim serverRef As String = Common.GetStringProp(serverobject, "serverReference", vbCr)
                            ' The same first-"dc=" test keeps only servers of this exact domain,
                            ' not of child domains.
                            If ((serverRef.IndexOf(DomainPath, StringComparison.OrdinalIgnoreCase)) <> (serverRef.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))) Then
                                Continue For
                            End If
                            Dim dnshostname As String = Common.GetStringProp(serverobject, "dnsHostName", vbCr)
                            Dim RegHost = CStr(rkAD.GetValue(dnshostname))
                            If RegHost Is Nothing OrElse Not RegHost.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                If RegHost Is Nothing Then
                                    rkAD.SetValue(dnshostname, "", Microsoft.Win32.RegistryValueKind.String)
                                End If
                                If OnlyUsePreferredDCs Then
                                    Continue For
                                End If
                                If SortSameSiteToTopOfList AndAlso dsa.Path.EndsWith(SameSuffix, StringComparison.OrdinalIgnoreCase) Then 'same Metro location group as this device
                                    ' No duplicate check here, so a repeated host name makes
                                    ' SortedDictionary.Add throw ArgumentException.
                                    DCtable.Add("samesite:" & dnshostname, Common.CloneDirEntry(Entry, serverobject.Path, ""))
                                Else 'all the rest of the DCs keeping in mind that - I will be using this for the near term
                                    DCtable.Add("unordered:" & dnshostname, Common.CloneDirEntry(Entry, serverobject.Path, ""))
                                End If
                            Else
                                If RegHost.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                    DCtable.Add(RegHost & ":" & dnshostname, Common.CloneDirEntry(Entry, serverobject.Path, ""))
                                End If
                            End If
                        End Using
                    End Using
                Next
            End Using
        End Using
        tmpDirEntry.Dispose()
        rkAD.Close()
        Dim tmpArray() As DirectoryEntry = CType(Array.CreateInstance(GetType(DirectoryEntry), DCtable.Count), DirectoryEntry())
        DCtable.Values.CopyTo(tmpArray, 0)
        Return tmpArray
    End Function
    ''' <summary>
    ''' Credential overload of GetAllGCs, using the same login-string rules and the
    ''' RootDSE-then-configuration bind sequence.
    ''' </summary>
    Shared Function GetAllGCs(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind) As DirectoryEntry()
        Dim GClist As New List(Of System.DirectoryServices.DirectoryEntry)
        Dim dseRoot As DirectoryEntry
        Dim cfgPath As String
        Dim cred4login As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            cred4login = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            cred4login = cred.Domain
        Else
            cred4login = cred.Domain & "\" & cred.UserName
        End If
        dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", cred4login, cred.Password, authtype)
        cfgPath = Common.GetStringProp(dseRoot, "ConfigurationNamingContext", vbCr)
        dseRoot.Close()
        Try
            dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & cfgPath, cred4login, cred.Password, authtype)
            Return GetAllGCs(dseRoot)
        Finally
            dseRoot.Close()
        End Try
    End Function
    ''' <summary>
    ''' Forest-wide counterpart of GetFirstGCInDomain; it tries GCs in GetAllGCs order, which is the
    ''' reverse of the search order.
    ''' </summary>
    Public Shared Function GetFirstGCInForest(ByVal Entry As DirectoryEntry, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim firstGC As DirectoryEntry = Nothing
        Dim sb As New System.Text.StringBuilder
        Try
            For Each dnsGC As DirectoryEntry In GetAllGCs(Entry)
                Try
                    dnsGC.RefreshCache()
                    firstGC = dnsGC
                    Exit For
                Catch ex As Exception
                    If FailedGCs IsNot Nothing Then sb.AppendLine("Failed to connect to the GC: " & dnsGC.Path & ex.Message.ToString)
                End Try
                Try
                    ' Disposes each failed GC before the next attempt, swallowing any error from
                    ' Dispose.
                    dnsGC.Dispose()
                Catch
                End Try
            Next
        Finally
            FailedGCs = sb.ToString
        End Try
        Return firstGC
    End Function
    ''' <summary>
    ''' Builds the login string and binds to the configuration partition as the other overloads do,
    ''' then delegates and disposes that entry afterwards.
    ''' </summary>
    Public Shared Function GetFirstGCInForest(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim dseRoot As DirectoryEntry
        Dim cfgPath As String
        Dim cred4login As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            cred4login = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            cred4login = cred.Domain
        Else
            cred4login = cred.Domain & "\" & cred.UserName
        End If
        dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", cred4login, cred.Password, authtype)
        cfgPath = Common.GetStringProp(dseRoot, "ConfigurationNamingContext", vbCr)
        dseRoot.Dispose()
        Try
            dseRoot = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & cfgPath, cred4login, cred.Password, authtype)
            Return GetFirstGCInForest(dseRoot, FailedGCs)
        Finally
            dseRoot.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Gets the Active Directory forest, either through the given domain controller or from the current context.
    ''' </summary>
    ''' <param name="domainController">Name of a domain controller in the forest. Optional.  If not provided the
    ''' forest of the current context is used.</param>
    ''' <param name="domain">Domain of the user to authenticate with.  Optional.</param>
    ''' <param name="userName">User name to authenticate with.  Optional.  Without it or the domain the current
    ''' credentials are used.</param>
    ''' <param name="password">Password to authenticate with.  Optional.</param>
    ''' <returns>The System.DirectoryServices.ActiveDirectory.Forest, or Nothing if it could not be retrieved.</returns>
    Public Shared Function GetForest(Optional ByVal domainController As String = "", Optional ByVal domain As String = "", Optional ByVal userName As String = "", Optional ByVal password As String = "") As System.DirectoryServices.ActiveDirectory.Forest
        Dim oForest As System.DirectoryServices.ActiveDirectory.Forest = Nothing
        Dim ctx As System.DirectoryServices.ActiveDirectory.DirectoryContext = Nothing

        If domainController <> "" Then
            ' Credentials are used only when both userName and domain are non-empty; otherwise the
            ' server is contacted as the current user.
            If userName = String.Empty OrElse domain = String.Empty Then
                ctx = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.DirectoryServer, domainController)
            Else
                ctx = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.DirectoryServer, domainController, domain & "\" & userName, password)
            End If
        Else
            ' With no domain controller, every credential argument is ignored and the current
            ' context's forest is used.
            ctx = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.Forest)
        End If

        Try
            ' Any failure is swallowed, leaving Nothing as the result.
            oForest = Forest.GetForest(ctx)
        Catch ex As Exception

        End Try
        Return oForest
    End Function

End Class
