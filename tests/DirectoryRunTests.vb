Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Ellerix.Migration.Staging
Imports Xunit

''' <summary>
''' The engine's runs (017 Module1.DoTask, then what Main does with its results) on agreements saved
''' by 019's classes, against a copy of the seed directory. Main itself stops at the licence check,
''' which refuses here; these tests set up the run state Main sets up and go on from the check.
''' </summary>
<Collection("Directory")>
Public Class DirectoryRunTests
    Private ReadOnly _work As String
    Private ReadOnly _directoryFile As String
    Private Shared _runs As Integer

    Public Sub New()
        _work = Path.Combine(Path.GetTempPath(), "ellerix-run-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_work)
        _directoryFile = Path.Combine(_work, "directory.xml")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.xml"), _directoryFile)
        Environment.SetEnvironmentVariable("ELLERIX_DIRECTORY", _directoryFile)
        ' New target objects are enabled in the second pass once this many seconds old (default 30).
        Common.PersistAppSetting("NewObjectWaitTimeInTotalSec", 0)
    End Sub

    Private Function NewAgreement(name As String, groupMode As Boolean, whatIf As Boolean, Optional targetPassword As String = "Target#Pass1") As String
        Dim ca = Path.Combine(_work, name)
        Directory.CreateDirectory(ca)
        Dim o As New options With {.IsGroupMode = groupMode, .IsWhatIfMode = whatIf, .AgreementDescription = name,
            .TargetLocation = "OU=Migrated,DC=target,DC=example",
            .TargetObjectType = If(groupMode, iBase.ObjectType.MailEnabledGroup, iBase.ObjectType.MailEnabledUser),
            .UserOptions = New UserProps, .GroupOptions = New GroupProps}
        o.SourceCreds = New NetCredential With {.ServerName = "127.0.0.1", .LdapPort = 389, .Domain = "SOURCE", .Username = "Administrator", .Password = "Source#Pass1"}
        o.TargetCreds = New NetCredential With {.ServerName = "127.0.0.2", .LdapPort = 389, .Domain = "TARGET", .Username = "Administrator", .Password = targetPassword}
        o.SourceFilter.SearchType = If(groupMode, iBase.FilterSearchType.MailEnabledGroup, iBase.FilterSearchType.MailboxEnabledUser)
        o.SourceFilter.SearchRootDN = If(groupMode, "OU=Groups", "OU=Staff") & ",DC=source,DC=example"
        o.SourceFilter.SearchScope = DirectoryServices.SearchScope.Subtree
        o.SerializeToFile(Path.Combine(ca, "options.dat"))
        Dim props = Logic.GetSchemaAttributes(New NetCredential With {.ServerName = "127.0.0.2", .LdapPort = 389, .Domain = "TARGET", .Username = "Administrator", .Password = "Target#Pass1"}, If(groupMode, "group", "user"))
        Logic.SetDefaultSynchProps(props, False)
        props.SerializeToFile(Path.Combine(ca, "props.dat"))
        Return ca
    End Function

    ''' <summary>Runs an agreement as Main does after the licence check; returns the run's log.</summary>
    Private Shared Function RunEngine(ca As String) As String
        Dim engine = Assembly.Load("Ellerix.Staging.Engine").GetType("Ellerix.Migration.Staging.Engine.Module1")
        Dim flags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim setField = Sub(name As String, value As Object) engine.GetField(name, flags).SetValue(Nothing, value)
        Dim invoke = Function(name As String, args As Object()) engine.GetMethod(name, flags).Invoke(Nothing, args)
        ' The engine loads 018 from its own folder, where the build puts it beside the engine.
        Dim exchange = Path.Combine(Path.GetDirectoryName(engine.Assembly.Location), "Ellerix.Staging.Ex2010PowerShell.dll")
        If Not File.Exists(exchange) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Ellerix.Staging.Ex2010PowerShell.dll"), exchange)
        Dim o = options.DeSerializeFromFile(Path.Combine(ca, "options.dat"))
        _runs += 1
        o.LogInfo.LogFileName = "run" & _runs & If(o.IsWhatIfMode, ".Synch.WhatIf.log", ".Synch.log")
        o.LogInfo.LogLocation = Path.Combine(ca, "logs") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(o.LogInfo.LogLocation)
        o.AgreementFileSystemLocation = ca
        Dim props As New PropsCollection
        Dim users As New DS_SynchObjectDataBase
        If Not o.IsWhatIfMode Then
            props.DeSerializeFromFile(Path.Combine(ca, "props.dat"))
            If File.Exists(Path.Combine(ca, "users.data")) Then users.ReadXml(Path.Combine(ca, "users.data"))
        End If
        setField("CA_Location", ca)
        setField("CaOptions", o)
        setField("Props", props)
        setField("_userDataBase", users)
        For Each list In {"_CompletedUsers", "_FailedUsers", "_SkippedUsers"}
            setField(list, New List(Of iBase.Status))
        Next
        setField("_GroupGUIDSProcessedThisRUN", New List(Of Guid))
        Dim started = Now
        invoke("DoTask", Nothing)
        For Each kind In {"Completed", "Failed", "Skipped"}
            Dim list = CType(engine.GetField("_" & kind & "Users", flags).GetValue(Nothing), List(Of iBase.Status))
            If list.Count <> 0 Then invoke("DumpObjectsToDIsk", New Object() {Path.Combine(o.LogInfo.LogLocation, Path.GetFileNameWithoutExtension(o.LogInfo.LogFileName) & "." & kind), list})
        Next
        If Not o.IsWhatIfMode Then
            invoke("MarkDirtyObjects", New Object() {started})
            users.WriteXml(Path.Combine(ca, "users.data"), Data.XmlWriteMode.WriteSchema)
        End If
        Return File.ReadAllText(Path.Combine(o.LogInfo.LogLocation, o.LogInfo.LogFileName))
    End Function

    ''' <summary>The objects of the directory file under a DN, with their attributes.</summary>
    Private Function ObjectsUnder(dn As String) As Dictionary(Of String, ILookup(Of String, String))
        Return XDocument.Load(_directoryFile).Descendants("object").Where(Function(x) x.Attribute("dn").Value.EndsWith("," & dn, StringComparison.OrdinalIgnoreCase)).ToDictionary(
            Function(x) x.Attribute("dn").Value, Function(x) x.Elements("a").ToLookup(Function(a) a.Attribute("n").Value, Function(a) a.Value, StringComparer.OrdinalIgnoreCase))
    End Function

    Private Shared Function RunFile(ca As String, suffix As String) As String()
        Return Directory.GetFiles(Path.Combine(ca, "logs"), "run*" & suffix).SelectMany(Function(f) File.ReadAllLines(f).Skip(1)).ToArray()
    End Function

    <Fact>
    Public Sub UserModeCreatesAndMailEnablesTargetUsersAndTheNextRunFindsThemLinked()
        Dim ca = NewAgreement("Users", False, False)
        ' Alice's manager: the pass that enables new objects has no synced-objects map, so it leaves it to the next run.
        Using source As New DirectoryServices.DirectoryEntry("LDAP://127.0.0.1/CN=Alice Adams,OU=Staff,DC=source,DC=example", "SOURCE\Administrator", "Source#Pass1")
            source.Properties("manager").Value = "CN=Bob Brown,OU=Staff,DC=source,DC=example"
            source.CommitChanges()
        End Using
        Assert.Contains("Source manager could not be resolved to target object", RunEngine(ca))
        Dim migrated = ObjectsUnder("OU=Migrated,DC=target,DC=example")
        Dim alice = migrated("CN=Alice Adams,OU=Migrated,DC=target,DC=example")
        Assert.Equal(3, migrated.Count)
        Assert.Equal("aadams", alice("mailNickname").Single())
        Assert.Equal("128", alice("msExchRecipientTypeDetails").Single())
        Assert.Contains("SMTP:", alice("targetAddress").Single())
        Assert.Equal(3, RunFile(ca, ".Completed").Length)
        Assert.Contains(RunFile(ca, ".Skipped"), Function(l) l.Contains("CN=Dave Davis"))
        Assert.True(File.Exists(Path.Combine(ca, "users.data")))

        Dim second = RunEngine(ca)
        Assert.Equal(3, ObjectsUnder("OU=Migrated,DC=target,DC=example").Count)
        Assert.Equal(6, RunFile(ca, ".Completed").Length)
        Assert.Contains("Found matching object based on", second)
        Assert.Equal("CN=Bob Brown,OU=Migrated,DC=target,DC=example", ObjectsUnder("OU=Migrated,DC=target,DC=example")("CN=Alice Adams,OU=Migrated,DC=target,DC=example")("manager").Single())
    End Sub

    <Fact>
    Public Sub LinkedMailboxRunKeepsTheTargetAccountType()
        Dim ca = NewAgreement("Linked", False, False)
        Dim o = options.DeSerializeFromFile(Path.Combine(ca, "options.dat"))
        o.TargetObjectType = iBase.ObjectType.MailboxEnabledUserLinked
        o.SerializeToFile(Path.Combine(ca, "options.dat"))
        RunEngine(ca)
        Assert.Equal(512, CInt(ObjectsUnder("OU=Migrated,DC=target,DC=example")("CN=Alice Adams,OU=Migrated,DC=target,DC=example")("userAccountControl").Single()) And 512)
    End Sub

    <Fact>
    Public Sub WhatIfRunCreatesNothing()
        Dim log = RunEngine(NewAgreement("WhatIf", False, True))
        Assert.Empty(ObjectsUnder("OU=Migrated,DC=target,DC=example"))
        Assert.Contains("CN=Alice Adams,OU=Staff,DC=source,DC=example", log)
    End Sub

    <Fact>
    Public Sub GroupModeCreatesTheGroupsWithTheirMigratedMembersAndWritesTheReports()
        RunEngine(NewAgreement("Users", False, False))
        Dim ca = NewAgreement("Groups", True, False)
        RunEngine(ca)
        Dim team = ObjectsUnder("OU=Migrated,DC=target,DC=example")("CN=Sales Team,OU=Migrated,DC=target,DC=example")
        Assert.Contains("CN=Alice Adams,OU=Migrated,DC=target,DC=example", team("member"))
        Assert.Equal("salesteam", team("mailNickname").Single())
        Assert.True(File.Exists(Path.Combine(ca, "Group Reports", "GroupMemberResults.Data.xml")))
        Assert.True(File.Exists(Path.Combine(ca, "Group Reports", "GroupMemberResults.xml")))
        Assert.Equal(2, Directory.GetFiles(ca, "*.GDF").Length)
    End Sub

    <Fact>
    Public Sub ThePreScriptGetsTheSourceObjectsValuesForItsParameters()
        Dim ca = NewAgreement("Script", False, False)
        Dim script = Path.Combine(_work, "pre.sh"), seen = Path.Combine(_work, "seen.txt")
        File.WriteAllText(script, "echo ""$@"" >> """ & seen & """" & vbLf)
        Dim o = options.DeSerializeFromFile(Path.Combine(ca, "options.dat"))
        o.PreScript = New ScriptOptions With {.RunScript = True, .WaitForScript = True, .ScriptFile = "/bin/sh",
            .ScriptParameters = """" & script & """ %SourceSamAccountName% ""%SourceDN%"" %SourceProxyAddresses%"}
        o.SerializeToFile(Path.Combine(ca, "options.dat"))
        RunEngine(ca)
        Assert.Contains("aadams CN=Alice Adams,OU=Staff,DC=source,DC=example SMTP:alice.adams@source.example|smtp:aadams@source.example", File.ReadAllLines(seen))
        ' Without ScriptParameters.xml the arguments go to the script as they were given.
        Dim list = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScriptParameters.xml")
        File.Move(list, list & ".off")
        Try
            RunEngine(ca)
        Finally
            File.Move(list & ".off", list)
        End Try
        Assert.Contains("%SourceSamAccountName% %SourceDN% %SourceProxyAddresses%", File.ReadAllLines(seen))
    End Sub

    <Fact>
    Public Sub ACustomLinkAttributeGetsTheSourceGuidWhenATargetIsCheckedAndWhenItIsRelinked()
        Dim o As New options With {.TargetObjectType = iBase.ObjectType.MailboxEnabledUser, .LinkAttribute = iBase.LinkAttrib.Custom, .CustomLinkAttribute = "extensionAttribute10", .UpdateSourceWithX500 = True}
        Dim linked = Function() ObjectsUnder("CN=Users,DC=target,DC=example")("CN=Tara Tanner,CN=Users,DC=target,DC=example")("extensionAttribute10").SingleOrDefault()
        Using source As New DirectoryServices.DirectoryEntry("LDAP://127.0.0.1/CN=Alice Adams,OU=Staff,DC=source,DC=example", "SOURCE\Administrator", "Source#Pass1"),
              target As New DirectoryServices.DirectoryEntry("LDAP://127.0.0.2/CN=Tara Tanner,CN=Users,DC=target,DC=example", "TARGET\Administrator", "Target#Pass1")
            Dim isNew, cleared As Boolean
            Assert.NotNull(Logic.DoCheckObjectRequiredProps(isNew, cleared, o, target, o.LinkAttribute, source.Guid.ToString))
            Assert.Equal(source.Guid.ToString, linked())
            target.Properties("extensionAttribute10").Clear()
            target.CommitChanges()
            Logic.DoAddx500FromTargetToSource(True, Nothing, o, target, source, True, o.LinkAttribute)
            Assert.Equal(source.Guid.ToString, linked())
        End Using
    End Sub

    <Fact>
    Public Sub AGroupFoundByItsAddressIsLinkedThroughTheCustomLinkAttribute()
        ' The found group is bound without a server, as from a machine of the target forest.
        Dim doc = XDocument.Load(_directoryFile)
        For Each forest In doc.Root.Elements("forest")
            forest.SetAttributeValue("default", If(forest.Attribute("default") Is Nothing, "true", Nothing))
        Next
        doc.Save(_directoryFile)
        Dim ca = NewAgreement("Groups", True, False)
        Dim o = options.DeSerializeFromFile(Path.Combine(ca, "options.dat"))
        o.LinkAttribute = iBase.LinkAttrib.Custom
        o.CustomLinkAttribute = "extensionAttribute10"
        o.FailObjectifTargetExists = False
        o.TreatMatchingObjectsAsMatch = True
        o.SerializeToFile(Path.Combine(ca, "options.dat"))
        RunEngine(ca)
        Using team As New DirectoryServices.DirectoryEntry("LDAP://127.0.0.2/CN=Sales Team,OU=Migrated,DC=target,DC=example", "TARGET\Administrator", "Target#Pass1")
            Dim linked = team.Properties("extensionAttribute10").Value
            team.Properties("extensionAttribute10").Clear()
            team.CommitChanges()
            RunEngine(ca)
            Dim found = ObjectsUnder("OU=Migrated,DC=target,DC=example")("CN=Sales Team,OU=Migrated,DC=target,DC=example")
            Assert.Equal(linked, found("extensionAttribute10").SingleOrDefault())
            Assert.Empty(found("Custom"))
        End Using
    End Sub

    <Fact>
    Public Sub MailboxEnablingAUserWhoAlreadyHasAMailboxOnTheDatabaseReturnsThatMailbox()
        Dim target As New NetCredential With {.ServerName = "127.0.0.2", .LdapPort = 389, .Domain = "TARGET", .Username = "Administrator", .Password = "Target#Pass1"}
        Dim exchange As New Exchange2010.Exchange2010Administration("http://tgtex1.target.example/PowerShell/?serializationLevel=Full", target)
        Dim errors As String = Nothing
        Dim mailbox = exchange.MailboxEnableExistingADUser("CN=Tara Tanner,CN=Users,DC=target,DC=example", "TargetDB01", "", errors)
        Assert.Equal("", errors)
        Assert.NotNull(mailbox)
    End Sub

    <Fact>
    Public Sub AnOffice365TargetRunGoesOnToTheSourceSearch()
        Dim ca = NewAgreement("Office365", False, True)
        Dim o = options.DeSerializeFromFile(Path.Combine(ca, "options.dat"))
        o.IsOffice365BasedTarget = True
        o.SerializeToFile(Path.Combine(ca, "options.dat"))
        Assert.Contains("Searching for source users", RunEngine(ca))
    End Sub

    <Fact>
    Public Sub AWrongTargetPasswordEndsTheRunWithTheDirectorysError()
        Dim log = RunEngine(NewAgreement("BadPassword", False, False, "wrong"))
        Assert.Contains("The user name or password is incorrect.", log)
        Assert.Empty(ObjectsUnder("OU=Migrated,DC=target,DC=example"))
    End Sub
End Class
