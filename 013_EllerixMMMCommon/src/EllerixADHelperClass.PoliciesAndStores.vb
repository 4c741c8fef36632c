' Reads Exchange configuration from Active Directory through System.DirectoryServices and maps it
' onto domain objects: UM mailbox policies, mailbox management policies, mailbox databases and
' dry-run users. It also probes whether a container can be written to. Each reader builds an LDAP
' path from a domain controller and a distinguished name, binds through GetAdObject with optional
' credentials, and then either walks the children or runs a subtree search, copying attributes
' onto new objects before it releases the bound entry. The two policy readers return Nothing
' instead of an empty list when the bind fails or nothing matches. GetExistingDryRunObjects always
' hands back a list, which may be empty.
Imports System.DirectoryServices
Imports Ellerix.MMMCommon.DomainObjects
Imports Ellerix.CommonClasses.LDAP

Partial Public Class EllerixADHelperClass
    Partial Public Class EllerixADHelper

        ''' <summary>
        ''' Enumerates only the immediate children of the UM policies container and keeps those
        ''' whose schema class name contains the UM policy class constant. The result is an
        ''' ArrayList of ExUMmBxPolicy. It is Nothing when the organization DN is empty or
        ''' unreadable, when the bind fails, or when no child matched.
        ''' </summary>
        Public Shared Function GetUMMailboxPolicies(ByVal adinfo As ADEnvironment, Optional ByVal Domain As String = "", Optional ByVal Username As String = "", Optional ByVal password As String = "") As ArrayList
            Dim PByList As ArrayList = Nothing
            Try
                ' If ExchangeOrgInfo itself is Nothing, the exception is caught and Exit Function
                ' returns Nothing, the same result as for an empty DN.
                If adinfo.ExchangeOrgInfo.DistinguishedName = String.Empty Then Exit Function
            Catch ex As Exception
                Exit Function
            End Try
            Dim _DirLocation As String = adinfo.DomainController.DomainControllerName & "/" & EnumAndConstant.UMMailboxPoliciesLocation & adinfo.ExchangeOrgInfo.DistinguishedName
            Dim adsi As System.DirectoryServices.DirectoryEntry = GetAdObject(_DirLocation, Domain, Username, password, False, False, Nothing)
            If adsi Is Nothing Then Exit Function
            Dim _UMPolicyList As New ArrayList
            For Each policy As System.DirectoryServices.DirectoryEntry In adsi.Children
                ' A failure on one child, even when reading SchemaClassName, skips only that child
                ' and the loop moves on.
                Try
                    If policy.SchemaClassName.Contains(EnumAndConstant.UMpolicySchemaClass) Then
                        Dim umMBPolicy As New ExUMmBxPolicy
                        ' Each attribute sits in its own Try, so an unreadable attribute leaves
                        ' only that field at its default and the remaining fields still fill.
                        Try
                            umMBPolicy.distinguishedName = GetStringProp(policy, "distinguishedName", vbCr)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.PolicyName = GetStringProp(policy, "name", vbCr)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.whenChanged = GetProp(policy, "whenChanged", False)
                            umMBPolicy.whenCreated = GetProp(policy, "whenCreated", False)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMLogonFailuresBeforePINReset = GetProp(policy, "msExchUMLogonFailuresBeforePINReset", False)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMMailboxPolicyDialPlanLink = GetStringProp(policy, "msExchUMMailboxPolicyDialPlanLink", vbCr)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMMaxGreetingDuration = GetProp(policy, "msExchUMMaxGreetingDuration", False)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMPinPolicyAccountLockout = GetProp(policy, "msExchUMPinPolicyAccountLockout", False)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMPinPolicyExpiryDays = GetProp(policy, "msExchUMPinPolicyExpiryDays", False)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMPinPolicyMinPasswordLength = GetProp(policy, "msExchUMPinPolicyMinPasswordLength", False)
                        Catch ex As Exception
                        End Try
                        Try
                            umMBPolicy.msExchUMPinPolicyNumberOfPreviousPasswordsDisallowed = GetProp(policy, "msExchUMPinPolicyNumberOfPreviousPasswordsDisallowed", False)
                        Catch ex As Exception
                        End Try

                        Try
                            umMBPolicy.msExchUMEnabledText = GetStringProp(policy, "msExchUMEnabledText", vbCr)
                        Catch ex As Exception
                        End Try

                        Try
                            umMBPolicy.msExchUMFaxId = GetStringProp(policy, "msExchUMFaxId", vbCr)
                        Catch ex As Exception
                        End Try

                        Try
                            umMBPolicy.msExchUMFaxMessageText = GetStringProp(policy, "msExchUMFaxMessageText", vbCr)
                        Catch ex As Exception
                        End Try

                        Try
                            umMBPolicy.msExchUMResetPINText = GetStringProp(policy, "msExchUMResetPINText", vbCr)
                        Catch ex As Exception
                        End Try

                        Try
                            umMBPolicy.msExchUMVoiceMailText = GetStringProp(policy, "msExchUMVoiceMailText", vbCr)
                        Catch ex As Exception
                        End Try
                        Try
                            ' GetProp may return a single object or an Array for this attribute,
                            ' so both shapes become an ArrayList. For example, an Array of three
                            ' values gives three AssociatedUsers, while an empty Array leaves
                            ' AssociatedUsers unset.
                            Dim mtemplate As Object = GetProp(policy, "msExchUMTemplateBL", False)

                            If Not mtemplate Is Nothing Then
                                If TypeOf (mtemplate) Is Array Then
                                    If CType(mtemplate, Array).Length <> 0 Then
                                        umMBPolicy.AssociatedUsers = New ArrayList

                                        For Each member As Object In mtemplate
                                            umMBPolicy.AssociatedUsers.Add(member)
                                        Next
                                    End If
                                Else
                                    umMBPolicy.AssociatedUsers = New ArrayList
                                    umMBPolicy.AssociatedUsers.Add(mtemplate)

                                End If

                            End If

                        Catch ex As Exception
                            ' A read failure yields an empty list rather than Nothing, so callers
                            ' see an empty list here.
                            umMBPolicy.AssociatedUsers = New ArrayList
                        End Try

                        ' The policy is added even when some of its fields could not be read.
                        _UMPolicyList.Add(umMBPolicy)
                    End If

                Catch ex As Exception
                End Try
            Next
            Try
                ' A failure to close is ignored so the collected policies are still returned.
                adsi.Close()
            Catch ex As Exception
            End Try

            ' Zero matches are reported as Nothing, so callers must test for Nothing and not only
            ' for Count.
            If _UMPolicyList IsNot Nothing Then
                If _UMPolicyList.Count <> 0 Then PByList = _UMPolicyList Else PByList = Nothing
            End If
            Return PByList
        End Function


        ''' <summary>
        ''' Follows the same container walk as the UM reader but builds ExMgmtPolicy objects. The
        ''' four basic attributes are read without a guard, so an exception there propagates to the
        ''' caller instead of skipping the child.
        ''' </summary>
        Public Shared Function GetMailboxManagementPolicies(ByVal adinfo As ADEnvironment, Optional ByVal Domain As String = "", Optional ByVal Username As String = "", Optional ByVal password As String = "") As ArrayList
            Dim PByList As ArrayList = Nothing
            Try
                If adinfo.ExchangeOrgInfo.DistinguishedName = String.Empty Then Exit Function
            Catch ex As Exception
                Exit Function
            End Try
            Dim _DirLocation As String = adinfo.DomainController.DomainControllerName & "/" & EnumAndConstant.MailboxPoliciesLocation & adinfo.ExchangeOrgInfo.DistinguishedName
            Dim adsi As System.DirectoryServices.DirectoryEntry = GetAdObject(_DirLocation, Domain, Username, password, False, False, Nothing)
            If adsi Is Nothing Then Exit Function
            Dim _MoveRequestList As New ArrayList
            For Each policy As System.DirectoryServices.DirectoryEntry In adsi.Children
                If policy.SchemaClassName.Contains(EnumAndConstant.MailboxPoliciesSchemaClass) Then
                    Dim mbposolicy As New ExMgmtPolicy
                    ' Properties(...).Value gives Nothing for a missing attribute and is assigned
                    ' as is.
                    mbposolicy.distinguishedName = policy.Properties("distinguishedName").Value
                    mbposolicy.PolicyName = policy.Properties("name").Value
                    mbposolicy.whenChanged = policy.Properties("whenChanged").Value
                    mbposolicy.whenCreated = policy.Properties("whenCreated").Value
                    Try

                        ' When GetProp finds no value, RefreshCache asks the server for this one
                        ' attribute explicitly before the Properties collection is read.
                        If GetProp(policy, "msExchELCFolderLink", False) Is Nothing Then policy.RefreshCache(New String() {"msExchELCFolderLink"})

                        Dim list As PropertyValueCollection = policy.Properties("msExchELCFolderLink")
                        ' An absent attribute gives an empty collection, which leads to an empty
                        ' list. For example, two folder links become two DN strings in
                        ' AssociatedManagedFolders.
                        If Not list Is Nothing Then
                            If list.Count <> 0 Then
                                mbposolicy.AssociatedManagedFolders = New ArrayList
                                For i As Integer = 0 To (list.Count - 1)
                                    mbposolicy.AssociatedManagedFolders.Add(list(i).ToString)
                                Next
                            Else
                                mbposolicy.AssociatedManagedFolders = New ArrayList
                            End If

                        End If
                    Catch ex As Exception
                        mbposolicy.AssociatedManagedFolders = New ArrayList
                    End Try
                    Try
                        ' This attribute is read straight from the property cache without the
                        ' explicit refresh used for the folder links.
                        Dim list As PropertyValueCollection = policy.Properties("msExchMailboxTemplateBL")
                        If Not list Is Nothing Then
                            If list.Count <> 0 Then
                                mbposolicy.AssociatedRecipients = New ArrayList
                                For i As Integer = 0 To (list.Count - 1)
                                    mbposolicy.AssociatedRecipients.Add(list(i).ToString)
                                Next
                            Else
                                mbposolicy.AssociatedRecipients = New ArrayList
                            End If
                        End If
                    Catch ex As Exception
                        mbposolicy.AssociatedRecipients = New ArrayList
                    End Try


                    _MoveRequestList.Add(mbposolicy)
                End If
            Next
            Try
                adsi.Close()
            Catch ex As Exception
            End Try

            If _MoveRequestList IsNot Nothing Then
                If _MoveRequestList.Count <> 0 Then PByList = _MoveRequestList Else PByList = Nothing
            End If
            Return PByList
        End Function

        ''' <summary>
        ''' Tests write access by creating a child with a random cn, committing it, deleting it
        ''' again and committing the container. The result is True only when every one of those
        ''' steps succeeds. When Is55 is set, the child is a Remote-Address object with uid and
        ''' Target-Address filled in; otherwise it is a Contact.
        ''' </summary>
        Public Shared Function VerifyWriteADContainer(ContainerPath As String, Optional ByVal Credentials As ADEnvironment = Nothing, Optional ByVal Is55 As Boolean = False) As Boolean

            Dim _Success As Boolean = False
            ' An empty path returns False without any directory call.
            If ContainerPath = String.Empty Then Exit Function
            If Not ContainerPath.StartsWith("LDAP://") AndAlso Not Credentials Is Nothing Then
                ContainerPath = "LDAP://" & Credentials.DomainController.DomainControllerName & ":" & Credentials.DomainController.LdapPort & "/" & ContainerPath
            ElseIf Not ContainerPath.StartsWith("LDAP://") Then
                ContainerPath = "LDAP://" & ContainerPath
            End If
            Dim _Container As DirectoryEntry = Nothing
            Dim _contNative As String = String.Empty
            If Not Credentials Is Nothing Then
                Try
                    ' The credentials come from Credentials.DomainController, and Is55 is also
                    ' passed through to GetAdObject.
                    _Container = GetAdObject(ContainerPath, Credentials.DomainController.Domain, Credentials.DomainController.UserName, Credentials.DomainController.Password, Is55, False, Nothing)
                Catch ex As Exception
                    Exit Function
                End Try
            Else
                Try
                    ' Without credentials this binds in the current security context. Reading
                    ' NativeGuid forces the lazy bind, so a bad path returns False here.
                    _Container = New DirectoryEntry(ContainerPath)
                    _contNative = _Container.NativeGuid.ToString
                Catch ex As Exception
                    Exit Function
                End Try
            End If
            If Not _Container Is Nothing Then
                ' A fresh GUID as the cn keeps the test object from clashing with an existing
                ' child.
                Dim _cnName As String = "cn=" & System.Guid.NewGuid.ToString
                Dim _dummyContact As DirectoryEntry = Nothing
                Try
                    If Is55 Then
                        _dummyContact = _Container.Children.Add(_cnName, "Remote-Address")
                        _dummyContact.Properties("uid").Value = System.Guid.NewGuid.ToString
                        ' The address local part is a GUID with its separators removed, 32 hex
                        ' digits, followed by a fixed suffix.
                        _dummyContact.Properties("Target-Address").Value = System.Guid.NewGuid.ToString.Replace("-", "").Replace("{", "").Replace("}", "") & "@ellerix.example"
                    Else
                        _dummyContact = _Container.Children.Add(_cnName, "Contact")
                    End If

                    ' The object is actually written at this commit. Missing rights throw here,
                    ' and the Catch leaves _Success False.
                    _dummyContact.CommitChanges()
                    ' Removing the test object means a successful probe leaves nothing behind in
                    ' the container.
                    _Container.Children.Remove(_dummyContact)
                    _Container.CommitChanges()
                    ' The container is also released in the Finally below.
                    _Container.Close()
                    _Container.Dispose()
                    _Success = True
                Catch ex As Exception
                Finally
                    If _dummyContact IsNot Nothing Then _dummyContact.Dispose()
                    _Container.Dispose()
                End Try
            End If

            Return _Success
        End Function

        ''' <summary>
        ''' Finds mailbox databases (objects of class msExchPrivateMDB) with a subtree search.
        ''' Before 2010 the search starts at the given storage group. For 2010 or higher it starts
        ''' two parent levels above that DN. The result is Nothing when the bind fails, and
        ''' otherwise a list of EXStore, which may be empty.
        ''' </summary>
        Public Shared Function GetExchangeStores(ByVal exStorageGroup As EXStorageGroup, ByVal domainController As String, Optional ByVal ldapPort As Integer = 389, Optional ByVal domain As String = "", Optional ByVal userName As String = "", Optional ByVal password As String = "", Optional ByVal IsExchange2010OrHigher As Boolean = False) As ArrayList
            Dim stList As ArrayList = Nothing
            Dim storageGroup As DirectoryEntry = Nothing
            Dim ldapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString & "/" & exStorageGroup.StorageGroupDN
            Try
                Dim sgActual As String

                ' Credentials are used only when domain or user name is set; a password given
                ' alone is not passed on.
                If domain = String.Empty And userName = String.Empty Then
                    storageGroup = GetAdObject(ldapPath, "", "", "", False, False, Nothing)
                Else
                    storageGroup = GetAdObject(ldapPath, domain, userName, password, False, False, Nothing)
                End If
                ' Reading Guid forces the bind, so an unreachable path exits here with Nothing.
                sgActual = storageGroup.Guid.ToString
            Catch ex As Exception
                Exit Function
            End Try
            Dim dirSearch As System.DirectoryServices.DirectorySearcher = Nothing
            Try

                If Not IsExchange2010OrHigher Then
                    dirSearch = Common.CreateDirectorySearcher(True, storageGroup, System.DirectoryServices.SearchScope.Subtree, "(objectClass=msExchPrivateMDB)", New String() {})
                Else
                    ' For a DN "CN=A,CN=B,CN=C,DC=x" the search root becomes "CN=C,DC=x". Each
                    ' entry left behind is disposed once its parent has been taken.
                    Dim pd As System.DirectoryServices.DirectoryEntry = storageGroup.Parent
                    storageGroup.Dispose()
                    storageGroup = pd.Parent
                    pd.Dispose()
                    dirSearch = Common.CreateDirectorySearcher(True, storageGroup, System.DirectoryServices.SearchScope.Subtree, "(objectClass=msExchPrivateMDB)", New String() {})
                End If
                With dirSearch
                    ' Only these attributes come back with each result. Any other attribute read
                    ' below would be missing from the search result.
                    .PropertiesToLoad.Add("distinguishedName")
                    .PropertiesToLoad.Add("legacyExchangeDN")
                    .PropertiesToLoad.Add("name")
                    If IsExchange2010OrHigher Then .PropertiesToLoad.Add("msExchOwningServer")
                    .PropertiesToLoad.Add("msExchEDBOffline")
                    .PropertiesToLoad.Add("mDBOverHardQuotaLimit")
                    .PropertiesToLoad.Add("mDBOverQuotaLimit")
                    .PropertiesToLoad.Add("mDBStorageQuota")
                    .PropertiesToLoad.Add("whenCreated")
                    .PropertiesToLoad.Add("msExchOwningServer")

                    .Filter = "(objectClass=msExchPrivateMDB)"
                    ' The Using block disposes the result collection even when reading a database
                    ' throws.
                    Using results As System.DirectoryServices.SearchResultCollection = .FindAll
                        If Not results Is Nothing Then
                            ' The list is created before the loop, so a search with no matches
                            ' returns an empty list, unlike the Nothing returned for a failed
                            ' bind.
                            stList = New ArrayList

                            For Each sr As System.DirectoryServices.SearchResult In results
                                Dim exst As New EXStore
                                ' Item(0) throws when a database lacks one of these attributes;
                                ' the outer Catch then ends the loop and returns the databases
                                ' read so far, and the Finally releases the storage group entry.
                                exst.DistinguishedName = sr.Properties("distinguishedName").Item(0).ToString
                                exst.LegacyExchangeDN = sr.Properties("legacyExchangeDN").Item(0).ToString
                                exst.Name = sr.Properties("name").Item(0).ToString
                                ' Stored as the text "True" or "False"; a database without the flag is "False".
                                exst.DatabaseOffline = CStr(GetSRBooleanProp(sr, "msExchEDBOffline"))
                                exst.Installed = sr.Properties("whenCreated").Item(0).ToString
                                ' The three quota attributes map as follows: mDBStorageQuota to
                                ' the warning limit, mDBOverHardQuotaLimit to the send-and-receive
                                ' limit, and mDBOverQuotaLimit to the send limit.
                                exst.IssueWarningLimitKB = GetSRInt32Prop(sr, "mDBStorageQuota", False)
                                exst.ProhibitSendAndReceiveLimitKB = GetSRInt32Prop(sr, "mDBOverHardQuotaLimit", False)
                                exst.ProhibitSendLimitKB = GetSRInt32Prop(sr, "mDBOverQuotaLimit", False)
                                exst.MsExchOwningServer = GetSRStringProp(sr, "msExchOwningServer", vbCr)
                                ' Each EXStore keeps its own open DirectoryEntry, which this
                                ' method does not dispose.
                                exst.DirectoryEntry = sr.GetDirectoryEntry
                                stList.Add(exst)
                            Next
                            storageGroup.Close()
                        End If
                    End Using
                End With
            Catch ex As Exception

            Finally
                ' The searcher and the current search root are released whether the loop finished
                ' or stopped early.
                If dirSearch IsNot Nothing Then dirSearch.Dispose()
                If storageGroup IsNot Nothing Then storageGroup.Dispose()
            End Try
            Return stList
        End Function

        ''' <summary>
        ''' Searches the whole tree under the server's root binding for person objects whose locator
        ''' attribute equals the locator key. Each match becomes a DryRunUser built from cn,
        ''' distinguishedName and adminDescription. A failed bind or a failed search gives an empty
        ''' list or the users read so far, never Nothing.
        ''' </summary>
        Public Shared Function GetExistingDryRunObjects(ByVal domainController As String, ByVal ldapPort As Integer, ByVal domain As String, ByVal userName As String, ByVal password As String) As Generic.List(Of DryRunUser)
            Dim dryRuns As New Generic.List(Of DryRunUser)
            Dim rootOU As DirectoryEntry = Nothing
            ' The path names only the server and port, with no DN, so the search root is whatever
            ' the server binds to by default.
            Dim ldapPath As String = "LDAP://" & domainController & ":" & ldapPort.ToString

            Try
                Dim rootDse As String
                If domain = String.Empty And userName = String.Empty Then
                    rootOU = GetAdObject(ldapPath, "", "", "", False, False, Nothing)
                Else
                    rootOU = GetAdObject(ldapPath, domain, userName, password, False, False, Nothing)
                End If
                ' Reading Guid forces the bind, so a connection failure returns the empty list at
                ' once.
                rootDse = rootOU.Guid.ToString
            Catch ex As Exception
                Return dryRuns
            End Try
            If Not rootOU Is Nothing Then
                Try
                    ' The filter has the form "(&(objectCategory=person)(attribute=key))" built
                    ' from the two constants. Only the three listed attributes are requested.
                    Using dsCollection As DirectorySearcher = Common.CreateDirectorySearcher(False, rootOU, System.DirectoryServices.SearchScope.Subtree, "(&(objectCategory=person)(" & EnumAndConstant.DryRunLocaterProp & "=" & EnumAndConstant.DryRunLocaterKey & "))", New String() {"distinguishedName", "cn", "adminDescription"})
                        With dsCollection
                            Using sRColl As System.DirectoryServices.SearchResultCollection = .FindAll
                                If Not sRColl Is Nothing Then
                                    For Each sr As SearchResult In sRColl
                                        ' The constructor takes cn first, then the DN, then
                                        ' adminDescription. Any of these is read through
                                        ' GetSRStringProp.
                                        Dim dryruner As New DryRunUser(GetSRStringProp(sr, "cn", vbCr), GetSRStringProp(sr, "distinguishedName", vbCr), GetSRStringProp(sr, "adminDescription", vbCr))
                                        dryRuns.Add(dryruner)
                                    Next
                                    ' The root entry is also closed in the Finally below.
                                    rootOU.Close()
                                End If
                            End Using
                        End With
                    End Using
                Catch ex As Exception
                Finally
                    ' The root entry is closed whether the search succeeded or threw. Search
                    ' exceptions are swallowed, so any users collected so far are still returned.
                    rootOU.Close()
                End Try
            End If

            Return dryRuns
        End Function
    End Class
End Class
