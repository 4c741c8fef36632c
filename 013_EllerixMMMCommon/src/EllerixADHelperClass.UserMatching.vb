' Matches a migration source recipient to a user object in a target directory and copies the
' target's identity and Exchange mailbox details back onto the migration selection. MatchUser
' drives the flow. It first tries a link-attribute lookup through FindMatchBasedOnGUID when the
' target has a link attribute configured and the source carries a GUID. It then falls back to
' GetLdapUser, which builds an attribute-based filter and searches the target domain controller.
' From the matched directory entry it fills the target fields, parses homeMDB into database and
' storage-group names, and loads system mailbox details, while the remaining helpers escape filter
' values, read extension attributes and proxy addresses, look up a user by account name and test
' host names for an IP form.
Imports System.DirectoryServices
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Ellerix.MMMCommon.DomainObjects
Imports Ellerix.MMMCommon.ObjectExtensions
Imports Ellerix.CommonClasses.LDAP

Partial Public Class EllerixADHelperClass

    Partial Public Class EllerixADHelper


#Region "DirectoryEntry -> SearchResult functions"

        ''' <summary>
        ''' This function serves as a direct retrieval function for a user (specifically on LOS). Prefer this function for LOS because of quickness.
        ''' </summary>
        Public Shared Function GetLdapUser(ByVal sourceCredentials As ADEnvironment, ByVal targetCredentials As ADEnvironment, ByVal recipient As MigrationSelection, Optional ByVal SearchRoot As String = "") As SearchResult

            ' Returns Nothing rather than throwing when the target environment or the selection is
            ' missing. sourceCredentials is not checked here; it is read later, and only on the
            ' custom-match path.
            If targetCredentials Is Nothing Then Return Nothing

            If recipient Is Nothing Then Return Nothing

            Dim recipientDe As DirectoryEntry = Nothing


            Dim SearchRootString As New String(String.Empty)
            If SearchRoot = String.Empty Then
                SearchRootString = String.Concat("LDAP://", targetCredentials.DomainController.DomainControllerName, ":", targetCredentials.DomainController.LdapPort)
            Else
                SearchRootString = String.Concat("LDAP://", targetCredentials.DomainController.DomainControllerName, ":", targetCredentials.DomainController.LdapPort, "/", SearchRoot)
            End If

            Try
                ' When both the domain and the user name are empty, the entry is opened with empty
                ' credentials; otherwise the target's stored domain, user and password are used.
                If targetCredentials.DomainController.Domain = String.Empty And targetCredentials.DomainController.UserName = String.Empty Then
                    recipientDe = GetAdObject(SearchRootString, "", "", "")
                Else
                    recipientDe = GetAdObject(SearchRootString, targetCredentials.DomainController.Domain, targetCredentials.DomainController.UserName, targetCredentials.DomainController.Password)
                End If

                ' Reading Guid forces the bind to happen now, so a bad path or credential fails
                ' inside this Try and yields Nothing instead of failing later in the search.
                Dim guid As String = recipientDe.Guid.ToString()

            Catch ex As Exception
                ' The entry is disposed here only on failure; on success it is handed to the Using
                ' block below, which disposes it after the search.
                If recipientDe IsNot Nothing Then recipientDe.Dispose()
                Return Nothing
            End Try

            Dim props() As String = { _
                "uid", "givenname", "sn", "employeeID", "homePhone", _
                "mobile", "telephoneNumber", "pager", "title", "department", "displayName", _
                "distinguishedName", "sAMAccountName", "userPrincipalName", "ou", "msExchHomeServerName", _
                "mail", "co", "company", "facsimileTelephoneNumber", "info", _
                "l", "otherMailbox", "physicalDeliveryOfficeName", "postalAddress", "postalCode", _
                "secretary", "st", "telephoneAssistant", "description", "msExchHideFromAddressLists", _
                "protocolSettings", "mailNickname", "altRecipient", "deliverAndRedirect", "proxyAddresses", "adminDescription"}

            Dim filter As String = String.Empty

            ' Custom matching applies only when UseCustomAutoMatch is true and
            ' CustomAutoMatchParams is non-empty. The parameter has the form
            ' sourceAttribute:targetAttribute, split at the first colon, so
            ' employeeID:employeeNumber reads employeeID from the source user and searches the
            ' target for an equal employeeNumber.
            If CBool(HelperClass.ObtainAppSetting("UseCustomAutoMatch", HelperClass.AppSettingType.LOGICALTYPE)) AndAlso _
                HelperClass.ObtainAppSetting("CustomAutoMatchParams", HelperClass.AppSettingType.STRINGTYPE) <> String.Empty Then

                Dim customParams As String = CStr(HelperClass.ObtainAppSetting("CustomAutoMatchParams", HelperClass.AppSettingType.STRINGTYPE).Trim)
                Dim sourceObjectProperty As String = customParams.Substring(0, customParams.IndexOf(":"))
                Dim targetObjectProperty As String = customParams.Substring(customParams.IndexOf(":") + 1)

                Dim sourceUserPropertyValue As String = Nothing
                Dim ncDeFromDb As DirectoryEntry = Nothing
                With sourceCredentials.DomainController
                    ' The source user is opened by its stored DN on the source domain controller;
                    ' the last argument to GetAdObject is true when the source server is not
                    ' AD-based.
                    sourceUserPropertyValue = String.Concat("LDAP://", .DomainControllerName, ":", .LdapPort, "/", recipient.SourceRecipient.DN)
                    ncDeFromDb = GetAdObject(sourceUserPropertyValue, .Domain, .UserName, .Password, Not EllerixDomainController.IsAdBasedLdapServer(sourceCredentials.DomainController))
                End With

                ' The source value is escaped so that parentheses, asterisks and backslashes match
                ' literally; for example, a(b) becomes a\28b\29. The source entry is only needed
                ' for this one read and is disposed straight after.
                filter = String.Format("(&(objectclass=user)({0}={1}))", targetObjectProperty, EscapeLdapFilterValue(EllerixADHelperClass.GetStringProp(ncDeFromDb, sourceObjectProperty)))
                If ncDeFromDb IsNot Nothing Then ncDeFromDb.Dispose()
            Else
                ' Default matching ORs several identity attributes, so a hit on any one of them
                ' matches. With a primary SMTP address, the filter tries sAMAccountName, mail, any
                ' proxyAddresses value ending in smtp: plus the address (the leading wildcard
                ' allows any prefix), and mailNickname equal to the source account name.
                If recipient.SourceRecipient.PrimarySmtp(False) <> "" Then
                    filter = "(&(objectclass=user)(|(sAMAccountName=" & CleanSamAccountName(recipient.SourceRecipient.SamAccountName) & _
                    ")(mail=" & EscapeLdapFilterValue(recipient.SourceRecipient.PrimarySmtp(True)) & ")(proxyAddresses=*smtp:" & EscapeLdapFilterValue(recipient.SourceRecipient.PrimarySmtp(True)) & ")(mailNickname=" & EscapeLdapFilterValue(recipient.SourceRecipient.SamAccountName) & ")))"
                Else
                    ' Without an SMTP address, only the account name and the mail nickname are
                    ' compared.
                    filter = "(&(objectclass=user)(|(sAMAccountName=" & CleanSamAccountName(recipient.SourceRecipient.SamAccountName) & ")(mailNickname=" & EscapeLdapFilterValue(recipient.SourceRecipient.SamAccountName) & ")))"
                End If
            End If

            ' Both Using blocks dispose the searcher and the bound search root on every exit,
            ' including the early Return statements inside.
            Using recipientDe
            Using sr = Common.CreateDirectorySearcher(False, recipientDe, SearchScope.Subtree, filter, props)
                Dim tempRecipient As SearchResult = Nothing
                Try
                    ' Only the first result returned by the search is used, even if the OR filter
                    ' fits several target users.
                    tempRecipient = sr.FindOne()
                    If Not tempRecipient Is Nothing Then
                        ' A hit whose account name contains DRU_ is rejected as no match, and
                        ' search errors also give Nothing, so callers see one outcome for both
                        ' cases.
                        If EllerixADHelperClass.GetSRStringProp(tempRecipient, "sAMAccountName").Contains("DRU_") Then
                            Return Nothing
                        End If
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
                Return tempRecipient
            End Using
            End Using

        End Function

#End Region

        ''' <summary>
        ''' Resolves the target user for recipient and writes the match into
        ''' recipient.TargetRecipient, MailboxMergeState and Matched, then returns Matched. A
        ''' caller-supplied UseThisDEForMatch skips both lookups and is used directly as the match;
        ''' it stays owned by the caller. Any exception is logged and turns into False.
        ''' </summary>
        Public Shared Function MatchUser(ByVal IsOffice365 As Boolean, ByVal sourceCredentials As ADEnvironment, ByVal targetCredentials As ADEnvironment, ByRef recipient As MigrationSelection, ByVal Is55source As Boolean, Optional ByVal UseThisDEForMatch As DirectoryEntry = Nothing, Optional ByVal SearchRoot As String = "", Optional ByVal Ex2013PowerShell As Object = Nothing, Optional ByVal DataOnlyMode As Boolean = False) As Boolean


            If recipient Is Nothing Then Return False
            If targetCredentials Is Nothing Then Return False

            Dim resTemp As SearchResult = Nothing
            Dim MigrationStoreResult As DirectoryEntry = Nothing
            Dim targetMailStoreArray As New List(Of String)

            Try

                If UseThisDEForMatch Is Nothing Then
                    Dim linkAttribute As String = String.Empty
                    ' The link attribute is read from product settings stored on the target domain
                    ' controller, and only for non-5.5 sources. Any failure reading them is
                    ' swallowed and leaves linkAttribute empty, which skips the GUID lookup.
                    If Not Is55source Then
                        Try
                            Using s As New CommonClasses.SolutionSettingsManager.SolutionSettings(targetCredentials.DomainController.DomainControllerName, CInt(targetCredentials.DomainController.LdapPort), targetCredentials.DomainController.UserName, targetCredentials.DomainController.Domain, targetCredentials.DomainController.Password)
                                Dim settings = s.Products.Product("Ellerix Collaboration Suite").Settings
                                If settings IsNot Nothing Then
                                    If settings.ContainsKey("LinkAttribute") Then
                                        linkAttribute = settings.Value("LinkAttribute")
                                    End If
                                End If
                            End Using
                        Catch ex As Exception
                        End Try
                    End If

                    If Not String.IsNullOrEmpty(linkAttribute) Then
                        ' The GUID lookup needs the source GUID in AdditionalProperties. The entry
                        ' returned by DomainController(False) is closed and disposed once the
                        ' search finishes.
                        If recipient.SourceRecipient.AdditionalProperties.ContainsKey("GUID") Then
                            Dim targetGC As DirectoryEntry = targetCredentials.DomainController(False)
                            If targetGC IsNot Nothing Then
                                resTemp = FindMatchBasedOnGUID(targetGC, CStr(recipient.SourceRecipient.AdditionalProperties("GUID")), linkAttribute)
                                targetGC.Close()
                                targetGC.Dispose()
                            End If
                        End If
                    End If

                    ' GetLdapUser runs when there is no link attribute, no source GUID, or no user
                    ' whose link attribute holds that GUID.
                    If resTemp Is Nothing Then
                        resTemp = GetLdapUser(sourceCredentials, targetCredentials, recipient, SearchRoot)
                    End If

                End If

                If resTemp IsNot Nothing OrElse UseThisDEForMatch IsNot Nothing Then

                    'This code is of little use in most situations as we do not need a DE to move around data or much of anything else. The only thing we need is actually the name of the domain controller which we can get alternatively without pulling the DE
                    ' We are leaving it in place until we can figure out way to keep this logic because user searching/browsing UI is pulling the DE only.
                    If UseThisDEForMatch Is Nothing Then
                        ' This entry is created here from the search result, so the Finally block
                        ' disposes it.
                        MigrationStoreResult = resTemp.GetDirectoryEntry()
                    Else
                        MigrationStoreResult = UseThisDEForMatch
                    End If

                    ' A non-empty msExchHomeServerName marks the target as mail-enabled. Without
                    ' it, DataOnlyMode treats the user as unmatched by jumping to NotMatched;
                    ' otherwise the match stands with TargetMailEnabled False.
                    If EllerixADHelperClass.GetStringProp(MigrationStoreResult, "msExchHomeServerName") <> "" Then
                        recipient.TargetRecipient.TargetMailEnabled = True
                    Else
                        If DataOnlyMode Then
                            GoTo NotMatched
                        Else
                            recipient.TargetRecipient.TargetMailEnabled = False
                        End If
                    End If

                    ' The container is the parent object's distinguishedName, and the GUID is
                    ' stored both as text and as a Guid value.
                    recipient.TargetRecipient.TargetContainer = EllerixADHelperClass.GetStringProp(MigrationStoreResult.Parent, "distinguishedName")
                    recipient.TargetRecipient.AdditionalProperties("GUID") = MigrationStoreResult.Guid.ToString()
                    recipient.TargetRecipient.AdditionalProperties("GUIDasGUID") = MigrationStoreResult.Guid
                    recipient.TargetRecipient.TargetDisplayName = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "displayName")
                    recipient.TargetRecipient.TargetDN = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "distinguishedName")
                    recipient.TargetRecipient.IsOffice365Based = IsOffice365
                    recipient.TargetRecipient.TargetLegacyExchangeDN = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "legacyExchangeDN")
                    ' Proxy addresses are replaced only when the target has some, so an empty
                    ' attribute leaves TargetProxyAddresses as it was.
                    If EllerixADHelperClass.GetStringProp(MigrationStoreResult, "proxyAddresses") <> "" Then
                        recipient.TargetRecipient.TargetProxyAddresses = GetProxyAddressesFromDirEntry(MigrationStoreResult)
                    End If
                    recipient.TargetRecipient.TargetExtensionAttributes = GetExtensionAttributesFromDirEntry(MigrationStoreResult)
                    recipient.TargetRecipient.TargetMailboxAlias = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "mailNickname")
                    ' TargetMailStore and MailboxMergeState are reset before the homeMDB branch,
                    ' so a user without a mailbox database ends as Unassigned with an empty store,
                    ' whatever the selection held before.
                    recipient.TargetRecipient.TargetMailStore = String.Empty
                    recipient.TargetRecipient.TargetSamAccount = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "sAMAccountName")
                    recipient.TargetRecipient.TargetUserNativeADGuid = MigrationStoreResult.NativeGuid
                    recipient.TargetRecipient.TargetUpn = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "userPrincipalName")

                    recipient.MailboxMergeState = EnumAndConstant.MailboxState.Unassigned

                    Dim moveMailStoreDN As String = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "homeMDB")

                    If Not String.IsNullOrEmpty(moveMailStoreDN) Then

                        Try
                            ' Each match is the value of one RDN: the text after attr= (or a
                            ' dotted-number attribute type) up to the next comma that has no
                            ' backslash before it and starts another attr=, or up to the end.
                            ' CN=DB1,CN=SG1,CN=InformationStore,CN=SRV1 yields DB1, SG1,
                            ' InformationStore and SRV1. Parse errors are swallowed, leaving
                            ' whatever was added so far.
                            For Each MigrSrvResult As Match In Regex.Matches(moveMailStoreDN, "(?<=[a-zA-Z][a-zA-Z0-9-]*=|(?:[0-9]\" & ".?)+=)..*?(?=(?<!\\),(?:[a-z" & "A-Z][a-zA-Z0-9-]*=|(?:[0-9]\" & ".?)+=)|$)", RegexOptions.IgnoreCase)
                                targetMailStoreArray.Add(MigrSrvResult.Value)
                            Next
                        Catch ex As Exception
                        End Try

                        recipient.TargetRecipient.TargetMailStoreDN = moveMailStoreDN

                        ' The mailbox database entry is opened from homeMDB and the system mailbox
                        ' details are read from it. Both clones are disposed before any error in
                        ' those details is rethrown.
                        Dim MigrationStoreDEClone As DirectoryEntry = Common.CloneDirEntry(MigrationStoreResult, moveMailStoreDN)
                        Dim MigrationStoreDEOwningServer As DirectoryEntry = Common.CloneDirEntry(MigrationStoreDEClone, Common.GetStringProp(MigrationStoreDEClone, "msExchOwningServer"))

                        ' keep system mailbox info per target recipient - populate system mailbox details from AD
                        Dim targetSystemMailboxdetails As Utilities.SystemMailboxDetails = Utilities.SystemMailboxDetailsFromDatabase(MigrationStoreDEClone, IsOffice365)
                        If MigrationStoreDEOwningServer IsNot Nothing Then MigrationStoreDEOwningServer.Dispose()
                        If MigrationStoreDEClone IsNot Nothing Then MigrationStoreDEClone.Dispose()
                        ' An error recorded while reading system mailbox details goes to the outer
                        ' handler, which logs it and returns False; fields already written to the
                        ' recipient stay set.
                        If targetSystemMailboxdetails.HadError Then
                            Throw targetSystemMailboxdetails.Lasterror
                        End If
                        ' The server value is converted from a network address to a host name
                        ' before it is stored; the other values are copied as read.
                        recipient.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = Common.GetFQDNFromNetworkAddress(targetSystemMailboxdetails.SystemMailboxServer)
                        recipient.TargetRecipient.AdditionalProperties("TargetSysMbxDN") = targetSystemMailboxdetails.SystemMailboxLegDn
                        recipient.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN") = targetSystemMailboxdetails.SystemMailboxServerLegDN
                        recipient.TargetRecipient.AdditionalProperties("TargetSysMbxServerSite") = targetSystemMailboxdetails.SystemMailboxServerSite
                        recipient.TargetRecipient.AdditionalProperties("TargetSysMbxServerDistinguishedName") = targetSystemMailboxdetails.SystemMailboxServerDistinguishedName
                        recipient.TargetRecipient.AdditionalProperties("TargetSysMbxDatabaseDistinguishedName") = targetSystemMailboxdetails.SystemMailboxDatabaseDistinguishedName
                        targetSystemMailboxdetails = Nothing

                        'Populate RegEx information
                        If targetMailStoreArray IsNot Nothing Then
                            ' The first two parsed RDN values are the database and its storage
                            ' group, so DB1 and SG1 give cn=DB1 and cn=SG1, and the mailbox is
                            ' marked Merge. With fewer than two values the indexing throws, and
                            ' the outer handler returns False.
                            recipient.TargetRecipient.TargetMailStore = "cn=" & targetMailStoreArray(0)
                            recipient.TargetRecipient.TargetStorageGroup = "cn=" & targetMailStoreArray(1)
                            recipient.MailboxMergeState = EnumAndConstant.MailboxState.Merge
                        End If

                        Dim positionOfCn As Integer = 0
                        ' The server name is the text after the last CN=, matched ignoring case,
                        ' so .../cn=Servers/cn=SRV1 gives SRV1. When CN= is absent or occurs only
                        ' at position 0, the whole value is kept.
                        positionOfCn = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "msExchHomeServerName").LastIndexOf("CN=", StringComparison.OrdinalIgnoreCase)
                        If positionOfCn > 0 Then
                            recipient.TargetRecipient.TargetServerName = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "msExchHomeServerName").Substring(positionOfCn + 3)
                        Else
                            recipient.TargetRecipient.TargetServerName = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "msExchHomeServerName")
                        End If

                        ' For 5.5 source recipients, a target whose legacyExchangeDN equals the
                        ' source's, ignoring case, has its Exchange target fields cleared and is
                        ' marked not mail-enabled and Unassigned.
                        If recipient.SourceRecipient.Is55Recipient Then
                            If recipient.TargetRecipient.TargetLegacyExchangeDN.ToLower() = recipient.SourceRecipient.LegacyExchangeDN.ToLower Then
                                recipient.TargetRecipient.TargetServerName = String.Empty
                                recipient.TargetRecipient.TargetMailStore = String.Empty
                                recipient.TargetRecipient.TargetStorageGroup = String.Empty
                                recipient.MailboxMergeState = EnumAndConstant.MailboxState.Unassigned
                                recipient.TargetRecipient.TargetLegacyExchangeDN = String.Empty
                                recipient.TargetRecipient.TargetMailEnabled = False
                                recipient.TargetRecipient.TargetExchangeServerDN = String.Empty
                                recipient.TargetRecipient.TargetMailStoreDN = String.Empty
                            End If
                        End If
                    Else
                        recipient.MailboxMergeState = EnumAndConstant.MailboxState.Unassigned
                    End If

                    ' Runs after the homeMDB branch for every match, so this field always ends up
                    ' holding msExchHomeServerName, including after the 5.5 clearing above.
                    recipient.TargetRecipient.TargetExchangeServerDN = EllerixADHelperClass.GetStringProp(MigrationStoreResult, "msExchHomeServerName")

                    recipient.Matched = True
                Else
' Reached both from the Else branch and from the DataOnlyMode jump above.
NotMatched:
                    recipient.Matched = False
                End If
            Catch ex As Exception
                ' One entry is appended per failure to MatchUserFailures.txt in the application
                ' folder. Each entry has a sortable timestamp, the process name, the source
                ' display name, the message, and the stack trace with "Ellerix" replaced by
                ' "Application", ignoring case.
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\MatchUserFailures.txt", DateAndTime.Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & _
                                      recipient.SourceRecipient.DisplayName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbCrLf & vbCrLf)
                ' The result is False while recipient.Matched keeps whatever value it had before
                ' the failure.
                Return False
            Finally
                ' Only an entry this method created from the search result is disposed; a
                ' caller-supplied entry is left open for the caller.
                If UseThisDEForMatch Is Nothing AndAlso MigrationStoreResult IsNot Nothing Then MigrationStoreResult.Dispose()
            End Try

            Return recipient.Matched

        End Function

        ''' <summary>
        ''' Finds the first person user in the subtree of Gc whose LinkAttribute equals
        ''' SourceDeGuid. Returns Nothing when Gc is Nothing, the GUID is null or empty, the
        ''' searcher is Nothing, or nothing matches.
        ''' </summary>
        Public Shared Function FindMatchBasedOnGUID(ByVal Gc As DirectoryEntry, ByVal SourceDeGuid As String, ByVal LinkAttribute As String) As SearchResult

            Dim res As SearchResult = Nothing

            If Gc IsNot Nothing Then
                If Not String.IsNullOrEmpty(SourceDeGuid) Then

                    Dim params() As String = {SourceDeGuid, LinkAttribute}

                    Dim properties() As String = _
                    {"uid", "givenname", "sn", "employeeID", "homePhone", _
                       "mobile", "telephoneNumber", "pager", "title", "department", "displayName", _
                       "distinguishedName", "sAMAccountName", "userPrincipalName", "ou", "msExchHomeServerName", _
                       "mail", "co", "company", "facsimileTelephoneNumber", "info", _
                       "l", "otherMailbox", "physicalDeliveryOfficeName", "postalAddress", "postalCode", _
                       "secretary", "st", "telephoneAssistant", "description", "msExchHideFromAddressLists", _
                       "protocolSettings", "mailNickname", "altRecipient", "deliverAndRedirect", "proxyAddresses", "adminDescription"}

                    ' The placeholders are swapped so the attribute name comes first. For example,
                    ' LinkAttribute extensionAttribute1 and GUID g give
                    ' (&(objectCategory=person)(objectClass=user)(extensionAttribute1=g)).
                    Dim filter As String = String.Format("(&(objectCategory=person)(objectClass=user)({1}={0}))", params)

                    Using s = Common.CreateDirectorySearcher(False, Gc, SearchScope.Subtree, filter, properties)
                        If s IsNot Nothing Then
                            Dim tempRes = s.FindOne
                            If tempRes IsNot Nothing Then
                                res = tempRes
                            Else
                                res = Nothing
                            End If
                        End If
                    End Using

                End If
            End If

            Return res

        End Function

        ''' <summary>
        ''' Returns fifteen slots: index 0 holds extensionAttribute1 and index 14 holds
        ''' extensionAttribute15. An empty attribute leaves its slot Nothing, while a read error
        ''' stores an empty string.
        ''' </summary>
        Private Shared Function GetExtensionAttributesFromDirEntry(ByVal DE As DirectoryEntry, Optional ByVal Is55 As Boolean = False) As String()

            Dim extAttreturn(14) As String
            For i = 1 To 15
                Try
                    If EllerixADHelperClass.GetStringProp(DE, "extensionAttribute" & i.ToString()) <> "" Then
                        extAttreturn(i - 1) = EllerixADHelperClass.GetStringProp(DE, "extensionAttribute" & i.ToString())
                    End If
                Catch ex As Exception
                    extAttreturn(i - 1) = ""
                End Try
            Next


            Return extAttreturn

        End Function

        ''' <summary>
        ''' Builds prefix:address strings. Returns an empty array for a Nothing entry, for a non-5.5
        ''' entry without proxyAddresses, or on any error.
        ''' </summary>
        Private Shared Function GetProxyAddressesFromDirEntry(ByVal DirEntry As DirectoryEntry, Optional ByVal Is55Object As Boolean = False) As String()

            If DirEntry Is Nothing Then Return New String() {}
            If Not Is55Object AndAlso EllerixADHelperClass.GetStringProp(DirEntry, "proxyAddresses") = "" Then Return New String() {}

            Try

                Dim tempProxyAddresses As New List(Of String)

                'Is55Object is the parameter which specifies whether we should be query proxyaddresses property of 55 object 
                'being passed or a 2003 object, Is55Object is false that means we should consider proxyaddresses value from 
                'the 2003 object a
                'Else the proxyaddresses value of 2003 would be same as that of 5.5 "otherMailbox" property

                If Not Is55Object Then
                    ' The multi-valued text from GetStringProp is split on carriage returns, with
                    ' empty pieces dropped, so each value becomes one entry.
                    For Each proxyAddress In EllerixADHelperClass.GetStringProp(DirEntry, "proxyAddresses").Split(ControlChars.Cr.ToString().ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                        tempProxyAddresses.Add(proxyAddress)
                    Next
                Else
                    If EllerixADHelperClass.GetStringProp(DirEntry, "otherMailbox") <> "" Then
                        For Each otherMailBox In EllerixADHelperClass.GetStringProp(DirEntry, "otherMailbox").Split(ControlChars.Cr.ToString().ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                            ' For 5.5 entries, only otherMailbox values containing $ are used. The
                            ' first piece becomes the prefix, a colon follows, and later pieces
                            ' are joined back with $, so smtp$user$x becomes smtp:user$x. Empty
                            ' pieces are dropped, so a$$b gives a:b.
                            If otherMailBox.Contains("$") Then
                                Dim MailBoxSplit As String() = otherMailBox.Split("$".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                                Dim toAddString As String = String.Empty
                                For Count As Integer = 0 To MailBoxSplit.Length - 1
                                    If Count = 1 Then toAddString += ":"
                                    If Count > 1 Then
                                        toAddString += "$" + MailBoxSplit(Count)
                                    Else
                                        toAddString += MailBoxSplit(Count)
                                    End If
                                Next
                                tempProxyAddresses.Add(toAddString)
                            End If
                        Next
                    End If

                    ' The rfc822Mailbox and textEncodedORaddress values are added last, as SMTP:
                    ' and X400: entries, when present.
                    If EllerixADHelperClass.GetStringProp(DirEntry, "rfc822Mailbox") <> "" Then tempProxyAddresses.Add("SMTP" + ":" + EllerixADHelperClass.GetStringProp(DirEntry, "rfc822Mailbox"))
                    If EllerixADHelperClass.GetStringProp(DirEntry, "textEncodedORaddress") <> "" Then tempProxyAddresses.Add("X400" + ":" + EllerixADHelperClass.GetStringProp(DirEntry, "textEncodedORaddress"))

                End If

                Return tempProxyAddresses.ToArray()

            Catch
                Return New String() {}
            End Try

        End Function

        ''' <summary>
        ''' Returns the distinguishedName of the first person user with the given account name under
        ''' the root from GetFirstGcSearchRoot. Returns an empty string for Nothing input or any
        ''' error. The name is escaped before it enters the filter.
        ''' </summary>
        Private Function SearchForDupeUser(ByVal Dc As ADEnvironment, ByVal SamAccountName As String) As String

            Dim search As DirectorySearcher = Nothing
            If Dc Is Nothing OrElse SamAccountName Is Nothing Then Return String.Empty

            Dim DupeWarning As String = String.Empty
            Try
                Using GcRoot = Dc.DomainController.GetFirstGcSearchRoot()
                    Using searcher = Common.CreateDirectorySearcher(False, GcRoot, SearchScope.Subtree, "(&(objectCategory=person)(objectClass=user)(sAMAccountName=" & EscapeLdapFilterValue(SamAccountName) & "))", New String() {"cn", "distinguishedName"})
                        Dim resp As SearchResult = searcher.FindOne()
                        DupeWarning = Ellerix.CommonClasses.LDAP.Common.GetSRStringProp(resp, "distinguishedName", , )
                        Return DupeWarning
                    End Using
                End Using
            Catch ex As Exception
                Return String.Empty
            End Try
            Return DupeWarning
        End Function


        ''' <summary>
        ''' Escapes backslash, asterisk, parentheses and NUL as a backslash plus two hex digits, so
        ''' a value matches literally inside an LDAP filter; a*b becomes a\2ab and C:\x becomes
        ''' C:\5cx. Each input character is handled once, so a backslash already in the value is
        ''' escaped rather than read as an escape. Null or empty input returns an empty string.
        ''' </summary>
        Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
            If String.IsNullOrEmpty(value) Then Return String.Empty
            Dim sb As New System.Text.StringBuilder(value.Length)
            For Each c As Char In value
                Select Case c
                    Case "\"c : sb.Append("\5c")
                    Case "*"c : sb.Append("\2a")
                    Case "("c : sb.Append("\28")
                    Case ")"c : sb.Append("\29")
                    Case ControlChars.NullChar : sb.Append("\00")
                    Case Else : sb.Append(c)
                End Select
            Next
            Return sb.ToString()
        End Function

        Public Shared Function IsIpAddress(ByVal HostName As String) As Boolean

            Try
                If HelperClass.ObtainAppSetting("AllowHostIPAddress", HelperClass.AppSettingType.LOGICALTYPE) = True Then
                    Return False
                Else
                    Return Regex.IsMatch(HostName, "\b\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}\b")
                End If
            Catch
                Return False
            End Try
        End Function

    End Class

End Class
