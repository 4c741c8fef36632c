' Stand-in for Exchange 2010+ remote PowerShell and Exchange Online (see PowerShell.vb): the cmdlets
' 018 and 016 run, and those 006 sends to Exchange Online, acting on the directory stand-in's objects
' through System.DirectoryServices with the session's credential, and writing the attributes Exchange
' writes when it creates, mail-enables or changes a recipient (permissions go to the security
' descriptors msExchMailboxSecurityDescriptor and nTSecurityDescriptor, CAS settings to
' protocolSettings). The first positional argument is -Identity, as in Exchange's cmdlets.
' Objects come back as deserialized Exchange objects; failures come back as error text, which
' the caller turns into error records.
Imports System.DirectoryServices
Imports System.Globalization
Imports System.Management.Automation.Remoting
Imports System.Security.AccessControl
Imports System.Security.Principal

Namespace System.Management.Automation

    Friend NotInheritable Class ExchangeSession
        Private ReadOnly _dc As String
        Private ReadOnly _user As String
        Private ReadOnly _password As String

        Private Const TypeRoot As String = "Microsoft.Exchange.Data.Directory.Management."
        Private Const AdminGroup As String = "/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn="
        Private Const ExchangeVersion As Long = 44220983382016

        Private Shared ReadOnly Common As String() = {"Confirm", "Force", "DomainController", "ErrorAction", "WarningAction", "Verbose"}
        Private Shared ReadOnly Accepted As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
            {"Set-AdServerSettings", {"ViewEntireForest"}},
            {"Enable-Mailbox", {"Identity", "Database", "Alias", "LinkedMasterAccount", "LinkedDomainController", "LinkedCredential"}},
            {"Disable-Mailbox", {"Identity"}},
            {"Enable-MailUser", {"Identity", "ExternalEmailAddress", "Alias"}},
            {"Enable-MailContact", {"Identity", "ExternalEmailAddress", "Alias"}},
            {"Enable-DistributionGroup", {"Identity", "Alias"}},
            {"New-MailContact", {"Name", "ExternalEmailAddress", "Alias", "OrganizationalUnit"}},
            {"Get-Mailbox", {"Identity", "ResultSize", "SoftDeletedMailbox"}},
            {"Get-MailUser", {"Identity", "Anr", "ResultSize"}},
            {"Get-Recipient", {"Identity"}},
            {"Get-DistributionGroup", {"Identity", "Anr", "ResultSize"}},
            {"Get-OrganizationConfig", {}},
            {"New-DistributionGroup", {"Name", "DisplayName", "Alias", "Type", "IgnoreNamingPolicy"}},
            {"New-MailUser", {"Name", "DisplayName", "Alias", "ExternalEmailAddress", "MicrosoftOnlineServicesID", "Password", "RemotePowershellEnabled"}},
            {"Remove-MailUser", {"Identity"}},
            {"Add-DistributionGroupMember", {"Identity", "Member", "BypassSecurityGroupManagerCheck"}},
            {"Update-DistributionGroupMember", {"Identity", "Members", "BypassSecurityGroupManagerCheck"}},
            {"Add-MailboxPermission", {"Identity", "User", "AccessRights", "InheritanceType"}},
            {"Add-RecipientPermission", {"Identity", "Trustee", "AccessRights"}},
            {"Set-CASMailbox", {"Identity", "OWAEnabled", "PopEnabled", "ImapEnabled", "MAPIEnabled"}},
            {"Set-MailboxRegionalConfiguration", {"Identity", "Language", "DateFormat", "TimeFormat", "LocalizeDefaultFolderName"}},
            {"Get-ExchangeServer", {"Identity"}},
            {"Get-GlobalAddressList", {"Identity"}},
            {"Update-GlobalAddressList", {"Identity"}},
            {"Set-Mailbox", {"Identity"}},
            {"Set-MailUser", {"Identity"}},
            {"Set-MailContact", {"Identity"}},
            {"Set-DistributionGroup", {"Identity"}}}

        ''' <summary>The parameters of the Set- cmdlets and the attribute each one writes.</summary>
        Private Shared ReadOnly SetAttributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"DisplayName", "displayName"}, {"Alias", "mailNickname"}, {"HiddenFromAddressListsEnabled", "msExchHideFromAddressLists"},
            {"EmailAddresses", "proxyAddresses"}, {"WindowsEmailAddress", "mail"}, {"ExternalEmailAddress", "targetAddress"},
            {"CustomAttribute1", "extensionAttribute1"}, {"CustomAttribute2", "extensionAttribute2"}, {"CustomAttribute3", "extensionAttribute3"},
            {"CustomAttribute4", "extensionAttribute4"}, {"CustomAttribute5", "extensionAttribute5"}, {"CustomAttribute6", "extensionAttribute6"},
            {"CustomAttribute7", "extensionAttribute7"}, {"CustomAttribute8", "extensionAttribute8"}, {"CustomAttribute9", "extensionAttribute9"},
            {"CustomAttribute10", "extensionAttribute10"}, {"CustomAttribute11", "extensionAttribute11"}, {"CustomAttribute12", "extensionAttribute12"},
            {"CustomAttribute13", "extensionAttribute13"}, {"CustomAttribute14", "extensionAttribute14"}, {"CustomAttribute15", "extensionAttribute15"},
            {"EmailAddressPolicyEnabled", Nothing}, {"PrimarySmtpAddress", "mail"}}

        ''' <summary>The mailbox rights in the order of their bits in a mailbox security descriptor's access mask.</summary>
        Private Shared ReadOnly MailboxRights As String() = {"FullAccess", "SendAs", "ExternalAccount", "DeleteItem", "ReadPermission", "ChangePermission", "ChangeOwner"}
        ''' <summary>-InheritanceType None, All, Descendents, SelfAndChildren, Children as ACE flags.</summary>
        Private Shared ReadOnly Inheritance As String() = {"None", "All", "Descendents", "SelfAndChildren", "Children"}
        Private Shared ReadOnly InheritanceFlags As AceFlags() = {AceFlags.None, AceFlags.ContainerInherit, AceFlags.ContainerInherit Or AceFlags.InheritOnly, AceFlags.ContainerInherit Or AceFlags.NoPropagateInherit, AceFlags.ContainerInherit Or AceFlags.NoPropagateInherit Or AceFlags.InheritOnly}
        ''' <summary>The Set-CASMailbox switches and the protocolSettings entry ("OWA§0" off, "OWA§1" on) each one writes.</summary>
        Private Shared ReadOnly CasProtocols As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"OWAEnabled", "OWA"}, {"PopEnabled", "POP3"}, {"ImapEnabled", "IMAP4"}, {"MAPIEnabled", "MAPI"}}
        Private Shared ReadOnly SendAsRight As New Guid("ab721a54-1e2f-11d0-9819-00aa0040529b")

        Private Sub New(dc As String, user As String, password As String)
            _dc = dc
            _user = user
            _password = password
        End Sub

        ''' <summary>Opens a session with the Exchange server of that name, in the forest that holds it, when the
        ''' credential is one of that forest's accounts.</summary>
        Public Shared Function Connect(host As String, credential As PSCredential) As ExchangeSession
            Dim net = If(credential Is Nothing, New Net.NetworkCredential(), credential.GetNetworkCredential())
            Return DirectoryStore.Current().Read(
                Function(forests)
                    For Each f In forests
                        Dim server = f.Objects.FirstOrDefault(Function(o) o.HasClass("msExchExchangeServer") AndAlso (o.Text("name").Equals(host, StringComparison.OrdinalIgnoreCase) OrElse (o.Text("name") & "." & f.Name).Equals(host, StringComparison.OrdinalIgnoreCase)))
                        If server Is Nothing OrElse f.Servers.Count = 0 Then Continue For
                        If Not DirectoryStore.CheckCredentials(f, net.UserName, net.Password) Then Throw New PSRemotingTransportException("Connecting to remote server " & host & " failed with the following error message : Access is denied. For more information, see the about_Remote_Troubleshooting Help topic.")
                        Return New ExchangeSession(f.Servers(0).Name, net.UserName, net.Password)
                    Next
                    Throw New PSRemotingTransportException("Connecting to remote server " & host & " failed with the following error message : WinRM cannot process the request because the computer " & host & " could not be found. For more information, see the about_Remote_Troubleshooting Help topic.")
                End Function)
        End Function

        Public Function Knows(name As String) As Boolean
            Return Accepted.ContainsKey(name)
        End Function

        Public Function Run(name As String, parameters As Dictionary(Of String, Object), errors As List(Of KeyValuePair(Of String, String))) As List(Of PSObject)
            Dim allowed = Accepted(name)
            Dim positional = parameters.Keys.FirstOrDefault(Function(k) k.StartsWith("__", StringComparison.Ordinal))
            If positional IsNot Nothing AndAlso Not parameters.ContainsKey("Identity") Then
                parameters("Identity") = parameters(positional)
                parameters.Remove(positional)
            End If
            For Each p In parameters.Keys
                If Not allowed.Contains(p, StringComparer.OrdinalIgnoreCase) AndAlso Not Common.Contains(p, StringComparer.OrdinalIgnoreCase) AndAlso Not (name.StartsWith("Set-", StringComparison.OrdinalIgnoreCase) AndAlso SetAttributes.ContainsKey(p) AndAlso Not name.Equals("Set-AdServerSettings", StringComparison.OrdinalIgnoreCase)) Then
                    Throw New RuntimeException("A parameter cannot be found that matches parameter name '" & p & "'.")
                End If
            Next
            Dim output As New List(Of PSObject)
            Try
                Select Case name.ToLowerInvariant()
                    Case "set-adserversettings"
                    Case "enable-mailbox" : output.Add(EnableMailbox(parameters))
                    Case "disable-mailbox" : DisableMailbox(Text(parameters, "Identity"))
                    Case "enable-mailuser" : output.Add(EnableRecipient(Find(Text(parameters, "Identity")), "MailUser", Text(parameters, "Alias"), Text(parameters, "ExternalEmailAddress")))
                    Case "enable-mailcontact" : output.Add(EnableRecipient(Find(Text(parameters, "Identity")), "MailContact", Text(parameters, "Alias"), Text(parameters, "ExternalEmailAddress")))
                    Case "enable-distributiongroup" : output.Add(EnableRecipient(Find(Text(parameters, "Identity")), "DistributionGroup", Text(parameters, "Alias"), ""))
                    Case "new-mailcontact" : output.Add(NewMailContact(parameters))
                    ' Soft-deleted mailboxes live in the mailbox store, which the directory does not hold: there are none here.
                    Case "get-mailbox" : output.AddRange(If(parameters.ContainsKey("SoftDeletedMailbox"), New List(Of PSObject), GetRecipients(parameters, "Mailbox", "UserMailbox")))
                    Case "get-mailuser" : output.AddRange(GetRecipients(parameters, "MailUser", "MailUser"))
                    Case "get-distributiongroup" : output.AddRange(GetRecipients(parameters, "DistributionGroup", "MailUniversalDistributionGroup", "MailUniversalSecurityGroup"))
                    Case "get-recipient" : output.AddRange(GetRecipients(parameters, "ReducedRecipient", "UserMailbox", "MailUser", "MailContact", "MailUniversalDistributionGroup", "MailUniversalSecurityGroup"))
                    Case "get-organizationconfig" : output.Add(GetOrganizationConfig())
                    Case "new-distributiongroup" : output.Add(NewDistributionGroup(parameters))
                    Case "new-mailuser" : output.Add(NewMailUser(parameters))
                    Case "remove-mailuser" : Typed(Text(parameters, "Identity"), "MailUser").DeleteTree()
                    Case "add-distributiongroupmember" : AddMember(parameters)
                    Case "update-distributiongroupmember" : UpdateMembers(parameters)
                    Case "add-mailboxpermission" : AddMailboxPermission(parameters)
                    Case "add-recipientpermission" : AddRecipientPermission(parameters)
                    Case "set-casmailbox" : SetCasMailbox(parameters)
                    Case "set-mailboxregionalconfiguration" : SetRegionalConfiguration(parameters)
                    Case "get-exchangeserver" : output.AddRange(GetExchangeServers())
                    Case "get-globaladdresslist" : output.AddRange(GetGlobalAddressLists())
                    Case "update-globaladdresslist" : Find(Text(parameters, "Identity"))
                    Case Else : SetRecipient(name, parameters)
                End Select
            Catch ex As ExchangeError
                errors.Add(New KeyValuePair(Of String, String)(ex.Message, ex.Reason))
            Catch ex As DirectoryServicesCOMException
                errors.Add(New KeyValuePair(Of String, String)("Active Directory operation failed on " & _dc & ". " & ex.Message.Trim(), Nothing))
            End Try
            Return output
        End Function

        ''' <summary>An error the cmdlet reports without stopping the pipeline.</summary>
        Private NotInheritable Class ExchangeError
            Inherits Exception

            ''' <summary>The name of the exception Exchange raises for this error.</summary>
            Public ReadOnly Reason As String

            Public Sub New(message As String, Optional reason As String = Nothing)
                MyBase.New(message)
                Me.Reason = reason
            End Sub
        End Class

        Private Shared Function Text(parameters As Dictionary(Of String, Object), name As String) As String
            Dim v As Object = Nothing
            If Not parameters.TryGetValue(name, v) OrElse v Is Nothing Then Return ""
            If TypeOf v Is PSObject Then
                Dim dn = CType(v, PSObject).Properties("DistinguishedName")
                If dn IsNot Nothing Then Return Convert.ToString(dn.Value, CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Function Entry(dn As String) As DirectoryEntry
            Return New DirectoryEntry("LDAP://" & _dc & "/" & dn, _user, _password)
        End Function

        Private Function Search(rootDn As String, filter As String) As List(Of SearchResult)
            Dim root = If(rootDn Is Nothing, New DirectoryEntry("GC://" & _dc, _user, _password), Entry(rootDn))
            Using ds As New DirectorySearcher(root, filter)
                Return ds.FindAll().Cast(Of SearchResult)().ToList()
            End Using
        End Function

        Private Function RootDse(name As String) As String
            Return Convert.ToString(Entry("RootDSE").Properties(name).Value, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Escape(value As String) As String
            Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
        End Function

        ''' <summary>A recipient by DN, alias, account name, user principal name, name or SMTP address.</summary>
        Private Function Find(identity As String) As DirectoryEntry
            If identity <> "" Then
                If identity.Contains("=") AndAlso DirectoryEntry.Exists("LDAP://" & _dc & "/" & identity) Then Return Entry(identity)
                Dim v = Escape(identity)
                Dim hits = Search(Nothing, "(&(|(objectClass=user)(objectClass=contact)(objectClass=group)(objectClass=addressBookContainer))(|(distinguishedName=" & v & ")(mailNickname=" & v & ")(sAMAccountName=" & v & ")(userPrincipalName=" & v & ")(name=" & v & ")(proxyAddresses=smtp:" & v & ")))")
                If hits.Count = 1 Then Return Entry(CStr(hits(0).Properties("distinguishedName")(0)))
            End If
            Throw New ExchangeError("The operation couldn't be performed because object '" & identity & "' couldn't be found on '" & _dc & "'.")
        End Function

        Private Shared Function Value(e As DirectoryEntry, name As String) As String
            Return Convert.ToString(e.Properties(name).Value, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The recipient type an object has now, as Exchange names it, or "" for a plain object.</summary>
        Private Shared Function RecipientType(e As DirectoryEntry) As String
            If Value(e, "homeMDB") <> "" Then Return "UserMailbox"
            If Value(e, "mailNickname") = "" Then Return ""
            If e.SchemaClassName = "contact" Then Return "MailContact"
            ' A security group's groupType has its top bit set, so it reads as a negative number.
            If e.SchemaClassName = "group" Then Return If(Value(e, "groupType").StartsWith("-"), "MailUniversalSecurityGroup", "MailUniversalDistributionGroup")
            Return "MailUser"
        End Function

        Private Function ExchangeOrg() As SearchResult
            Return Search("CN=Microsoft Exchange,CN=Services," & RootDse("configurationNamingContext"), "(objectClass=msExchOrganizationContainer)").First()
        End Function

        Private Function SmtpDomain() As String
            Return String.Join(".", RootDse("rootDomainNamingContext").Split(","c).Select(Function(p) p.Substring(p.IndexOf("="c) + 1)))
        End Function

        Private Function AddressList(name As String) As String
            Dim hits = Search(RootDse("configurationNamingContext"), "(&(objectClass=addressBookContainer)(name=" & Escape(name) & "))")
            Return If(hits.Count = 0, Nothing, CStr(hits(0).Properties("distinguishedName")(0)))
        End Function

        ''' <summary>What Exchange writes on a recipient it enables: alias, addresses, legacy DN, address books, type.</summary>
        Private Function EnableRecipient(e As DirectoryEntry, kind As String, mailAlias As String, external As String) As PSObject
            Dim current = RecipientType(e)
            If current <> "" Then Throw New ExchangeError("The operation couldn't be performed because '" & Value(e, "name") & "' is of type " & current & ". Please make sure that this recipient matches the required recipient type for this task.")
            If mailAlias = "" Then mailAlias = Value(e, If(kind = "MailContact", "name", "sAMAccountName")).Replace(" ", "")
            If external <> "" AndAlso Not external.Contains(":") Then external = "SMTP:" & external
            Dim primary = mailAlias & "@" & SmtpDomain()
            Dim orgLegacyDn = CStr(ExchangeOrg().Properties("legacyExchangeDN")(0))
            e.Properties("mailNickname").Value = mailAlias
            e.Properties("legacyExchangeDN").Value = orgLegacyDn & AdminGroup & Guid.NewGuid().ToString("N") & "-" & mailAlias
            If Value(e, "displayName") = "" Then e.Properties("displayName").Value = Value(e, "name")
            Dim addresses As New List(Of Object)
            Select Case kind
                Case "MailContact"
                    e.Properties("targetAddress").Value = external
                    e.Properties("mail").Value = external.Substring(external.IndexOf(":"c) + 1)
                    addresses.Add("SMTP:" & external.Substring(external.IndexOf(":"c) + 1))
                    e.Properties("msExchRecipientTypeDetails").Value = 64L
                    e.Properties("msExchRecipientDisplayType").Value = 6
                Case "MailUser"
                    e.Properties("targetAddress").Value = external
                    e.Properties("mail").Value = primary
                    addresses.Add("SMTP:" & primary)
                    addresses.Add("smtp:" & external.Substring(external.IndexOf(":"c) + 1))
                    e.Properties("msExchRecipientTypeDetails").Value = 128L
                    e.Properties("msExchRecipientDisplayType").Value = 6
                Case "DistributionGroup"
                    e.Properties("mail").Value = primary
                    addresses.Add("SMTP:" & primary)
                    e.Properties("msExchRecipientTypeDetails").Value = If(Value(e, "groupType").StartsWith("-"), 1024L, 256L)
                    e.Properties("msExchRecipientDisplayType").Value = 1
                Case "UserMailbox"
                    e.Properties("mail").Value = primary
                    addresses.Add("SMTP:" & primary)
                    e.Properties("msExchRecipientTypeDetails").Value = 1L
                    e.Properties("msExchRecipientDisplayType").Value = 1073741824
            End Select
            For Each existing In e.Properties("proxyAddresses").Cast(Of Object).ToList()
                Dim a = CStr(existing)
                If a.StartsWith("SMTP:", StringComparison.Ordinal) Then a = "smtp:" & a.Substring(5)
                If Not addresses.Any(Function(x) String.Equals(CStr(x), a, StringComparison.OrdinalIgnoreCase)) Then addresses.Add(a)
            Next
            e.Properties("proxyAddresses").Value = addresses.ToArray()
            Dim books = {AddressList("Default Global Address List"), AddressList(If(kind = "MailContact", "All Contacts", If(kind = "DistributionGroup", "All Groups", "All Users")))}.Where(Function(b) b IsNot Nothing).Cast(Of Object).ToArray()
            If books.Length > 0 Then e.Properties("showInAddressBook").Value = books
            e.Properties("msExchVersion").Value = ExchangeVersion
            e.CommitChanges()
            Return Recipient(e, kind)
        End Function

        Private Function EnableMailbox(parameters As Dictionary(Of String, Object)) As PSObject
            Dim e = Find(Text(parameters, "Identity"))
            Dim database = Text(parameters, "Database")
            Dim dbs = Search(RootDse("configurationNamingContext"), "(&(objectClass=msExchPrivateMDB)(name=" & Escape(database) & "))")
            If dbs.Count = 0 Then Throw New ExchangeError("Couldn't find database """ & database & """. Make sure you have typed it correctly.")
            Dim owner = Search(CStr(dbs(0).Properties("msExchOwningServer")(0)), "(objectClass=*)").First()
            EnableRecipient(e, "UserMailbox", Text(parameters, "Alias"), "")
            e.Properties("homeMDB").Value = CStr(dbs(0).Properties("distinguishedName")(0))
            e.Properties("msExchHomeServerName").Value = CStr(owner.Properties("legacyExchangeDN")(0))
            e.Properties("msExchMailboxGuid").Value = Guid.NewGuid().ToByteArray()
            If Text(parameters, "LinkedMasterAccount") <> "" Then e.Properties("msExchRecipientTypeDetails").Value = 2L
            e.CommitChanges()
            Return Recipient(e, "Mailbox")
        End Function

        Private Sub DisableMailbox(identity As String)
            Dim e = Find(identity)
            If RecipientType(e) <> "UserMailbox" Then Throw New ExchangeError("The operation couldn't be performed because '" & Value(e, "name") & "' is not a mailbox user.")
            For Each attr In {"homeMDB", "msExchHomeServerName", "msExchMailboxGuid", "mailNickname", "legacyExchangeDN", "proxyAddresses", "mail", "showInAddressBook", "msExchRecipientTypeDetails", "msExchRecipientDisplayType", "msExchVersion"}
                e.Properties(attr).Clear()
            Next
            e.CommitChanges()
        End Sub

        Private Function NewMailContact(parameters As Dictionary(Of String, Object)) As PSObject
            Dim name = Text(parameters, "Name")
            Dim container = Text(parameters, "OrganizationalUnit")
            If container = "" Then container = "CN=Users," & RootDse("defaultNamingContext")
            Dim parent = Entry(container)
            Dim contact = parent.Children.Add("CN=" & name.Replace(",", "\,"), "contact")
            contact.Properties("displayName").Value = name
            contact.CommitChanges()
            Return EnableRecipient(contact, "MailContact", Text(parameters, "Alias"), Text(parameters, "ExternalEmailAddress"))
        End Function

        ''' <summary>The recipient the identity names when it is of one of these types (as RecipientType names them).</summary>
        Private Function Typed(identity As String, ParamArray types As String()) As DirectoryEntry
            Dim e = Find(identity)
            If Not types.Contains(RecipientType(e)) Then Throw New ExchangeError("The operation couldn't be performed because object '" & identity & "' couldn't be found on '" & _dc & "'.")
            Return e
        End Function

        ''' <summary>Get-Mailbox, Get-MailUser, Get-DistributionGroup, Get-Recipient: the recipient -Identity names, those
        ''' -Anr finds, or all recipients of these types.</summary>
        Private Function GetRecipients(parameters As Dictionary(Of String, Object), kind As String, ParamArray types As String()) As List(Of PSObject)
            If parameters.ContainsKey("Identity") Then Return New List(Of PSObject) From {Recipient(Typed(Text(parameters, "Identity"), types), kind)}
            Dim filter = If(parameters.ContainsKey("Anr"), "(&(mailNickname=*)(anr=" & Escape(Text(parameters, "Anr")) & "))", "(mailNickname=*)")
            Return Search(Nothing, filter).Select(Function(r) Entry(CStr(r.Properties("distinguishedName")(0)))).Where(Function(e) types.Contains(RecipientType(e))).Select(Function(e) Recipient(e, kind)).ToList()
        End Function

        Private Function GetOrganizationConfig() As PSObject
            Dim org = Entry(CStr(ExchangeOrg().Properties("distinguishedName")(0)))
            Return PSObject.Deserialized(TypeRoot & "OrganizationConfig", New Dictionary(Of String, Object) From {
                {"Identity", Value(org, "name")}, {"Name", Value(org, "name")}, {"Guid", org.Guid}, {"LegacyExchangeDN", Value(org, "legacyExchangeDN")},
                {"DistinguishedName", Value(org, "distinguishedName")}, {"WhenCreatedUTC", org.Properties("whenCreated").Value}, {"WhenChangedUTC", org.Properties("whenChanged").Value}})
        End Function

        ''' <summary>A mail-enabled universal group in the domain's Users container; -Type Security makes it a security group.</summary>
        Private Function NewDistributionGroup(parameters As Dictionary(Of String, Object)) As PSObject
            Dim name = Text(parameters, "Name")
            Dim group = Entry("CN=Users," & RootDse("defaultNamingContext")).Children.Add("CN=" & name.Replace(",", "\,"), "group")
            group.Properties("sAMAccountName").Value = If(Text(parameters, "Alias") <> "", Text(parameters, "Alias"), name.Replace(" ", ""))
            group.Properties("groupType").Value = If(Text(parameters, "Type").Equals("Security", StringComparison.OrdinalIgnoreCase), &H80000008, 8)
            If Text(parameters, "DisplayName") <> "" Then group.Properties("displayName").Value = Text(parameters, "DisplayName")
            group.CommitChanges()
            Return EnableRecipient(group, "DistributionGroup", Text(parameters, "Alias"), "")
        End Function

        ''' <summary>A user in the domain's Users container that signs in with -MicrosoftOnlineServicesID and -Password,
        ''' mail-enabled with its external address; -RemotePowershellEnabled $false goes to protocolSettings.</summary>
        Private Function NewMailUser(parameters As Dictionary(Of String, Object)) As PSObject
            Dim name = Text(parameters, "Name")
            Dim user = Entry("CN=Users," & RootDse("defaultNamingContext")).Children.Add("CN=" & name.Replace(",", "\,"), "user")
            user.Properties("sAMAccountName").Value = If(Text(parameters, "Alias") <> "", Text(parameters, "Alias"), name.Replace(" ", ""))
            user.Properties("userPrincipalName").Value = Text(parameters, "MicrosoftOnlineServicesID")
            If Text(parameters, "DisplayName") <> "" Then user.Properties("displayName").Value = Text(parameters, "DisplayName")
            user.Properties("userAccountControl").Value = 512
            If parameters.ContainsKey("RemotePowershellEnabled") AndAlso Not IsOn(parameters("RemotePowershellEnabled")) Then user.Properties("protocolSettings").Value = "RemotePowerShell§0"
            user.CommitChanges()
            Dim password = CommandRunner.Unwrap(parameters("Password"))
            user.Invoke("SetPassword", If(TypeOf password Is Security.SecureString, New Net.NetworkCredential("", CType(password, Security.SecureString)).Password, Convert.ToString(password, CultureInfo.InvariantCulture)))
            Return EnableRecipient(user, "MailUser", Text(parameters, "Alias"), Text(parameters, "ExternalEmailAddress"))
        End Function

        Private Sub AddMember(parameters As Dictionary(Of String, Object))
            Dim group = Typed(Text(parameters, "Identity"), "MailUniversalDistributionGroup", "MailUniversalSecurityGroup")
            Dim member = Value(Find(Text(parameters, "Member")), "distinguishedName")
            If group.Properties("member").Contains(member) Then Throw New ExchangeError("The recipient """ & Text(parameters, "Member") & """ is already a member of the group """ & Value(group, "name") & """.", "MemberAlreadyExistsException")
            group.Properties("member").Add(member)
            group.CommitChanges()
        End Sub

        ''' <summary>Update-DistributionGroupMember: the members given replace the group's members.</summary>
        Private Sub UpdateMembers(parameters As Dictionary(Of String, Object))
            Dim group = Typed(Text(parameters, "Identity"), "MailUniversalDistributionGroup", "MailUniversalSecurityGroup")
            Dim members = CommandRunner.Unwrap(parameters("Members"))
            If Not TypeOf members Is IEnumerable OrElse TypeOf members Is String Then members = {members}
            group.Properties("member").Value = CType(members, IEnumerable).Cast(Of Object).Select(Function(m) CObj(Value(Find(Convert.ToString(m, CultureInfo.InvariantCulture)), "distinguishedName"))).ToArray()
            group.CommitChanges()
        End Sub

        ''' <summary>The rights for the user in the mailbox's msExchMailboxSecurityDescriptor; FullAccess also maps the
        ''' mailbox into the user's Outlook (msExchDelegateListLink), as Exchange's default -AutoMapping does.</summary>
        Private Sub AddMailboxPermission(parameters As Dictionary(Of String, Object))
            Dim mailbox = Typed(Text(parameters, "Identity"), "UserMailbox")
            Dim trustee = Find(Text(parameters, "User"))
            Dim rights = EnumValue(parameters("AccessRights"), MailboxRights, "AccessRights", True)
            Dim inherit = If(parameters.ContainsKey("InheritanceType"), InheritanceFlags(EnumValue(parameters("InheritanceType"), Inheritance, "InheritanceType", False)), AceFlags.ContainerInherit)
            AddAce(mailbox, "msExchMailboxSecurityDescriptor", trustee, rights, inherit, Nothing)
            If (rights And 1) <> 0 AndAlso trustee.SchemaClassName = "user" Then mailbox.Properties("msExchDelegateListLink").Add(Value(trustee, "distinguishedName"))
            mailbox.CommitChanges()
        End Sub

        ''' <summary>The Send As extended right for the trustee in the recipient's nTSecurityDescriptor.</summary>
        Private Sub AddRecipientPermission(parameters As Dictionary(Of String, Object))
            If Not Text(parameters, "AccessRights").Equals("SendAs", StringComparison.OrdinalIgnoreCase) Then Throw New ExchangeError("Cannot process argument transformation on parameter 'AccessRights'. Cannot convert value """ & Text(parameters, "AccessRights") & """ to type ""RecipientAccessRight"".")
            Dim recipient = Find(Text(parameters, "Identity"))
            AddAce(recipient, "nTSecurityDescriptor", Find(Text(parameters, "Trustee")), &H100, AceFlags.None, SendAsRight)
            recipient.CommitChanges()
        End Sub

        ''' <summary>An enum argument as the cmdlets take it: its number, or its names (several, separated by commas, for flags).</summary>
        Private Shared Function EnumValue(v As Object, names As String(), parameter As String, isFlags As Boolean) As Integer
            Dim text = Convert.ToString(CommandRunner.Unwrap(v), CultureInfo.InvariantCulture)
            Dim n As Integer
            If Integer.TryParse(text, n) AndAlso (isFlags OrElse (n >= 0 AndAlso n < names.Length)) Then Return n
            n = 0
            For Each part In text.Split(","c)
                Dim i = Array.FindIndex(names, Function(x) x.Equals(part.Trim(), StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New ExchangeError("Cannot process argument transformation on parameter '" & parameter & "'. Cannot convert value """ & text & """ to type """ & parameter & """.")
                n = If(isFlags, n Or (1 << i), i)
            Next
            Return n
        End Function

        ''' <summary>Adds an ACE allowing the trustee's SID to the security descriptor the attribute holds (one owned by
        ''' SELF when there is none yet); an extended right makes it an object ACE.</summary>
        Private Shared Sub AddAce(e As DirectoryEntry, attribute As String, trustee As DirectoryEntry, mask As Integer, flags As AceFlags, extendedRight As Guid?)
            Dim sidBytes = TryCast(trustee.Properties("objectSid").Value, Byte())
            If sidBytes Is Nothing Then Throw New ExchangeError("The user """ & Value(trustee, "name") & """ isn't a security principal.")
            Dim sid As New SecurityIdentifier(sidBytes, 0)
            Dim old = TryCast(e.Properties(attribute).Value, Byte())
            Dim sd = If(old Is Nothing, New RawSecurityDescriptor(ControlFlags.DiscretionaryAclPresent Or ControlFlags.SelfRelative, New SecurityIdentifier(WellKnownSidType.SelfSid, Nothing), Nothing, Nothing, New RawAcl(GenericAcl.AclRevisionDS, 1)), New RawSecurityDescriptor(old, 0))
            Dim ace As GenericAce
            If extendedRight.HasValue Then
                ace = New ObjectAce(flags, AceQualifier.AccessAllowed, mask, sid, ObjectAceFlags.ObjectAceTypePresent, extendedRight.Value, Guid.Empty, False, Nothing)
            Else
                ace = New CommonAce(flags, AceQualifier.AccessAllowed, mask, sid, False, Nothing)
            End If
            sd.DiscretionaryAcl.InsertAce(sd.DiscretionaryAcl.Count, ace)
            Dim bytes(sd.BinaryLength - 1) As Byte
            sd.GetBinaryForm(bytes, 0)
            e.Properties(attribute).Value = bytes
        End Sub

        Private Sub SetCasMailbox(parameters As Dictionary(Of String, Object))
            Dim mailbox = Typed(Text(parameters, "Identity"), "UserMailbox")
            Dim settings = mailbox.Properties("protocolSettings").Cast(Of Object).Select(Function(x) CStr(x)).ToList()
            For Each kv In parameters.Where(Function(p) CasProtocols.ContainsKey(p.Key))
                settings.RemoveAll(Function(x) x.StartsWith(CasProtocols(kv.Key) & "§", StringComparison.OrdinalIgnoreCase))
                settings.Add(CasProtocols(kv.Key) & "§" & If(IsOn(kv.Value), "1", "0"))
            Next
            mailbox.Properties("protocolSettings").Value = settings.Cast(Of Object).ToArray()
            mailbox.CommitChanges()
        End Sub

        ''' <summary>The language becomes the mailbox's msExchUserCulture; date and time formats must be ones of that
        ''' language, as Exchange checks (the formats and folder names themselves live in the mailbox's store).</summary>
        Private Sub SetRegionalConfiguration(parameters As Dictionary(Of String, Object))
            Dim mailbox = Typed(Text(parameters, "Identity"), "UserMailbox")
            Dim culture = CultureInfo.GetCultureInfo(Text(parameters, "Language"))
            For Each setting In {"DateFormat", "TimeFormat"}
                Dim valid = culture.DateTimeFormat.GetAllDateTimePatterns(If(setting = "DateFormat", "d"c, "t"c))
                If Text(parameters, setting) <> "" AndAlso Not valid.Contains(Text(parameters, setting)) Then Throw New ExchangeError("The " & setting & " """ & Text(parameters, setting) & """ isn't valid for current language setting """ & culture.Name & """. Valid formats include """ & String.Join(", ", valid) & """.")
            Next
            mailbox.Properties("msExchUserCulture").Value = culture.Name
            mailbox.CommitChanges()
        End Sub

        Private Shared Function IsOn(v As Object) As Boolean
            If TypeOf v Is SwitchParameter Then Return CType(v, SwitchParameter).IsPresent
            Return Convert.ToBoolean(CommandRunner.Unwrap(v), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Set-Mailbox, Set-MailUser, Set-MailContact, Set-DistributionGroup: each parameter writes its attribute.</summary>
        Private Sub SetRecipient(name As String, parameters As Dictionary(Of String, Object))
            Dim e = Find(Text(parameters, "Identity"))
            If RecipientType(e) = "" Then Throw New ExchangeError("The operation couldn't be performed because object '" & Text(parameters, "Identity") & "' couldn't be found on '" & _dc & "'.")
            For Each kv In parameters
                Dim attr As String = Nothing
                If Not SetAttributes.TryGetValue(kv.Key, attr) OrElse attr Is Nothing Then Continue For
                Dim v = kv.Value
                If TypeOf v Is SwitchParameter Then v = CType(v, SwitchParameter).IsPresent
                If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
                    e.Properties(attr).Clear()
                ElseIf TypeOf v Is Array Then
                    e.Properties(attr).Value = CType(v, Array).Cast(Of Object).Select(Function(x) Convert.ToString(x, CultureInfo.InvariantCulture)).Cast(Of Object).ToArray()
                Else
                    e.Properties(attr).Value = If(TypeOf v Is Boolean, v, Convert.ToString(v, CultureInfo.InvariantCulture))
                End If
            Next
            e.CommitChanges()
        End Sub

        Private Function GetExchangeServers() As List(Of PSObject)
            Dim domain = SmtpDomain()
            Return Search(RootDse("configurationNamingContext"), "(objectCategory=msExchExchangeServer)").Select(
                Function(sr)
                    Dim roles = CInt(sr.Properties("msExchCurrentServerRoles")(0))
                    Dim version = CStr(sr.Properties("serialNumber")(0))
                    Dim site = If(sr.Properties.Contains("msExchServerSite"), CStr(sr.Properties("msExchServerSite")(0)), "")
                    Dim serverName = CStr(sr.Properties("name")(0))
                    Return PSObject.Deserialized(TypeRoot & "ExchangeServer", New Dictionary(Of String, Object) From {
                        {"Identity", serverName}, {"Name", serverName}, {"Fqdn", serverName & "." & domain}, {"Domain", domain},
                        {"Site", domain & "/Configuration/Sites/" & If(site = "", "", site.Split(","c)(0).Substring(3))}, {"Edition", "Standard"},
                        {"AdminDisplayVersion", version}, {"ExchangeLegacyDN", CStr(sr.Properties("legacyExchangeDN")(0))},
                        {"DistinguishedName", CStr(sr.Properties("distinguishedName")(0))}, {"IsValid", True},
                        {"IsE14OrLater", Not version.StartsWith("Version 8.") AndAlso Not version.StartsWith("Version 6.")},
                        {"IsMailboxServer", (roles And 2) <> 0}, {"IsClientAccessServer", (roles And 4) <> 0},
                        {"IsUnifiedMessagingServer", (roles And 16) <> 0}, {"IsHubTransportServer", (roles And 32) <> 0}})
                End Function).ToList()
        End Function

        Private Function GetGlobalAddressLists() As List(Of PSObject)
            Return Search("CN=All Global Address Lists,CN=Address Lists Container," & CStr(ExchangeOrg().Properties("distinguishedName")(0)), "(objectClass=addressBookContainer)").Where(
                Function(sr) Not CStr(sr.Properties("name")(0)).Equals("All Global Address Lists", StringComparison.OrdinalIgnoreCase)).Select(
                Function(sr) PSObject.Deserialized(TypeRoot & "GlobalAddressList", New Dictionary(Of String, Object) From {
                    {"Identity", "\" & CStr(sr.Properties("name")(0))}, {"Name", CStr(sr.Properties("name")(0))}, {"DistinguishedName", CStr(sr.Properties("distinguishedName")(0))}})).ToList()
        End Function

        ''' <summary>The recipient as the cmdlets return it.</summary>
        Private Function Recipient(e As DirectoryEntry, kind As String) As PSObject
            e.RefreshCache()
            Dim dn = Value(e, "distinguishedName")
            Dim values As New Dictionary(Of String, Object) From {
                {"Identity", CanonicalName(dn)}, {"Name", Value(e, "name")}, {"DisplayName", Value(e, "displayName")},
                {"Alias", Value(e, "mailNickname")}, {"DistinguishedName", dn}, {"Guid", e.Guid},
                {"PrimarySmtpAddress", Value(e, "mail")}, {"RecipientTypeDetails", RecipientType(e)},
                {"EmailAddresses", e.Properties("proxyAddresses").Cast(Of Object).Select(Function(a) CStr(a)).ToArray()},
                {"LegacyExchangeDN", Value(e, "legacyExchangeDN")}}
            ' What the Set- cmdlets write reads back under the same names.
            For Each kv In SetAttributes.Where(Function(s) s.Value IsNot Nothing AndAlso Not values.ContainsKey(s.Key))
                values(kv.Key) = e.Properties(kv.Value).Value
            Next
            If kind = "Mailbox" Then
                values("IsMailboxEnabled") = True
                values("Database") = DnValue(Value(e, "homeMDB"))
                Dim mailboxGuid = TryCast(e.Properties("msExchMailboxGuid").Value, Byte())
                values("ExchangeGuid") = If(mailboxGuid Is Nothing, Guid.Empty, New Guid(mailboxGuid))
            End If
            Return PSObject.Deserialized(TypeRoot & kind, values)
        End Function

        Private Shared Function DnValue(dn As String) As String
            If dn = "" Then Return ""
            Return dn.Split(","c)(0).Substring(dn.IndexOf("="c) + 1)
        End Function

        ''' <summary>"CN=Ann,OU=Migrated,DC=target,DC=example" gives "target.example/Migrated/Ann".</summary>
        Private Shared Function CanonicalName(dn As String) As String
            Dim parts = dn.Split(","c).Select(Function(p) p.Trim()).ToList()
            Dim domain = String.Join(".", parts.Where(Function(p) p.StartsWith("DC=", StringComparison.OrdinalIgnoreCase)).Select(Function(p) p.Substring(3)))
            Dim names = parts.Where(Function(p) Not p.StartsWith("DC=", StringComparison.OrdinalIgnoreCase)).Select(Function(p) p.Substring(p.IndexOf("="c) + 1)).Reverse()
            Return domain & "/" & String.Join("/", names)
        End Function
    End Class

End Namespace
