' Decides which directory attributes are synchronized or skipped by default, lists the Exchange
' attributes to wipe from an account, enumerates a server's Exchange storage groups, and merges
' proxy email addresses from a source directory object into a target. The address path runs from
' DoEmailAddressMigration into the DirectoryEntry overload of DoEmailAddresses. That overload
' reads both address lists through GetProxyAddressesFromDirEntry, folds in extra and existing
' target addresses through the array overload, then writes the merged list and the primary SMTP
' address back to the target. The array overload groups addresses by prefix, removes duplicates
' and picks one uppercase primary per prefix. GetEXResetProps feeds DoResetExchangeProps, which
' clears and commits one attribute at a time.
Imports System.DirectoryServices
Imports System.Security.Principal
Imports LinkAttrib = Ellerix.Migration.Staging.iBase.LinkAttrib
Imports Ellerix.Migration.Staging.Logic
Imports Ellerix.Migration.Staging.LDAP

Partial Public Class Logic


    ''' <summary>
    ''' Only switches properties on: each property whose SourceProp is in the chosen default list
    ''' gets IsEnabled = True. Properties already enabled stay enabled even when they are absent
    ''' from the list. List.Contains makes the match case-sensitive.
    ''' </summary>
    Public Shared Sub SetDefaultSynchProps(ByRef Props As PropsCollection, ByVal IsOffice365Based As Boolean)
        Dim defaultprops As List(Of String)
        If IsOffice365Based Then
            defaultprops = GetSyncPropsDefaultO365()
        Else
            defaultprops = GetSyncPropsDefault()
        End If
        For Each p As Synch_Property In Props
            If defaultprops.Contains(p.SourceProp) Then
                p.IsEnabled = True
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds a new list on every call, so callers can change it without affecting later calls. The
    ''' legacy Exchange DN and target address names come from resource strings instead of literals.
    ''' </summary>
    Public Shared Function GetExcludedProps() As List(Of String)


        Dim l As New List(Of String)

        l.Add(My.Resources.Strings.LegacyExchangeDN)
        l.Add("otherMailbox")
        l.Add("aCSPolicyName")
        l.Add("canonicalName")
        l.Add("deliverAndRedirect")
        l.Add("destinationIndicator")
        l.Add("desktopProfile")
        l.Add("dnQualifier")
        l.Add("forwardingAddress")
        l.Add("fromEntry")
        l.Add("gecos")
        l.Add("isCriticalSystemObject")
        l.Add("isDeleted")
        l.Add("mailNickname")
        l.Add("networkAddress")

        l.Add("otherLoginWorkstations")
        l.Add("otherMailbox")
        l.Add("ou")

        l.Add("servicePrincipalName")
        l.Add("showInAdvancedViewOnly")
        l.Add(My.Resources.Strings.TargetAddress)
        l.Add("wbemPath")
        Return l

    End Function

    ''' <summary>
    ''' Default set for Office 365 based targets: a subset of the general default list, limited to
    ''' name, description, company, department, phone and postal attributes.
    ''' </summary>
    Public Shared Function GetSyncPropsDefaultO365() As List(Of String)
        Dim l As New List(Of String)

        l.Add("company")

        l.Add("department")

        l.Add("co")

        l.Add("c")

        l.Add("description")

        l.Add("displayName")

        l.Add("facsimileTelephoneNumber")

        l.Add("givenName")

        l.Add("homePhone")

        l.Add("homePostalAddress")

        l.Add("l")

        l.Add("physicalDeliveryOfficeName")

        l.Add("postalAddress")

        l.Add("postalCode")

        l.Add("postOfficeBox")
        l.Add("sn")
        l.Add("st")
        l.Add("street")

        l.Add("streetAddress")


        Return l


    End Function
    ''' <summary>
    ''' Default set for other targets. Besides names and addresses it also enables employee fields,
    ''' the other* phone lists, and several Exchange delivery settings near the end. A fresh list is
    ''' built on each call.
    ''' </summary>
    Public Shared Function GetSyncPropsDefault() As List(Of String)
        Dim l As New List(Of String)

        l.Add("adminDescription")

        l.Add("adminDisplayName")

        l.Add("businessCategory")

        l.Add("c")

        l.Add("carLicense")

        l.Add("co")

        l.Add("comment")

        l.Add("company")

        l.Add("department")

        l.Add("departmentNumber")

        l.Add("description")

        l.Add("displayName")

        l.Add("displayNamePrintable")

        l.Add("division")

        l.Add("employeeID")

        l.Add("employeeNumber")

        l.Add("employeeType")

        l.Add("extensionName")

        l.Add("facsimileTelephoneNumber")

        l.Add("givenName")

        l.Add("homePhone")


        l.Add("homePostalAddress")

        l.Add("houseIdentifier")

        l.Add("info")

        l.Add("initials")

        l.Add("ipPhone")

        l.Add("l")


        l.Add("middleName")

        l.Add("mobile")

        l.Add("msExchAssistantName")

        l.Add("o")

        l.Add("otherFacsimileTelephoneNumber")

        l.Add("otherHomePhone")

        l.Add("otherIpPhone")

        l.Add("otherMobile")

        l.Add("otherPager")


        l.Add("otherTelephone")

        l.Add("ou")

        l.Add("pager")

        l.Add("personalPager")


        l.Add("personalTitle")

        l.Add("physicalDeliveryOfficeName")


        l.Add("postalAddress")

        l.Add("postalCode")

        l.Add("postOfficeBox")

        l.Add("primaryTelexNumber")

        l.Add("roomNumber")

        l.Add("sn")


        l.Add("st")

        l.Add("street")

        l.Add("streetAddress")



        l.Add("telephoneAssistant")

        l.Add("telephoneNumber")

        l.Add("title")

        l.Add("url")

        l.Add("wWWHomePage")

        l.Add("oOFReplyToOriginator")
        l.Add("pOPCharacterSet")
        l.Add("pOPContentFormat")
        l.Add("reportToOriginator")
        l.Add("reportToOwner")

        l.Add("hideDLMembership")


        Return l

    End Function

    ''' <summary>
    ''' Returns the Exchange attributes to clear, minus any whose name contains the enum member name
    ''' of LinkAttributes as a case-sensitive substring, so the attribute selected by LinkAttributes
    ''' is kept.
    ''' </summary>
    Public Shared Function GetEXResetProps(ByVal LinkAttributes As LinkAttrib) As ArrayList

        Dim result As ArrayList = Nothing
        Dim props As String = String.Empty
        Try

            props = "adminDisplayName,altRecipient,authOrig,autoReplyMessage,deletedItemFlags,delivContLength,deliverAndRedirect" & _
            ",displayNamePrintable,dLMemDefault,dLMemRejectPerms,dLMemSubmitPerms,extensionAttribute1" & _
            ",extensionAttribute10,extensionAttribute11,extensionAttribute12,extensionAttribute13" & _
            ",extensionAttribute14,extensionAttribute15,extensionAttribute2,extensionAttribute3,extensionAttribute4" & _
            ",extensionAttribute5,extensionAttribute6,extensionAttribute7,extensionAttribute8,extensionAttribute9" & _
            ",folderPathname,garbageCollPeriod,homeMDB,homeMTA,internetEncoding,LegacyExchangeDN,mail,mailNickname" & _
            ",mAPIRecipient,mDBOverHardQuotaLimit,mDBOverQuotaLimit,mDBStorageQuota,mDBUseDefaults" & _
            ",msExchADCGlobalNames,msExchALObjectVersion,msExchControllingZone,msExchExpansionServerName,msExchFBURL" & _
            ",msExchHideFromAddressLists,msExchHomeServerName,msExchMailboxGuid,msExchMailboxSecurityDescriptor,msExchMasterAccountSID" & _
            ",msExchPoliciesIncluded,msExchRecipientDisplayType,msExchRecipientTypeDetails,msExchRecipLimit" & _
            ",msExchResourceGUID,msExchUserAccountControl,msExchVersion,protocolSettings,proxyaddresses" & _
            ",publicDelegates,securityProtocol,showInAddressBook,submissionContLength,targetAddress,textEncodedORAddress" & _
            ",unauthOrig,replicatedObjectVersion,replicationSignature,msExchPreviousAccountSid,msExchUnmergedAttsPt"

            Dim SplitProps() As Char = {","c}
            ' The literal is split on commas and empty pieces are dropped; each piece is trimmed
            ' before it is compared and stored.
            Dim propArray() As String = props.Split(SplitProps, StringSplitOptions.RemoveEmptyEntries)

            If propArray IsNot Nothing AndAlso propArray.Length > 0 Then
                Dim props_temp As New ArrayList
                For i As Integer = 0 To propArray.Length - 1
                    ' If LinkAttributes holds a value that is not a defined member, Enum.GetName
                    ' returns Nothing and Contains throws ArgumentNullException. The catch then
                    ' makes the whole method return Nothing.
                    If propArray(i).Trim.Contains((System.Enum.GetName(GetType(LinkAttrib), LinkAttributes))) = False Then
                        props_temp.Add(propArray(i).Trim)
                    End If
                Next
                If props_temp IsNot Nothing Then
                    result = props_temp
                End If
            End If

        Catch ex As Exception
            ' Any failure yields Nothing, which DoResetExchangeProps treats as nothing to reset
            ' and reports as False.
            result = Nothing

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Clears each reset attribute present on the account with one commit per attribute, so a
    ''' rejected attribute does not block the rest. Returns True whenever the attribute list was
    ''' non-empty, even if individual clears failed. Returns False only when the list is Nothing or
    ''' empty, or when the loop itself throws.
    ''' </summary>
    Public Shared Function DoResetExchangeProps(ByVal Ouser As System.DirectoryServices.DirectoryEntry, ByVal LinkAttribute As LinkAttrib) As Boolean

        Dim result As Boolean
        Dim props As ArrayList = GetEXResetProps(LinkAttribute)
        Try

            If props IsNot Nothing AndAlso props.Count > 0 Then

                For Each s As String In props
                    ' Only attributes for which GetProp returns a value are cleared, so absent
                    ' ones cost no commit.
                    If LDAP.Common.GetProp(Ouser, s, False) IsNot Nothing Then
                        Try

                            ' Reloading just this attribute before clearing makes Clear act on the
                            ' server's current values rather than a stale cache.
                            Ouser.RefreshCache(New String() {s})
                            Ouser.Properties(s).Clear()
                            Ouser.CommitChanges()

                        Catch ex1 As Exception

                            Try
                                ' A full reload discards the failed pending clear from the cache,
                                ' so the next attribute's CommitChanges does not send it again.
                                Ouser.RefreshCache()

                            Catch ex As Exception

                            End Try


                        End Try


                    End If
                Next
                result = True
            Else

                result = False

            End If
        Catch ex As Exception
            result = False

        End Try

        Return result

    End Function


    ''' <summary>
    ''' Returns the storage groups under an Exchange server object. For 2010 servers it returns a
    ''' single synthetic group covering all databases on the server. Returns Nothing when binding to
    ''' the server object fails.
    ''' </summary>
    Public Shared Function GetExchangeStorageGroups(ByVal ExServer As EXServerInfo, ByVal domainController As String, Optional ByVal ldapPort As Integer = 389, _
                                                    Optional ByVal domain As String = "", Optional ByVal userName As String = "", _
                                                    Optional ByVal password As String = "", Optional Is2010Server As Boolean = False) As ArrayList

        Dim sgs As ArrayList = Nothing
        Dim ServerDirEntry As System.DirectoryServices.DirectoryEntry = Nothing
        Dim ServerPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString & "/" & ExServer.DistinguishedName

        If Is2010Server Then
            ' No directory query is made here. The server's own DN is used as the group DN,
            ' circular logging is reported off, and the creation time is set to the current time.
            sgs = New ArrayList
            Dim StorageGroup As New EXStorageGroup
            StorageGroup.StorageGroupDN = ExServer.DistinguishedName
            StorageGroup.StorageGroupCircularLoggingEnabled = False
            StorageGroup.StorageGroupName = "All Databases on " & ExServer.ServerName
            StorageGroup.StorageGroupInstalled = Date.Now
            sgs.Add(StorageGroup)
        Else
            Try
                ' Both domain and userName must be empty to bind without credentials; if either is
                ' given, all three credential values are passed on.
                If domain = String.Empty And userName = String.Empty Then
                    ServerDirEntry = LDAP.Common.GetAdObject(ServerPath, "", "", "", False, False, Nothing)
                Else
                    ServerDirEntry = LDAP.Common.GetAdObject(ServerPath, domain, userName, password, False, False, Nothing)

                End If
                ' DirectoryEntry binds lazily, and reading Guid forces the bind. A bad path or bad
                ' credentials therefore fail here, and control jumps straight to the return with
                ' sgs still Nothing.
                Dim s As String = ServerDirEntry.Guid.ToString
            Catch ex As Exception
                If ServerDirEntry IsNot Nothing Then ServerDirEntry.Close()
                GoTo jump
            End Try
            Dim searcher As DirectorySearcher = Nothing
            Dim results As SearchResultCollection = Nothing
            Try
                searcher = New DirectorySearcher(ServerDirEntry)

                searcher.PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
                searcher.PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
                searcher.PropertiesToLoad.Add("name")

                searcher.PropertiesToLoad.Add("msExchESEParamCircularLog")
                searcher.PropertiesToLoad.Add("whenCreated")


                searcher.SearchScope = DirectoryServices.SearchScope.Subtree
                ' A non-zero PageSize turns on paged searching, so large result sets come back in
                ' pages of 99 instead of being cut off at the server's size limit.
                searcher.PageSize = 99
                searcher.ReferralChasing = ReferralChasingOption.External


                searcher.Filter = "(objectClass=msExchStorageGroup)"
                results = searcher.FindAll()

                If results IsNot Nothing Then
                    sgs = New ArrayList

                    For Each r As System.DirectoryServices.SearchResult In results
                        Dim StorageGroup As New EXStorageGroup
                        ' Each property is read at index 0 without a presence check. A group
                        ' missing any of these attributes throws, the empty catch absorbs it, and
                        ' the groups collected so far are returned.
                        StorageGroup.StorageGroupDN = r.Properties(My.Resources.Strings.DistinguishedName)(0).ToString
                        StorageGroup.StorageGroupCircularLoggingEnabled = CBool(r.Properties("msExchESEParamCircularLog")(0))
                        StorageGroup.StorageGroupName = r.Properties("name")(0).ToString
                        StorageGroup.StorageGroupInstalled = r.Properties("whenCreated")(0).ToString
                        sgs.Add(StorageGroup)
                    Next

                    ServerDirEntry.Close()

                End If
            Catch ex As Exception


            Finally
                ' Runs on every path after the bind, releasing the results and the searcher and
                ' closing the server entry.
                If results IsNot Nothing Then results.Dispose()
                If searcher IsNot Nothing Then searcher.Dispose()
                If ServerDirEntry IsNot Nothing Then ServerDirEntry.Close()
            End Try
        End If
