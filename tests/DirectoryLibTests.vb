Imports System.DirectoryServices
Imports System.IO
Imports System.Net
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports ExchangeAutoDiscover.Ellerix.Exchange
Imports Xunit

<CollectionDefinition("DirectoryLibs", DisableParallelization:=True)>
Public Class DirectoryLibsCollection
End Class

''' <summary>
''' The directory libraries as their callers use them, on a copy of the seed directory (source
''' forest at 127.0.0.1, target forest at 127.0.0.2): 003's settings store, 010's discovery and
''' Exchange topology, 008's Autodiscover.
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

    <Fact>
    Public Sub FindsCatalogsControllersAndTheExchangeTopology()
        Dim gc = Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain("127.0.0.2", New NetworkCredential("Administrator", "Target#Pass1", "TARGET"), True)
        Assert.Equal("GC://tgtdc1.target.example", gc.Path)
        Dim rootDse = Common.GetDirectoryEntry("127.0.0.2:389", "TARGET\Administrator", "Target#Pass1", "/RootDSE")
        Assert.Contains(Ellerix.CommonClasses.LDAP.ActiveDirectory.GetAllDCsInDomain(True, rootDse), Function(dc) dc.Path.Contains("CN=TGTDC1,CN=Servers,CN=Default-First-Site-Name"))

        Dim source = Common.GetExchangeServersAndDatabases(Common.GetConfigContainer(Common.GetDirectoryEntry("127.0.0.1:389", "SOURCE\Administrator", "Source#Pass1", "/RootDSE"), ""))
        Dim server = Assert.Single(source.Servers)
        Assert.Equal("SRCEX1", server.Name)
        Assert.Equal(2010, server.VersionNumber)
        Dim database = Assert.Single(source.MailboxDatabases)
        Assert.Equal("SourceDB01", database.Name)
        Assert.Equal(4, database.MailboxCount)
    End Sub

    ''' <summary>
    ''' The seed's Exchange 2010 server gets the address and virtual directories an installed server
    ''' has; Autodiscover then answers from them for the SMTP domain's directory.
    ''' </summary>
    <Fact>
    Public Sub AutodiscoverResolvesAMailboxUsersCasSettings()
        Dim server As New DirectoryEntry("LDAP://127.0.0.1/CN=SRCEX1,CN=Servers,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=Source Org,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=source,DC=example", "SOURCE\Administrator", "Source#Pass1")
        Common.SetProp(server, "networkAddress", {"ncacn_ip_tcp:srcex1.source.example"}, True)
        Dim protocols = server.Children.Add("CN=Protocols", "container")
        protocols.CommitChanges()
        Dim http = protocols.Children.Add("CN=HTTP", "container")
        http.CommitChanges()
        Dim rpc = http.Children.Add("CN=Rpc (Default Web Site)", "msExchRpcHttpVirtualDirectory")
        rpc.Properties("msExchExternalHostName").Value = "mail.source.example"
        rpc.Properties("msExchExternalAuthenticationMethods").Value = 2
        rpc.CommitChanges()
        Dim ews = http.Children.Add("CN=EWS (Default Web Site)", "msExchWebServicesVirtualDirectory")
        ews.Properties("msExchExternalHostName").Value = "https://mail.source.example/EWS/Exchange.asmx"
        ews.CommitChanges()

        Dim helper As New AutoDiscoverHelper(New NetworkCredential("Administrator", "Source#Pass1", "SOURCE"), AutoDiscoverHelper.Mode.OnPremExchange)
        Dim failed As New List(Of String)
        helper.ResolveUsers(New List(Of String) From {"alice.adams@source.example", "nobody@source.example"}, failed)
        Dim cas = helper.GetOffice365CasInfo("Alice.Adams@source.example")
        Assert.Equal("srcex1.source.example", cas.ServerName)
        Assert.Equal("mail.source.example", cas.RPCoverHTTPExchangeProxyServer)
        Assert.Equal("Ntlm", cas.RPCoverHTTPProxyAuthticationMode)
        Assert.Equal("14.03.0123.004", cas.CasVersion)
        Assert.Equal("/o=Source Org/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=aadams", cas.UserDN)
        Assert.Equal({"nobody@source.example"}, failed)
    End Sub

End Class
