Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System
Imports System.IO
Imports Ellerix.CommonClasses

Partial Public Class EllerixADHelperClass

#Region "Fields"
#End Region

#Region "Properties"
#End Region

#Region "Constructors"
#End Region

#Region "Methods"

    ''' <summary>
    '''     This class consists of static members that help in Active Directory related tasks
    ''' </summary>
    Partial Public Class EllerixADHelper

        ''' <summary>
        ''' With Is2010ServerOrHigher set, no directory access happens: the list holds one
        ''' EXStorageGroup that stands for the server itself. Otherwise the method binds to the
        ''' server object and searches its subtree for msExchStorageGroup objects. A failed bind
        ''' returns Nothing. The list is created before the loop, so a search that fails part way
        ''' returns the groups read up to that point.
        ''' </summary>
        Public Shared Function GetExchangeStorageGroups(ExServer As EXServerInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "", Optional Is2010ServerOrHigher As Boolean = False) As ArrayList

            Dim oArrayListEXStorageGroups As ArrayList = Nothing
            Dim oRootDSE As DirectoryServices.DirectoryEntry = Nothing
            Dim roolDseLdapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & ExServer.DistinguishedName
            Dim strDnsDomain As String
            If Is2010ServerOrHigher = True Then
                oArrayListEXStorageGroups = New ArrayList
                Dim oEXStorageGroup As New EXStorageGroup
                oEXStorageGroup.StorageGroupDN = ExServer.DistinguishedName
                ' CStr(False) stores the text "False". The installed value on the next lines is
                ' the time of this call, not a creation time read from the directory.
                oEXStorageGroup.StorageGroupCircularLoggingEnabled = CStr(False)
                oEXStorageGroup.StorageGroupName = "All Databases on " & ExServer.ServerName
                oEXStorageGroup.StorageGroupInstalled = CStr(DateTime.Now)
                oArrayListEXStorageGroups.Add(oEXStorageGroup)

            Else

                Try

                    ' Credentials are left out only when both domain and userName are empty. If
                    ' only one of them is set, all three values are passed, including an empty
                    ' one.
                    If domain = String.Empty And userName = String.Empty Then
                        oRootDSE = GetAdObject(roolDseLdapPath, "", "", "", False, False, Nothing)
                    Else
                        oRootDSE = GetAdObject(roolDseLdapPath, domain, userName, password, False, False, Nothing)
                    End If
                    ' Reading Guid forces the bind. A missing object or rejected credentials
                    ' throws here instead of later inside the searcher.
                    strDnsDomain = oRootDSE.Guid.ToString()

                Catch ex As Exception
                    ' Leaves the method through the Finish label, with the list still Nothing.
                    GoTo Finish
                Finally
                End Try

                Try
                    Using oDirSearcher As DirectorySearcher = New DirectorySearcher(oRootDSE)

                    Dim ResultsEXStorageGroups As SearchResultCollection = Nothing

                    With oDirSearcher
                        With .PropertiesToLoad
                            .Add("distinguishedName") '-- My DistinguishedName                     
                            .Add("legacyExchangeDN") '-- This one would come in handy to fully look up info
                            .Add("name")
                            .Add("msExchESEParamCircularLog")
                            .Add("whenCreated")
                        End With

                        .SearchScope = DirectoryServices.SearchScope.Subtree
                        ' A non-zero PageSize makes the searcher use paged requests of 99 entries,
                        ' so large result sets arrive in pages rather than stopping at the
                        ' server's size limit.
                        .PageSize = 99
                        .ReferralChasing = ReferralChasingOption.External
                        ' Subtree scope under the server DN finds storage groups at any depth
                        ' below that server.
                        .Filter = "(objectClass=msExchStorageGroup)"
                        ResultsEXStorageGroups = .FindAll()
                        Using ResultsEXStorageGroups
                        If Not (ResultsEXStorageGroups Is Nothing) Then

                            oArrayListEXStorageGroups = New ArrayList

                            ' Every result must carry all four attributes read here. Item(0) on a
                            ' missing attribute throws, which ends the loop, and the empty Catch
                            ' below keeps the groups already added.
                            For Each oSearchResults As SearchResult In ResultsEXStorageGroups
                                Dim oStorageGroup As New EXStorageGroup
                                oStorageGroup.StorageGroupDN = oSearchResults.Properties("distinguishedName").Item(0).ToString
                                ' The circular-logging value goes through CBool first, so it is
                                ' stored as the text "True" or "False".
                                oStorageGroup.StorageGroupCircularLoggingEnabled = CStr(CBool(oSearchResults.Properties("msExchESEParamCircularLog").Item(0)))
                                oStorageGroup.StorageGroupName = oSearchResults.Properties("name").Item(0).ToString
                                oStorageGroup.StorageGroupInstalled = oSearchResults.Properties("whenCreated").Item(0).ToString
                                oArrayListEXStorageGroups.Add(oStorageGroup)
                            Next
                            ' The root entry is closed only on this success path, after all
                            ' results have been read.
                            oRootDSE.Close()
                        End If
                        End Using
                    End With
                    End Using

                Catch ex As Exception

                End Try
            End If
