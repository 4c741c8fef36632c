Imports System.DirectoryServices
Imports System.IO
Imports System.Net
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.MMMCommon
Imports Ellerix.MMMCommon.Directory
Imports Ellerix.MMMCommon.DomainObjects
Imports ExchangeAutoDiscover.Ellerix.Exchange
Imports Xunit

<CollectionDefinition("DirectoryLibs", DisableParallelization:=True)>
Public Class DirectoryLibsCollection
End Class

''' <summary>
''' The directory libraries as their callers use them, on a copy of the seed directory (source
''' forest at 127.0.0.1, target forest at 127.0.0.2): 003's settings store, 010's discovery and
''' Exchange topology, 013's user matching and DN parser, 008's Autodiscover.
''' </summary>
<Collection("DirectoryLibs")>
Public Class DirectoryLibTests
    Implements IDisposable

    Private ReadOnly _previousDirectory As String = Environment.GetEnvironmentVariable("ELLERIX_DIRECTORY")
    Private ReadOnly _previousRegistry As String = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "dirlibs-" & Guid.NewGuid().ToString("N") & ".xml")

    ''' <summary>
    ''' 008 writes TLS switches to HKLM; Mono keeps that hive under MONO_REGISTRY_PATH, here a
    ''' folder a normal user may write.
    ''' </summary>
    Public Sub New()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.xml"), _directory)
        Environment.SetEnvironmentVariable("ELLERIX_DIRECTORY", _directory)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "dirlibs-registry"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("ELLERIX_DIRECTORY", _previousDirectory)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", _previousRegistry)
        File.Delete(_directory)
    End Sub

    <Fact>
    Public Sub SolutionSettingsKeepASettingInTheTargetConfiguration()
        Using settings As New SolutionSettings("127.0.0.2", 389, "Administrator", "TARGET", "Target#Pass1")
            Assert.Equal("CN=Ellerix,CN=Target Org,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=target,DC=example", settings.EllerixContainer.SelfDistinguishedName)
            settings.Products("Ellerix Collaboration Suite").Settings("LinkAttribute") = "extensionAttribute10"
        End Using
        Using settings As New SolutionSettings("127.0.0.2", 389, "Administrator", "TARGET", "Target#Pass1")
            Assert.Equal("extensionAttribute10", settings.Products("Ellerix Collaboration Suite").Settings("LinkAttribute"))
        End Using
    End Sub

    ''' <summary>
    ''' A setting persisted through the registry helpers is read back by ObtainAppSetting.
    ''' </summary>
    <Fact>
    Public Sub SolutionSettingsReadBackAPersistedAppSetting()
        SolutionSettings.Utility.PersistAppSetting("UnreachableCASTimeout", 15)
        Assert.Equal(15, SolutionSettings.Utility.ObtainAppSetting("UnreachableCASTimeout", SolutionSettings.Utility.AppSettingType.NUMERICTYPE))
        SolutionSettings.Utility.RemoveUISetting("UnreachableCASTimeout")
    End Sub

    <Fact>
    Public Sub FindsCatalogsControllersAndTheExchangeTopology()
        Dim gc = Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain("127.0.0.2", New NetworkCredential("Administrator", "Target#Pass1", "TARGET"), True)
        Assert.Equal("GC://tgtdc1.target.example", gc.Path)
        Dim rootDse = Common.GetDirectoryEntry("127.0.0.2:389", "TARGET\Administrator", "Target#Pass1", "/RootDSE")
        Assert.Contains(Ellerix.CommonClasses.LDAP.ActiveDirectory.GetAllDCsInDomain(True, rootDse), Function(dc) dc.Path.Contains("CN=TGTDC1,CN=Servers,CN=Default-First-Site-Name"))

        Dim source = Common.GetExchangeServersAndDatabases(Common.GetConfigContainer(Common.GetDirectoryEntry("127.0.0.1:389", "SOURCE\Administrator", "Source#Pass1", "/RootDSE"), ""))
        Dim server = Assert.Single(source.Servers)
        Assert.Equal("SRCEX1", server.Name)
        Assert.Equal("srcex1.source.example", server.FQDN)
        Assert.Equal(2010, server.VersionNumber)
        Dim database = Assert.Single(source.MailboxDatabases)
        Assert.Equal("SourceDB01", database.Name)
        Assert.Equal(4, database.MailboxCount)
    End Sub

    ''' <summary>
    ''' A mailbox database with more mailboxes than one ranged page holds lists each of them once.
    ''' </summary>
    <Fact>
    Public Sub ListsEveryMailboxOfADatabaseBeyondOnePage()
        Dim doc As New Xml.XmlDocument
        doc.Load(_directory)
        Dim alice = CType(doc.SelectSingleNode("//object[@sAMAccountName='aadams']"), Xml.XmlElement)
        For i = 1 To 1000
            Dim box = doc.CreateElement("object")
            box.SetAttribute("dn", "CN=Box " & i & ",OU=Staff,DC=source,DC=example")
            box.SetAttribute("class", "user")
            box.SetAttribute("homeMDB", alice.GetAttribute("homeMDB"))
            alice.ParentNode.AppendChild(box)
        Next
        doc.Save(_directory)

        Dim source = Common.GetExchangeServersAndDatabases(Common.GetConfigContainer(Common.GetDirectoryEntry("127.0.0.1:389", "SOURCE\Administrator", "Source#Pass1", "/RootDSE"), ""))
        Dim database = Assert.Single(source.MailboxDatabases)
        Assert.Equal(1004, database.MailboxCount)
        Assert.Equal(1004, database.Mailboxes.Select(Function(m) m.DN).Distinct(StringComparer.OrdinalIgnoreCase).Count())
    End Sub

    ''' <summary>
    ''' A mailbox database without the offline flag is listed as online, and the database after it is
    ''' listed too, by 013's helper and by 019's two lookups.
    ''' </summary>
    <Fact>
    Public Sub ListsADatabaseThatHasNoOfflineFlag()
        Dim doc As New Xml.XmlDocument
        doc.Load(_directory)
        Dim first = CType(doc.SelectSingleNode("//object[starts-with(@dn, 'CN=SourceDB01,')]"), Xml.XmlElement)
        Dim second = CType(first.CloneNode(True), Xml.XmlElement)
        second.SetAttribute("dn", first.GetAttribute("dn").Replace("CN=SourceDB01,", "CN=SourceDB02,"))
        second.SetAttribute("msExchEDBOffline", "TRUE")
        first.RemoveAttribute("msExchEDBOffline")
        first.ParentNode.InsertAfter(second, first)
        doc.Save(_directory)

        Dim server As New EllerixADHelperClass.EllerixADHelper.EXStorageGroup With {.StorageGroupDN = "CN=SRCEX1,CN=Servers,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=Source Org,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=source,DC=example"}
        Dim stores = EllerixADHelperClass.EllerixADHelper.GetExchangeStores(server, "127.0.0.1", 389, "SOURCE", "Administrator", "Source#Pass1", True)
        Assert.Equal({"SourceDB01 False", "SourceDB02 True"}, stores.Cast(Of EllerixADHelperClass.EllerixADHelper.EXStore).Select(Function(s) s.Name & " " & s.DatabaseOffline))
        Dim group As New Ellerix.Migration.Staging.EXStorageGroup With {.StorageGroupDN = server.StorageGroupDN}
        Assert.Equal({"SourceDB01 False", "SourceDB02 True"}, Ellerix.Migration.Staging.Logic.GetExchangeStores(group, "127.0.0.1", 389, "SOURCE", "Administrator", "Source#Pass1", True).Select(Function(s) s.Name & " " & s.DatabaseOffline))
        Assert.Equal({"SourceDB01 False", "SourceDB02 True"}, Ellerix.Migration.Staging.Logic.GetExchangeStoresFromBrowser(group, "127.0.0.1", 389, "SOURCE", "Administrator", "Source#Pass1", True).Cast(Of Ellerix.Migration.Staging.EXStore).Select(Function(s) s.Name & " " & s.DatabaseOffline))
    End Sub

    ''' <summary>
    ''' An organization read through a domain controller without extended information is stored in
    ''' AD LDS (here an application partition added to the source forest) under the controller's name.
    ''' </summary>
    <Fact>
    Public Sub StoresAnOrganizationReadWithoutDomainInformation()
        Dim doc As New Xml.XmlDocument
        doc.Load(_directory)
        Dim partition = doc.CreateDocumentFragment()
        partition.InnerXml = "<object dn='CN=Ellerix,CN=Partitions,CN=Configuration,DC=source,DC=example' class='crossRef' nCName='DC=Ellerix,DC=Application'/>" &
            "<object dn='DC=Ellerix,DC=Application' class='container'/><object dn='CN=Exchange Organizations,DC=Ellerix,DC=Application' class='container'/>"
        doc.SelectSingleNode("//forest[@default='true']").AppendChild(partition)
        doc.Save(_directory)

        Dim lds As New EllerixADHelperClass.EllerixADHelper.ADLds.ADLDSInfo With {.ServerName = "127.0.0.1", .Port = 389, .Domain = "SOURCE", .UserName = "Administrator", .Password = "Source#Pass1"}
        Dim org As New EllerixADHelperClass.EllerixADHelper.EXOrgInfo With {.Name = "Target Org", .OrgGUID = Guid.NewGuid().ToString(), .ExchangeVersionString = "Version 15.1 (Build 1713.5)", .ExchangeVersionCode = "15"}
        Dim controller As New EllerixDomainController("127.0.0.2", "389", "Administrator", "TARGET", "Target#Pass1", False)
        Dim orgDn As String = Nothing, adDn As String = Nothing
        Using helper As New EllerixADHelperClass.EllerixADHelper.ADLds
            helper.UpdateExchangeOrgObject(lds, org, controller, orgDn, adDn)
        End Using
        Assert.Equal("CN=tgtdc1.target.example,CN=" & org.OrgGUID & ",CN=Exchange Organizations,DC=Ellerix,DC=Application", adDn)
    End Sub

    <Fact>
    Public Sub MatchesASourceUserToItsTargetAccount()
        Dim source As New ADEnvironment With {.DomainController = New EllerixDomainController("127.0.0.1", "389", "Administrator", "SOURCE", "Source#Pass1", False)}
        Dim target As New ADEnvironment With {.DomainController = New EllerixDomainController("127.0.0.2", "389", "Administrator", "TARGET", "Target#Pass1", False)}
        Dim migrated As New DirectoryEntry("LDAP://127.0.0.2/OU=Migrated,DC=target,DC=example", "TARGET\Administrator", "Target#Pass1")
        EllerixADHelperClass.EllerixADHelper.CreateAccount(migrated, "Alice Adams", "aadams", False)

        Dim alice = Selection("Alice Adams", "aadams", "alice.adams@source.example")
        Assert.True(EllerixADHelperClass.EllerixADHelper.MatchUser(False, source, target, alice, False))
        Assert.Equal("CN=Alice Adams,OU=Migrated,DC=target,DC=example", alice.TargetRecipient.TargetDN)
        Assert.False(EllerixADHelperClass.EllerixADHelper.MatchUser(False, source, target, Selection("Bob Brown", "bbrown", "bob.brown@source.example"), False))
    End Sub

    ''' <summary>
    ''' A path with a server and no port whose name holds a leading space and a comma binds
    ''' through the escaped retry of GetAdObject.
    ''' </summary>
    <Fact>
    Public Sub BindsAPathWhoseNameNeedsEscaping()
        Dim migrated As New DirectoryEntry("LDAP://127.0.0.2/OU=Migrated,DC=target,DC=example", "TARGET\Administrator", "Target#Pass1")
        Dim contact = migrated.Children.Add("CN=\20Smith\, John", "contact")
        contact.Properties("mail").Value = "jsmith@target.example"
        contact.CommitChanges()

        Dim entry = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://127.0.0.2/CN= Smith, John,OU=Migrated,DC=target,DC=example", "TARGET", "Administrator", "Target#Pass1")
        Assert.NotNull(entry)
        Assert.Equal("jsmith@target.example", entry.Properties("mail").Value)
    End Sub

    Private Shared Function Selection(displayName As String, samAccountName As String, mail As String) As MigrationSelection
        Dim result As New MigrationSelection
        result.SourceRecipient.DisplayName = displayName
        result.SourceRecipient.SamAccountName = samAccountName
        result.SourceRecipient.PrimarySmtp = "SMTP:" & mail
        Return result
    End Function

    ''' <summary>
    ''' Autodiscover answers for a seed mailbox of each forest from its Exchange server's address and
    ''' virtual directories, found through the SMTP domain's directory; an address with no mailbox is refused.
    ''' </summary>
    <Fact>
    Public Sub AutodiscoverResolvesAMailboxOfEachForest()
        Dim source As New AutoDiscoverHelper(New NetworkCredential("Administrator", "Source#Pass1", "SOURCE"), AutoDiscoverHelper.Mode.OnPremExchange)
        Dim failed As New List(Of String)
        source.ResolveUsers(New List(Of String) From {"alice.adams@source.example", "nobody@source.example"}, failed)
        Dim cas = source.GetOffice365CasInfo("Alice.Adams@source.example")
        Assert.Equal({"srcex1.source.example", "mail.source.example", "Ntlm", "14.03.0123.004"}, {cas.ServerName, cas.RPCoverHTTPExchangeProxyServer, cas.RPCoverHTTPProxyAuthticationMode, cas.CasVersion})
        Assert.Equal({"nobody@source.example"}, failed)

        Dim target As New AutoDiscoverHelper(New NetworkCredential("Administrator", "Target#Pass1", "TARGET"), AutoDiscoverHelper.Mode.OnPremExchange)
        target.ResolveUser("tara.tanner@target.example")
        cas = target.GetOffice365CasInfo
        Assert.Equal({"tgtex1.target.example", "mail.target.example", "15.01.1713.005"}, {cas.ServerName, cas.RPCoverHTTPExchangeProxyServer, cas.CasVersion})
    End Sub

    <Theory>
    <InlineData("CN=Smith\, John,OU=Sales,DC=contoso,DC=com", "CN=Smith\, John,OU=Sales,DC=contoso,DC=com")>
    <InlineData("CN=""Smith, John"",OU=Sales;DC=x", "CN=Smith\, John,OU=Sales,DC=x")>
    <InlineData("cn=Jane+sn=Doe,dc=x", "cn=Jane+sn=Doe,dc=x")>
    <InlineData("CN=""Jane""+SN=Doe,DC=x", "CN=Jane+SN=Doe,DC=x")>
    <InlineData("1.3.6.1.4.1.1466.0=#04024869,O=Test", "1.3.6.1.4.1.1466.0=#04024869,O=Test")>
    <InlineData("CN=Before\0DAfter,O=Test", "CN=Before\0DAfter,O=Test")>
    <InlineData("CN=Lu\C4\8Di\C4\87", "CN=Lučić")>
    Public Sub ParsesAndEscapesRfc2253Names(input As String, expected As String)
        Assert.Equal(expected, New DistinguishedName(input).ToString())
    End Sub

    <Theory>
    <InlineData("CN=a\", "cannot end the name")>
    <InlineData("CN=""abc", "unterminated quoted string")>
    <InlineData("CN=a=b", "'=' must be escaped")>
    <InlineData("CN=#zz", "invalid escape sequence")>
    <InlineData("=x", "attribute name")>
    Public Sub RefusesMalformedNames(input As String, reason As String)
        Dim ex = Assert.Throws(Of ArgumentException)(Function() New DistinguishedName(input))
        Assert.Contains(reason, ex.Message)
    End Sub

    <Fact>
    Public Sub ComparesNamesAndTheirHierarchyWithoutCase()
        Dim user As New DistinguishedName("CN=Jane,OU=Sales,DC=x")
        Assert.Equal(New DistinguishedName("ou=sales,dc=X"), user.Parent)
        Assert.True(New DistinguishedName("DC=x").ContainsChild(user))
        Assert.False(New DistinguishedName("OU=Sales,DC=y").ContainsChild(user))
        Assert.NotEqual(New DistinguishedName("CN=a+SN=b+OU=c,DC=x"), New DistinguishedName("CN=a+SN=c+OU=b,DC=x"))
    End Sub

End Class
