' Stand-in for Exchange 2010+ remote PowerShell (see PowerShell.vb): the cmdlets 018 and 016 run,
' acting on the directory stand-in's objects through System.DirectoryServices with the session's
' credential, and writing the attributes Exchange writes when it mail-enables a recipient.
' Objects come back as deserialized Exchange objects; failures come back as error text, which
' the caller turns into error records.
Imports System.DirectoryServices
Imports System.Globalization
Imports System.Management.Automation.Remoting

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
            {"Get-Mailbox", {"Identity"}},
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

        Public Function Run(name As String, parameters As Dictionary(Of String, Object), errors As List(Of String)) As List(Of PSObject)
            Dim allowed = Accepted(name)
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
                    Case "get-mailbox" : output.Add(GetMailbox(Text(parameters, "Identity")))
                    Case "get-exchangeserver" : output.AddRange(GetExchangeServers())
                    Case "get-globaladdresslist" : output.AddRange(GetGlobalAddressLists())
                    Case "update-globaladdresslist" : Find(Text(parameters, "Identity"))
                    Case Else : SetRecipient(name, parameters)
                End Select
            Catch ex As ExchangeError
                errors.Add(ex.Message)
            Catch ex As DirectoryServicesCOMException
                errors.Add("Active Directory operation failed on " & _dc & ". " & ex.Message.Trim())
            End Try
            Return output
        End Function

        ''' <summary>An error the cmdlet reports without stopping the pipeline.</summary>
        Private NotInheritable Class ExchangeError
            Inherits Exception

            Public Sub New(message As String)
                MyBase.New(message)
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
            If e.SchemaClassName = "group" Then Return "MailUniversalDistributionGroup"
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
                    e.Properties("msExchRecipientTypeDetails").Value = 256L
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

        Private Function GetMailbox(identity As String) As PSObject
            Dim e = Find(identity)
            If RecipientType(e) <> "UserMailbox" Then Throw New ExchangeError("The operation couldn't be performed because object '" & identity & "' couldn't be found on '" & _dc & "'.")
            Return Recipient(e, "Mailbox")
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
            If kind = "Mailbox" Then
                values("IsMailboxEnabled") = True
                values("Database") = DnValue(Value(e, "homeMDB"))
                Dim mailboxGuid = TryCast(e.Properties("msExchMailboxGuid").Value, Byte())
                values("ExchangeGuid") = If(mailboxGuid Is Nothing, Guid.Empty, New Guid(mailboxGuid))
            End If
            If kind = "MailUser" OrElse kind = "MailContact" Then values("ExternalEmailAddress") = Value(e, "targetAddress")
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