Finish:

            Return oArrayListEXStorageGroups
        End Function

        ''' <summary>
        ''' Follows the same bind-and-search path as the non-2010 branch of
        ''' GetExchangeStorageGroups, but has no shortcut for newer servers. The searcher, with its
        ''' filter and attribute list, comes from LDAP.Common.CreateDirectorySearcher. Bind failure
        ''' returns Nothing, and a failure during the loop returns the groups read so far.
        ''' </summary>
        Public Shared Function GetExchangeStorageGroupsFromServer(exServerInfo As EXServerInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As ArrayList

            Dim oArrayListEXStorageGroups As ArrayList = Nothing
            Dim oRootDSE As DirectoryServices.DirectoryEntry = Nothing
            Dim roolDseLdapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exServerInfo.DistinguishedName
            Dim strDnsDomain As String
            Try

                If domain = String.Empty And userName = String.Empty Then
                    oRootDSE = GetAdObject(roolDseLdapPath, "", "", "", False, False, Nothing)
                Else
                    oRootDSE = GetAdObject(roolDseLdapPath, domain, userName, password, False, False, Nothing)
                End If
                ' Reading Guid forces the bind, so any bind failure is caught here and skips the
                ' search.
                strDnsDomain = oRootDSE.Guid.ToString()

            Catch ex As Exception
                GoTo Finish
            Finally
            End Try

            Try
                Using oDirSearcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, oRootDSE, DirectoryServices.SearchScope.Subtree, "(objectClass=msExchStorageGroup)", New String() {"distinguishedName", "legacyExchangeDN", "name", "msExchESEParamCircularLog", "whenCreated"})

                    With oDirSearcher

                        Using resultsEXStorageGroups As SearchResultCollection = .FindAll()

                            If Not (resultsEXStorageGroups Is Nothing) Then
                                ' A search with no matches leaves an empty list rather than
                                ' Nothing.
                                oArrayListEXStorageGroups = New ArrayList

                                For Each oSearchResults As SearchResult In resultsEXStorageGroups
                                    Dim oStorageGroup As New EXStorageGroup
                                    oStorageGroup.StorageGroupDN = oSearchResults.Properties("distinguishedName").Item(0).ToString
                                    oStorageGroup.StorageGroupCircularLoggingEnabled = CStr(CBool(oSearchResults.Properties("msExchESEParamCircularLog").Item(0)))
                                    oStorageGroup.StorageGroupName = oSearchResults.Properties("name").Item(0).ToString
                                    oStorageGroup.StorageGroupInstalled = oSearchResults.Properties("whenCreated").Item(0).ToString
                                    oArrayListEXStorageGroups.Add(oStorageGroup)
                                Next
                                oRootDSE.Close()
                            End If
                        End Using
                    End With
                End Using
            Catch ex As Exception
            End Try