jump:
        ' Nothing when the bind or the search failed before a list was made; an empty list when no
        ' group matched; otherwise one EXStorageGroup per search result.
        Return sgs

    End Function

    ''' <summary>
    ''' Merges the source's proxy addresses into the target and writes them back. Returns Nothing if
    ''' either entry is missing. Returns the merged list when that list is empty or when the final
    ''' commit fails, and otherwise the result list created at the start, which stays empty.
    ''' </summary>
    Public Shared Function DoEmailAddresses(ByVal SourceDirObject As DirectoryEntry, ByVal TargetDirObject As DirectoryEntry, _
                        ByVal PreserveTargetPrimaryAddresses As Boolean, ByVal AdditionalAddresses() As String, _
                        Optional ByVal FixUpProxysForAdCleanOperation As Boolean = False) As ArrayList


        If SourceDirObject Is Nothing OrElse TargetDirObject Is Nothing Then
            Return Nothing
        End If
        Dim result As New ArrayList
        Dim sourcede As DirectoryEntry = Nothing
        Dim targetde As DirectoryEntry = Nothing
        Try

            sourcede = SourceDirObject
            targetde = TargetDirObject

            Try
                ' The refresh makes the reads below see current server values; if it fails, the
                ' existing cache is used.
                sourcede.RefreshCache()
                targetde.RefreshCache()

            Catch ex As Exception

            End Try

            Dim Sproxies2() As String = GetProxyAddressesFromDirEntry(sourcede, False)
            Dim Tproxies2() As String = GetProxyAddressesFromDirEntry(targetde, False)

            If FixUpProxysForAdCleanOperation = True Then
                Dim tmp As New List(Of String)
                For i2 As Integer = 0 To Sproxies2.Length - 1
                    If Sproxies2(i2).StartsWith("$") Then
                        tmp.Add(Sproxies2(i2).Remove(0, 1))
                    ElseIf Sproxies2(i2).Contains("HasBeenMigratedTo") = False AndAlso Sproxies2(i2).StartsWith("MIGRATED:") = False Then
                        tmp.Add(Sproxies2(i2))

                    End If

                Next
                Sproxies2 = tmp.ToArray
            End If
            If AdditionalAddresses IsNot Nothing AndAlso AdditionalAddresses.Length > 0 Then
                Dim temp As String = ""
                ' The current target addresses act as the source side here and preservation is
                ' off, so only their uppercase primaries count. Primaries inside
                ' AdditionalAddresses are lowered unless the first-entry fallback picks one.
                Tproxies2 = DoEmailAddresses(Tproxies2, AdditionalAddresses, False, temp)
            End If
            If targetde.Properties.Contains(My.Resources.Strings.ProxyAddresses) Then
                Dim temp As String = ""
                ' Merges again against a fresh read of the target's own addresses, this time
                ' preserving those primaries, so the target's current primary for each prefix
                ' survives the additions.
                Tproxies2 = DoEmailAddresses(Tproxies2, GetProxyAddressesFromDirEntry(targetde, False), True, temp)
            End If
            Dim PrimarySMTP As String = ""
            ' Final join: with PreserveTargetPrimaryAddresses False the source primary for a
            ' prefix wins, and with True the target's wins. PrimarySMTP receives the chosen SMTP
            ' primary with its "SMTP:" prefix, or stays empty when there is no smtp prefix.
            Dim JoinedProxys() As String = DoEmailAddresses(Sproxies2, Tproxies2, PreserveTargetPrimaryAddresses, PrimarySMTP)
            If JoinedProxys IsNot Nothing AndAlso JoinedProxys.Length > 0 Then
                ' The old values are copied before clearing so they can be written back if the new
                ' list is rejected.
                Dim OriginalProxys As New ArrayList(targetde.Properties(My.Resources.Strings.ProxyAddresses))
                ' The old values are cleared and committed first. A failure of that commit is
                ' ignored, and the merged list is still written.
                targetde.Properties(My.Resources.Strings.ProxyAddresses).Clear()

                Try
                    targetde.CommitChanges()



                Catch ex As Exception
                End Try

                targetde.Properties(My.Resources.Strings.ProxyAddresses).AddRange(JoinedProxys)
                If PrimarySMTP.IndexOf(":") + 1 <> 0 Then
                    targetde.Properties("mail").Value = PrimarySMTP.Remove(0, PrimarySMTP.IndexOf(":") + 1)
                Else
                    targetde.Properties("mail").Value = PrimarySMTP

                End If


                Try
                    targetde.CommitChanges()
                Catch ex As Exception
                    Try
                        ' On rejection the cache is reloaded, and the snapshot is written back
                        ' only if the target had values before. The joined list is returned
                        ' whether or not the restore works.
                        targetde.RefreshCache()
                        If OriginalProxys.Count > 0 Then
                            targetde.Properties(My.Resources.Strings.ProxyAddresses).Value = OriginalProxys.ToArray()
                            targetde.CommitChanges()
                        End If
                    Catch ex2 As Exception
                    End Try
                    Return New ArrayList(JoinedProxys)
                End Try

            Else
                Return New ArrayList(JoinedProxys)
            End If
        Catch ex As Exception

        End Try
        Return result

    End Function


    ''' <summary>
    ''' Merges two address arrays into one, grouped by lowercase prefix (the text before the first
    ''' colon) and deduplicated per prefix by the hash of the lowercased address. The first spelling
    ''' seen is kept, with source entries seen before target ones. Uppercase-prefixed entries count
    ''' as primaries, and both input arrays are rewritten in place with lowercase prefixes. Each
    ''' prefix gets an uppercase primary through up to three passes, and PrimarySMTP receives the
    ''' SMTP one.
    ''' </summary>
    Public Shared Function DoEmailAddresses(ByVal SourceProxyAddresses As String(), ByVal TargetProxyAddresses As String(), ByVal PreserveTargetPrimaryAddresses As Boolean, ByRef PrimarySMTP As String) As String()
        Dim STargetProxys As New Dictionary(Of String, String)
        Dim SSourceProxys As New Dictionary(Of String, String)
        Dim AllProxys As New Dictionary(Of String, Dictionary(Of Integer, String))

        'first collec the source and target primaries
        Try

            For i3 As Integer = 0 To SourceProxyAddresses.Length - 1

                ' Splitting with a count of 2 keeps any later colons inside the address, so
                ' "sip:a:b" yields "sip" and "a:b".
                Dim parts() As String = SourceProxyAddresses(i3).Split(":".ToCharArray(), 2)
                If Char.IsUpper(SourceProxyAddresses(i3)(0)) AndAlso SourceProxyAddresses(i3).Contains(":") Then

                    Try
                        SSourceProxys.Add(parts(0).ToLower, parts(1))
                    Catch ex As Exception

                    End Try
                    SourceProxyAddresses(i3) = String.Format("{0}:{1}", parts(0).ToLower, parts(1))

                End If
                If AllProxys.ContainsKey(parts(0).ToLower) = False Then

                    AllProxys.Add(parts(0).ToLower, New Dictionary(Of Integer, String))

                End If

                If AllProxys(parts(0).ToLower).ContainsKey(parts(1).ToLower.GetHashCode) = False Then
                    AllProxys(parts(0).ToLower).Add(parts(1).ToLower.GetHashCode, parts(1))
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            For i2 As Integer = 0 To TargetProxyAddresses.Length - 1
                Dim parts() As String = TargetProxyAddresses(i2).Split(":".ToCharArray(), 2)
                If Char.IsUpper(TargetProxyAddresses(i2)(0)) AndAlso TargetProxyAddresses(i2).Contains(":") Then
                    ' A duplicate target primary is not caught per entry; the Add exception ends
                    ' the target loop through the outer catch.
                    STargetProxys.Add(parts(0).ToLower, parts(1))
                    TargetProxyAddresses(i2) = String.Format("{0}:{1}", parts(0).ToLower, parts(1))
                End If
                If AllProxys.ContainsKey(parts(0).ToLower) = False Then

                    AllProxys.Add(parts(0).ToLower, New Dictionary(Of Integer, String))

                End If
                If AllProxys(parts(0).ToLower).ContainsKey(parts(1).ToLower.GetHashCode) = False Then
                    AllProxys(parts(0).ToLower).Add(parts(1).ToLower.GetHashCode, parts(1))
                End If
            Next
        Catch ex As Exception

        End Try

        For Each key As String In AllProxys.Keys
            Dim PrimaryFound As Boolean = False
            Dim subproxies As Dictionary(Of Integer, String) = AllProxys(key)


            If PreserveTargetPrimaryAddresses Then

                'thayralready sets the target then fix or add

                For Each proxyhash As Integer In New List(Of Integer)(subproxies.Keys)
                    If STargetProxys.ContainsKey(key) AndAlso (String.Equals(subproxies(proxyhash), STargetProxys(key), StringComparison.OrdinalIgnoreCase)) Then


                        subproxies(proxyhash) = subproxies(proxyhash).Insert(0, key.ToUpper & ":")


                        ' PrimarySMTP is set only for the smtp prefix; other prefixes still get a
                        ' primary but report nothing back.
                        If key.Equals("SMTP", StringComparison.OrdinalIgnoreCase) Then
                            PrimarySMTP = subproxies(proxyhash)
                        End If

                        PrimaryFound = True

                    Else

                        'not primary src or tgt so must be non primary
                        subproxies(proxyhash) = subproxies(proxyhash).Insert(0, key & ":")

                    End If
                Next
            End If
            If PrimaryFound = False Then

                'not as good but for some reason target primary addresses withh addition protocoals seemde not preserved, so lets try somthing liks the orignina
                For Each proxyhash As Integer In New List(Of Integer)(subproxies.Keys)
                    If subproxies(proxyhash).StartsWith(key & ":", StringComparison.OrdinalIgnoreCase) Then

                        subproxies(proxyhash) = subproxies(proxyhash).Remove(0, key.Length + 1)

                    End If


                    If SSourceProxys.ContainsKey(key) AndAlso (String.Equals(subproxies(proxyhash), SSourceProxys(key), StringComparison.OrdinalIgnoreCase)) Then


                        subproxies(proxyhash) = subproxies(proxyhash).Insert(0, key.ToUpper & ":")

                        If key.Equals("SMTP", StringComparison.OrdinalIgnoreCase) Then
                            PrimarySMTP = subproxies(proxyhash)
                        End If
                        PrimaryFound = True
                    Else

                        'not primary src or tgt so must be non primary
                        subproxies(proxyhash) = subproxies(proxyhash).Insert(0, key & ":")

                    End If
                Next
            End If
            ' Pass three runs when neither side supplied a matching primary for this prefix. The
            ' first address the dictionary enumerates has the lowercase prefix from pass two
            ' replaced by the uppercase one, and the loop exits, so the rest keep lowercase
            ' prefixes.
            If PrimaryFound = False Then

                'leeoveer last resort need to taek the first one and make thtat a prim cause the src target shit is not working to keep primaties.

                For Each proxyhash As Integer In New List(Of Integer)(subproxies.Keys)
                    If subproxies(proxyhash).StartsWith(key & ":", StringComparison.OrdinalIgnoreCase) Then

                        subproxies(proxyhash) = subproxies(proxyhash).Remove(0, key.Length + 1)

                    End If


                    subproxies(proxyhash) = subproxies(proxyhash).Insert(0, key.ToUpper & ":")

                    If key.Equals("SMTP", StringComparison.OrdinalIgnoreCase) Then
                        PrimarySMTP = subproxies(proxyhash)
                    End If

                    Exit For
                Next
            End If
        Next

        ' Output follows the dictionaries' enumeration: grouped by prefix, then by address within
        ' each prefix.
        Dim final As New List(Of String)
        For Each set_ As Dictionary(Of Integer, String) In AllProxys.Values
            For Each proxy As String In set_.Values
                final.Add(proxy)
            Next

        Next
        Return final.ToArray

    End Function

    Public Shared Sub DoEmailAddressMigration(ByVal SourceDE As DirectoryEntry, ByVal TargetDE As DirectoryEntry, ByVal AdditionalAddresses() As String, ByVal Options As options)


        If LDAP.Common.GetStringProp(SourceDE, My.Resources.Strings.ProxyAddresses, vbCr) <> String.Empty Then
            Dim EmailAddressesText As String = EmailAddressCollectionToString(SourceDE)

        End If


        ' Runs the address merge with source primaries winning and without the migration-marker
        ' clean-up.
        Dim list_Addresses As ArrayList = DoEmailAddresses(SourceDE, TargetDE, False, AdditionalAddresses, False)

        If list_Addresses IsNot Nothing Then
            Dim tmp As Integer = list_Addresses.Count
        End If


    End Sub

    Public Shared Function EmailAddressCollectionToString(ByVal De As System.DirectoryServices.DirectoryEntry) As String


        Dim EmailAddressesText As String = String.Empty


        Dim EmailAddressCollection As System.DirectoryServices.PropertyValueCollection = Nothing

        If De Is Nothing Then
            Return String.Empty
        End If

        Try

            Try
                ' A refresh failure is ignored, and the cached values are used.
                De.RefreshCache()

            Catch ex As Exception

            End Try


            EmailAddressCollection = De.Properties(My.Resources.Strings.ProxyAddresses)

            If EmailAddressCollection Is Nothing Then
                Return String.Empty
            End If


            EmailAddressesText = vbNewLine + vbNewLine
            If EmailAddressCollection IsNot Nothing Then

                For Addy As Integer = 0 To EmailAddressCollection.Count - 1

                    EmailAddressesText = EmailAddressesText & EmailAddressCollection.Item(Addy).ToString & vbNewLine & vbNewLine
                Next


            End If


            Return EmailAddressesText
        Catch ex As Exception

            Return String.Empty

        End Try


    End Function
    ''' <summary>
    ''' Returns proxy addresses as "prefix:address" strings and never returns Nothing; a missing
    ''' entry, no addresses or any error give an empty array. When Is55Object is False it reads
    ''' proxyAddresses; when True it rebuilds the list from otherMailbox, rfc822Mailbox and
    ''' textEncodedORaddress.
    ''' </summary>
    Public Shared Function GetProxyAddressesFromDirEntry(ByVal DirEntry As DirectoryEntry, Optional ByVal Is55Object As Boolean = False) As String()
        If DirEntry Is Nothing Then
            Return New String() {}
        End If
        Dim proxyAddressesPropStr As String = My.Resources.Strings.ProxyAddresses

        ' The emptiness check applies only to the proxyAddresses path; the Is55Object path checks
        ' each of its own attributes separately.
        If Is55Object = False AndAlso LDAP.Common.GetStringProp(DirEntry, proxyAddressesPropStr, vbCr) = String.Empty Then
            Return New String() {}
        End If

        Try
            Dim proxies As New List(Of String)
            If Is55Object = False Then
                ' GetStringProp returns the values as one string, which is split back into
                ' individual addresses here.
                Dim set_ As String() = LDAP.Common.GetStringProp(DirEntry, proxyAddressesPropStr, vbCr).Split(vbCrLf)
                For Each Prox As String In set_
                    proxies.Add(Prox)
                Next
            Else
                Dim otherMailboxValues As String = LDAP.Common.GetStringProp(DirEntry, "otherMailbox", vbCr)
                If otherMailboxValues <> "" Then
                    Dim otherMailboxEntries() As String = otherMailboxValues.Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    For Each item As String In otherMailboxEntries


                        If item.Contains("$") Then


                            Dim parts() As String = item.ToString.Split(New String() {"$"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim proxyAddress As String = String.Empty

                            For i As Integer = 0 To parts.Length - 1
                                If i = 1 Then

                                    proxyAddress = proxyAddress & ":"

                                End If
                                If i > 1 Then
                                    proxyAddress = proxyAddress & "$" & parts(i)
                                Else
                                    proxyAddress = proxyAddress & parts(i)
                                End If

                            Next
                            proxies.Add(proxyAddress)

                        End If

                    Next
                End If
                ' A non-empty rfc822Mailbox is added as an "SMTP:" address and
                ' textEncodedORaddress as an "X400:" one. Their uppercase prefixes make them
                ' primaries for DoEmailAddresses.
                If LDAP.Common.GetStringProp(DirEntry, "rfc822Mailbox", vbCr) <> String.Empty Then
                    proxies.Add("SMTP:" & LDAP.Common.GetStringProp(DirEntry, "rfc822Mailbox", vbCr))

                End If
                If LDAP.Common.GetStringProp(DirEntry, "textEncodedORaddress", vbCr) <> String.Empty Then
                    proxies.Add("X400:" & LDAP.Common.GetStringProp(DirEntry, "textEncodedORaddress", vbCr))

                End If

            End If

            Return proxies.ToArray()

        Catch

            Return New String() {}

        End Try
    End Function


End Class