Finish:

            Return oArrayListEXStorageGroups
        End Function

        ''' <param name="exOrgInfo">ExOrgInfo</param>
        ''' <returns>Returns an ArrayList of the Exchange Servers in the ExOrg</returns>
        Public Shared Function GetExchangeServers(exOrgInfo As EXOrgInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As ArrayList

            ' Binds to the organization DN and searches its subtree for Exchange server objects.
            ' Error handling differs from the other readers. A failed bind is rethrown to the
            ' caller, zero matches return Nothing, and a failure while reading results is written
            ' to a log file while the servers read so far are returned.
            Dim oArrayListEXServers As ArrayList = Nothing
            Dim oRootDSE As DirectoryServices.DirectoryEntry = Nothing
            Dim roolDseLdapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exOrgInfo.DistinguishedName
            Dim strDnsDomain As String
            Try

                If domain = String.Empty And userName = String.Empty Then
                    oRootDSE = GetAdObject(roolDseLdapPath, "", "", "", False, False, Nothing)
                Else
                    oRootDSE = GetAdObject(roolDseLdapPath, domain, userName, password, False, False, Nothing)
                End If
                strDnsDomain = oRootDSE.Guid.ToString()

            Catch ex As Exception
                ' Rethrows to the caller instead of returning Nothing as the sibling methods do.
                Throw
            Finally
            End Try

            Try
                ' The filter uses objectCategory rather than objectClass. The attributes to load
                ' are added to the searcher after it is created.
                Using oDirSearcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, oRootDSE, DirectoryServices.SearchScope.Subtree, "(objectCategory=msExchExchangeServer)")

                    With oDirSearcher
                        With .PropertiesToLoad
                            .Add("distinguishedName") '-- My DistinguishedName                     
                            .Add("legacyExchangeDN") '-- This one would come in handy to fully look up info
                            .Add("name")
                            .Add("serialNumber")
                            .Add("whenCreated")
                            .Add("networkAddress")
                            .Add("msExchServerSite")
                            .Add("msExchCurrentServerRoles")
                        End With

                        Using resultsEXServers As SearchResultCollection = .FindAll()

                            If Not (resultsEXServers Is Nothing) Then
                                ' With no matches the entry is closed and the list stays Nothing,
                                ' so callers must handle Nothing as well as a filled list.
                                If resultsEXServers.Count = 0 Then
                                    oRootDSE.Close()
                                Else
                                    oArrayListEXServers = New ArrayList
                                    Dim oEXServerInfo As EXServerInfo = Nothing
                                    Try
                                        For Each oSearchResults As SearchResult In resultsEXServers
                                            ' This Try has no Catch. If a conversion throws part
                                            ' way, the Finally still adds the partly filled
                                            ' server, and the exception then goes on to the outer
                                            ' handlers.
                                            Try
                                                oEXServerInfo = New EXServerInfo
                                                oEXServerInfo.LDAPPath = oSearchResults.Path

                                                ' Each attribute is guarded by Contains, so an
                                                ' absent attribute leaves that field at its default
                                                ' instead of throwing.
                                                If oSearchResults.Properties.Contains("distinguishedName") Then oEXServerInfo.DistinguishedName = CStr(oSearchResults.Properties("distinguishedName")(0))
                                                If oSearchResults.Properties.Contains("legacyExchangeDN") Then oEXServerInfo.LegacyExchangeDN = CStr(oSearchResults.Properties("legacyExchangeDN")(0))
                                                If oSearchResults.Properties.Contains("serialNumber") Then oEXServerInfo.VersionInformation = CStr(oSearchResults.Properties("serialNumber")(0))
                                                If oSearchResults.Properties.Contains("name") Then oEXServerInfo.ServerName = CStr(oSearchResults.Properties("name")(0))
                                                If oSearchResults.Properties.Contains("whenCreated") Then oEXServerInfo.Installed = CStr(oSearchResults.Properties("whenCreated")(0))
                                                ' CInt throws on a value that can't be converted to
                                                ' a number, and the Finally above still keeps the
                                                ' server.
                                                If oSearchResults.Properties.Contains("msExchCurrentServerRoles") Then oEXServerInfo.ServerRoles = CInt(oSearchResults.Properties("msExchCurrentServerRoles")(0))
                                                If oSearchResults.Properties.Contains("msExchServerSite") Then oEXServerInfo.ServerSite = CStr(oSearchResults.Properties("msExchServerSite")(0))
                                                If oSearchResults.Properties.Contains("networkAddress") Then
                                                    ' The array is sized to the number of values. For
                                                    ' example, three network addresses give indexes 0 to
                                                    ' 2, and CopyTo fills them in order from index 0.
                                                    ReDim oEXServerInfo.NetworkAddress(oSearchResults.Properties("networkAddress").Count - 1)
                                                    oSearchResults.Properties("networkAddress").CopyTo(oEXServerInfo.NetworkAddress, 0)
                                                End If
                                            Finally
                                                If oEXServerInfo IsNot Nothing Then oArrayListEXServers.Add(oEXServerInfo)
                                            End Try
                                        Next
                                    Catch ex As Exception
                                        ' Passes the failure to the outer Catch, which logs it and
                                        ' still returns the list built so far.
                                        Throw
                                    End Try
                                    oRootDSE.Close()
                                End If
                            End If
                        End Using
                    End With
                End Using
            Catch ex As Exception
                ' The first failure during the search is appended to UnhandledExceptions.txt in
                ' the application folder. The stack trace has "Ellerix" replaced with
                ' "Application", case-insensitively. The servers read before the failure are still
                ' returned.
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\" & "UnhandledExceptions" & ".txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method" & ": " & "FormMigration.FrmMig_Load" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbNewLine & vbNewLine)
            Finally

            End Try

            ' Nothing when there were no matches; otherwise the servers read, possibly only part
            ' of them.
            Return oArrayListEXServers

        End Function

        ''' <summary>
        ''' Binds to the organization DN and collects every msExchAdminGroup in its subtree as an
        ''' EXAdminGroup holding its DN, legacyExchangeDN and name. Bind failure returns Nothing.
        ''' Each result must have all three attributes, or the loop stops and returns the groups
        ''' read so far. GetExchangeOperatingModeFromForest relies on this list.
        ''' </summary>
        Public Shared Function GetExchangeAdministrativeGroups(exOrgInfo As EXOrgInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As ArrayList

            Dim oArrayListEXAdminGroups As ArrayList = Nothing
            Dim oRootDSE As DirectoryServices.DirectoryEntry = Nothing
            Dim roolDseLdapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & exOrgInfo.DistinguishedName
            Dim strDnsDomain As String
            Try

                If domain = String.Empty And userName = String.Empty Then
                    oRootDSE = GetAdObject(roolDseLdapPath, "", "", "", False, False, Nothing)
                Else
                    oRootDSE = GetAdObject(roolDseLdapPath, domain, userName, password, False, False, Nothing)
                End If
                ' Reading Guid forces the bind, so a failure skips the search and returns Nothing.
                strDnsDomain = oRootDSE.Guid.ToString()

            Catch ex As Exception
                GoTo Finish
            Finally
            End Try

            Try
                ' An empty filter is passed here and then replaced by the one set below before
                ' FindAll runs.
                Using oDirSearcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, oRootDSE, DirectoryServices.SearchScope.Subtree, "")
                    With oDirSearcher
                        With .PropertiesToLoad
                            .Add("distinguishedName") '-- My DistinguishedName                     
                            .Add("legacyExchangeDN") '-- This one would come in handy to fully look up info
                            .Add("name")
                        End With

                        .Filter = "(objectClass=msExchAdminGroup)"

                        Using resultsEXAdminGroups As SearchResultCollection = .FindAll()

                            If Not (resultsEXAdminGroups Is Nothing) Then

                                ' A search with no matches gives an empty list, which leaves the
                                ' operating mode as unknown.
                                oArrayListEXAdminGroups = New ArrayList

                                For Each oSearchResults As SearchResult In resultsEXAdminGroups
                                    Dim oEXAdminGroup As New EXAdminGroup
                                    oEXAdminGroup.DistinguishedName = oSearchResults.Properties("distinguishedName").Item(0).ToString
                                    oEXAdminGroup.LegacyExchangeDN = oSearchResults.Properties("legacyExchangeDN").Item(0).ToString
                                    oEXAdminGroup.Name = oSearchResults.Properties("name").Item(0).ToString
                                    oArrayListEXAdminGroups.Add(oEXAdminGroup)
                                Next
                                oRootDSE.Close()
                            End If
                        End Using
                    End With
                End Using
            Catch ex As Exception

            End Try

Finish:

            Return oArrayListEXAdminGroups
        End Function

        ''' <summary>
        ''' Finds the Exchange container, reads the organization object directly beneath it, and
        ''' fills an EXOrgInfo that includes a version label and the operating mode. The result is
        ''' Nothing if the forest or naming context can't be read, the bind fails, no organization
        ''' object exists, or any later step throws.
        ''' </summary>
        Public Shared Function GetExchangeOrgInfoFromForest(domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "", Optional IsLDAP365 As Boolean = False) As EXOrgInfo

            Dim oForest As Forest = Nothing
            Dim resultExOrgInfo As EXOrgInfo = Nothing

            Dim strExOrgContainerDN As String = String.Empty
            If IsLDAP365 = False Then
                oForest = GetForest(domainController, domain, userName, password)
                If Not (oForest Is Nothing) Then
                    ' For example, "CN=Schema,CN=Configuration,DC=example,DC=com" becomes
                    ' "CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=example,DC=com".
                    ' Replace is case-sensitive, and a name without the exact prefix is left
                    ' unchanged. The empty check only catches an empty schema name.
                    strExOrgContainerDN = oForest.Schema.Name.Replace("CN=Schema,", "CN=Microsoft Exchange,CN=Services,")
                    If strExOrgContainerDN = String.Empty Then GoTo Finish
                Else
                    GoTo Finish
                End If
            Else
                ' In this mode the schema naming context comes from the RootDSE, using ldapPort,
                ' instead of from a Forest object. GetForest, by contrast, receives no port.
                strExOrgContainerDN = LDAP.Utilities.GetNamingContextFromRootDse(domainController, "schemaNamingContext", ldapPort, userName, password, domain)
                strExOrgContainerDN = strExOrgContainerDN.Replace("CN=Schema,", "CN=Microsoft Exchange,CN=Services,")
            End If

            Dim roolDseLdapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString() & "/" & strExOrgContainerDN
            Dim strDnsDomain As String

            Dim oExOrganizationContainer As DirectoryEntry = Nothing
            Try

                If domain = String.Empty And userName = String.Empty Then
                    oExOrganizationContainer = GetAdObject(roolDseLdapPath, "", "", "", False, False, Nothing)
                Else
                    oExOrganizationContainer = GetAdObject(roolDseLdapPath, domain, userName, password, False, False, Nothing)
                End If

                ' Reading Guid forces the bind to the container, so a missing container or
                ' rejected login jumps to Finish and returns Nothing.
                strDnsDomain = oExOrganizationContainer.Guid.ToString()

            Catch ex As Exception
                GoTo Finish
            Finally
            End Try

            ' The port is passed as text. This object is only used to get the version code on the
            ' next lines.
            Dim oMMMPDC As New DomainObjects.EllerixDomainController(domainController, CStr(ldapPort), userName, domain, password, True, False, IsLDAP365)

            Try

                ' This call sits inside the Try, so if it fails the method returns Nothing.
                Dim exchangeVersionCode As Integer = GetExchangeVersion(oMMMPDC, IsLDAP365)
                Dim objectVersion As Integer = 0
                Dim oDirSearcher As DirectorySearcher
                oDirSearcher = New DirectorySearcher(oExOrganizationContainer)
                Dim ResultsEXOrg As SearchResult = Nothing

                With oDirSearcher
                    With .PropertiesToLoad
                        .Add("distinguishedName") '-- My DistinguishedName                     
                        .Add("legacyExchangeDN") '-- This one would come in handy to fully look up info
                        .Add("name")
                        .Add("objectGUID")
                        .Add("whenCreated")
                        .Add("whenChanged")
                        .Add("objectVersion")
                    End With

                    ' OneLevel limits the search to direct children of the Exchange container, and
                    ' FindOne returns only the first matching organization.
                    .SearchScope = DirectoryServices.SearchScope.OneLevel
                    .PageSize = 99
                    .ReferralChasing = ReferralChasingOption.External
                    .Filter = "(objectClass=msExchOrganizationContainer)"
                    ResultsEXOrg = .FindOne()

                    If Not (ResultsEXOrg Is Nothing) Then

                        Dim exOrgInfo2 As New EXOrgInfo

                        ' objectVersion must be present, or this throws and the whole result is
                        ' Nothing. It only decides the 2007 or 2010 label for three codes.
                        objectVersion = CInt(ResultsEXOrg.Properties("objectVersion")(0))

                        exOrgInfo2.DistinguishedName = ResultsEXOrg.Properties("distinguishedName").Item(0).ToString
                        exOrgInfo2.LegacyExchangeDN = ResultsEXOrg.Properties("legacyExchangeDN").Item(0).ToString
                        exOrgInfo2.Name = ResultsEXOrg.Properties("name").Item(0).ToString
                        exOrgInfo2.ExchangeVersionCode = exchangeVersionCode.ToString()

                        exOrgInfo2.WhenChanged = ResultsEXOrg.Properties("whenChanged").Item(0).ToString
                        exOrgInfo2.WhenCreated = ResultsEXOrg.Properties("whenCreated").Item(0).ToString
                        ' For example, 4400 gives "2000", 8000 gives "2003", and both 12000 and
                        ' 14625 give "2007".
                        Select Case CInt(exOrgInfo2.ExchangeVersionCode)

                            Case 4397 To 4405
                                exOrgInfo2.ExchangeVersionString = "2000"
                            Case 6870 To 10636
                                exOrgInfo2.ExchangeVersionString = "2003"
                            Case 10637 To 14621
                                exOrgInfo2.ExchangeVersionString = "2007"
                            Case 14625
                                exOrgInfo2.ExchangeVersionString = "2007"
                            ' For these three codes objectVersion decides. A code of 14622 with
                            ' objectVersion 12000 gives "2007", and with 13000 it gives "2010".
                            Case 14622, 14726, 14732

                                If objectVersion < 12640 Then
                                    exOrgInfo2.ExchangeVersionString = "2007"
                                Else

                                    exOrgInfo2.ExchangeVersionString = "2010"
                                End If
                            Case Else

                                ' The prefix test looks at the decimal text, so any code whose
                                ' digits begin with 14 or 15 lands here whatever its size, as does 17000 or more.
                                ' Examples: 15316 gives "2013", 15317 to 16999 give "2016", and
                                ' 17000 or more gives "2019".
                                If exOrgInfo2.ExchangeVersionCode.StartsWith("14") Then
                                    ' For example, 14623 matches no range above but starts with
                                    ' "14", so it gets "2010".
                                    exOrgInfo2.ExchangeVersionString = "2010"
                                ElseIf exOrgInfo2.ExchangeVersionCode.StartsWith("15") OrElse CDbl(exOrgInfo2.ExchangeVersionCode) >= 17000 Then
                                    If CDbl(exOrgInfo2.ExchangeVersionCode) < 15317 Then
                                        exOrgInfo2.ExchangeVersionString = "2013"
                                    ElseIf CDbl(exOrgInfo2.ExchangeVersionCode) < 17000 Then
                                        exOrgInfo2.ExchangeVersionString = "2016"
                                    Else
                                        exOrgInfo2.ExchangeVersionString = "2019"
                                    End If

                                Else
                                    ' For example, 5000 lies between the named ranges, doesn't
                                    ' start with 14 or 15 and is below 17000, so it is labelled
                                    ' "unknown".
                                    exOrgInfo2.ExchangeVersionString = "unknown"
                                End If
                        End Select

                        '-- convert the objectGUID of the organization to a GUID
                        Dim guidAttributeBuffer As Byte()
                        ' objectGUID comes back as a byte array. Only a 16-byte buffer is turned
                        ' into a Guid, using the byte layout that the Guid(Byte()) constructor
                        ' expects, and any other length leaves OrgGUID unset.
                        guidAttributeBuffer = CType(ResultsEXOrg.Properties("objectGUID")(0), Byte())
                        If guidAttributeBuffer.Length = 16 Then
                            Dim orgguid As New Guid(guidAttributeBuffer)
                            exOrgInfo2.OrgGUID = orgguid.ToString()
                        End If

                        ' Makes a second round of binds, to the administrative groups under the
                        ' organization DN just read.
                        Dim exFunctionalMode = GetExchangeOperatingModeFromForest(exOrgInfo2, domainController, ldapPort, domain, userName, password)

                        ' The mode is an enum value, so IsNothing is False and the name is always
                        ' written. Enum.GetName returns Nothing for a value that matches no
                        ' member.
                        If Not IsNothing(exFunctionalMode) Then
                            exOrgInfo2.ExchangeFunctionalMode = System.Enum.GetName(GetType(EnumAndConstant.ExchangeOperatingMode), exFunctionalMode)
                        End If
                        resultExOrgInfo = exOrgInfo2
                        ' The container entry is closed only when an organization object was
                        ' found.
                        oExOrganizationContainer.Close()
                    End If

                End With

            Catch ex As Exception

            End Try

Finish:

            ' Nothing on every failure path, because every Catch and GoTo leads here.
            Return resultExOrgInfo
        End Function


        ''' <summary>
        ''' Binds to each administrative group that GetExchangeAdministrativeGroups returns and maps
        ''' msExchAdminGroupMode to the enum. Each group overwrites the result, so the mode of the
        ''' last group that reads without error wins. A group whose bind throws keeps the value set
        ''' by earlier groups.
        ''' </summary>
        Public Shared Function GetExchangeOperatingModeFromForest(oExOrgInfo As EXOrgInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As EnumAndConstant.ExchangeOperatingMode
            ' this function returns ExchangeOperatingMode.ExchangeModeUnknown if a problem is detected, otherwise the mode read from the administrative groups
            Dim retVal As EnumAndConstant.ExchangeOperatingMode
            retVal = EnumAndConstant.ExchangeOperatingMode.ExchangeModeUnknown

            ' An empty controller name returns unknown without touching the directory.
            If domainController = String.Empty Then
                Return retVal
            End If

            If IsNothing(oExOrgInfo) Then Return EnumAndConstant.ExchangeOperatingMode.ExchangeModeUnknown

            Dim oArrayListEXAdminGroups As ArrayList = Nothing
            oArrayListEXAdminGroups = GetExchangeAdministrativeGroups(oExOrgInfo, domainController, ldapPort, domain, userName, password)
            ' A failed bind in the group lookup gives Nothing, and so unknown. An empty list skips
            ' the loop and also returns unknown.
            If IsNothing(oArrayListEXAdminGroups) Then Return retVal
            For nLoop As Integer = 0 To oArrayListEXAdminGroups.Count - 1
                Dim oEXAdminGroup As EXAdminGroup = Nothing
                oEXAdminGroup = CType(oArrayListEXAdminGroups.Item(nLoop), EXAdminGroup)
                ' read and parse the admin group info

                Try

                    Dim strAdminGroupObject As String = "LDAP://" & domainController & ":" & ldapPort & "/" & oEXAdminGroup.DistinguishedName
                    Dim rootAdminGroupAbstract As DirectoryServices.DirectoryEntry
                    Dim strPDCADSPGuid As String
                    ' As with the other binds in this file, credentials are passed here unless
                    ' both domain and userName are empty.
                    If domain = String.Empty And userName = String.Empty Then
                        rootAdminGroupAbstract = GetAdObject(strAdminGroupObject, "", "", "", False, False, Nothing)
                    Else
                        rootAdminGroupAbstract = GetAdObject(strAdminGroupObject, domain, userName, password, False, False, Nothing)
                    End If

                    ' Reading NativeGuid forces the bind, so a bad group path throws here and
                    ' skips that group.
                    strPDCADSPGuid = rootAdminGroupAbstract.NativeGuid

                    ' When the attribute is absent, Value is Nothing and CInt(Nothing) is 0, so
                    ' such a group counts as native mode. Values other than 0, 1 and 2 reset the
                    ' result to unknown.
                    Select Case CInt(rootAdminGroupAbstract.Properties("msExchAdminGroupMode").Value)

                        Case 0
                            retVal = EnumAndConstant.ExchangeOperatingMode.ExchangeNativeMode
                        Case 1
                            retVal = EnumAndConstant.ExchangeOperatingMode.ExchangePure55
                        Case 2
                            retVal = EnumAndConstant.ExchangeOperatingMode.ExchangeMixedMode
                        Case Else
                            retVal = EnumAndConstant.ExchangeOperatingMode.ExchangeModeUnknown

                    End Select

                    rootAdminGroupAbstract.Close()

                Catch ex As Exception
                End Try
            Next

            'Finished
            Return retVal

        End Function

        ''' <summary>
        ''' Builds a DirectoryContext and returns the forest it belongs to, or Nothing if
        ''' Forest.GetForest throws. With a controller name, credentials are used only when both
        ''' userName and domain are set, which is stricter than the either-one rule in the LDAP
        ''' binds above. Without a controller name, the forest of the current process's context is
        ''' used.
        ''' </summary>
        Public Shared Function GetForest(Optional domainController As String = "", Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As Forest

            Dim oForest As Forest = Nothing
            Dim Context As DirectoryServices.ActiveDirectory.DirectoryContext = Nothing

            If domainController <> "" Then

                If userName = String.Empty OrElse domain = String.Empty Then
                    ' Missing either userName or domain connects to the named server as the
                    ' current identity, and any password given is ignored.
                    Context = New DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryServices.ActiveDirectory.DirectoryContextType.DirectoryServer, domainController)
                Else


                    Context = New DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryServices.ActiveDirectory.DirectoryContextType.DirectoryServer, domainController, domain & "\" & userName, password)

                End If

            Else

                ' With no controller name, the context has no server or credentials, so the forest
                ' is located from the current process's context.
                Context = New DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryServices.ActiveDirectory.DirectoryContextType.Forest)

            End If

            Dim objForest As Forest = Nothing
            Try
                ' An unreachable server, a name that is not a directory server, or rejected
                ' credentials all throw, and the empty Catch turns that into Nothing.
                objForest = Forest.GetForest(Context)
                oForest = objForest
            Catch ex As Exception
            Finally

            End Try

            'Finished
            Return oForest
        End Function

    End Class

#End Region

End Class
