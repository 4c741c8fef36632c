Imports System.IO
Imports Ellerix.CommonClasses.Exchange
Imports Xunit

' The 012 MAPI library's example, run against the MAPI33 stand-in (a message store kept in files
' under a temporary folder).
Public Class MapiTests
    ' Each test gets its own store and profile folder (xunit makes an instance per test).
    Private ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath, "mapi-tests-" & Guid.NewGuid.ToString("N"))

    Private Const AnnDN As String = "/o=Contoso/ou=Exchange Administrative Group/cn=Recipients/cn=ann"
    Private Const BobDN As String = "/o=Contoso/ou=Exchange Administrative Group/cn=Recipients/cn=bob"
    Private Const ServerDN As String = "/o=Contoso/ou=Exchange Administrative Group/cn=Configuration/cn=Servers/cn=MBX1"

    ' An Autodiscover answer for a mailbox on an Exchange server reached over RPC.
    Private Const AnnAutodiscover As String =
        "<Autodiscover xmlns=""http://schemas.microsoft.com/exchange/autodiscover/responseschema/2006"">" &
        "<Response xmlns=""http://schemas.microsoft.com/exchange/autodiscover/outlook/responseschema/2006a"">" &
        "<User><DisplayName>Ann</DisplayName><LegacyDN>" & AnnDN & "</LegacyDN>" &
        "<AutoDiscoverSMTPAddress>ann@contoso.test</AutoDiscoverSMTPAddress></User>" &
        "<Account><AccountType>email</AccountType><Action>settings</Action>" &
        "<Protocol><Type>EXCH</Type><Server>mbx1.contoso.test</Server><ServerDN>" & ServerDN & "</ServerDN></Protocol>" &
        "</Account></Response></Autodiscover>"

    Public Sub New()
        Environment.SetEnvironmentVariable("MAPI33_DATA", DataFolder)
    End Sub

    ''' <summary>A new profile with Ann's mailbox.</summary>
    Private Shared Function NewAnnsProfile() As Profile
        Dim profile As New Profile("Ann " & Guid.NewGuid.ToString("N"))
        Assert.True(profile.Create().Success)
        Assert.True(profile.AddExchangeMailboxFromADXml("ann@contoso.test", AnnAutodiscover, "autodiscover.contoso.test"))
        Return profile
    End Function

    ''' <summary>A new profile with Ann's mailbox, logged on, and its default store.</summary>
    Private Shared Function OpenAnnsStore(ByRef session As Session) As StoresClass.StoreClass
        session = NewAnnsProfile().GetSession()
        Dim stores As New StoresClass(session)
        Return stores(StoresClass.Stores.Default)
    End Function

    <Fact>
    Public Sub ProfileSessionStoreFolderMessagesAndCopy()
        Dim session As Session = Nothing
        Using store = OpenAnnsStore(session)
            Assert.Equal(AnnDN, store.MailboxDN)
            Assert.NotEmpty(store.DisplayName)
            Using projects = store.IPMSubtree.NewSubFolder("Projects", FolderClass.FolderTypes.Generic, "\", False),
                  archive = store.IPMSubtree.NewSubFolder("Archive", FolderClass.FolderTypes.Generic, "\", False)
                Dim file = Path.Combine(DataFolder, "figures.txt")
                IO.File.WriteAllText(file, "Q3: 42")
                Using msg = projects.NewMessage()
                    msg(StringTags.PR_SUBJECT_W, "|") = "Quarterly figures"
                    msg(Int32Tags.PR_IMPORTANCE, 0) = 2
                    msg.Recipients.Add(MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(BobDN))
                    msg.Attachments.Add(file)
                    Assert.True(msg.SaveChanges())
                End Using

                Dim saved = projects.MessageList()
                Assert.Equal("Quarterly figures", saved.Values.Single)
                Using back = store.MessageFromID(saved.Keys.Single)
                    Assert.Equal(2, back(Int32Tags.PR_IMPORTANCE, 0))
                    Assert.Equal("bob", back.Recipients.Cast(Of RecipientsClass.RecipientClass).Single()(StringTags.PR_DISPLAY_NAME_W).ToString)
                    Dim attachment = back.Attachments.Cast(Of AttachmentsClass.AttachmentClass).Single
                    Assert.Equal("figures.txt", attachment.FileName)
                    Assert.Equal("Q3: 42", New StreamReader(attachment.AttachmentData).ReadToEnd)
                    Dim copiedProps As MAPI33.MapiTypes.Value() = Nothing
                    Assert.NotNull(back.CopyMessageUsingCopyTo(archive, False, copiedProps))
                End Using
                Assert.Equal("Quarterly figures", archive.MessageList().Values.Single)
                Assert.Single(projects.MessageList())
                Assert.Equal({"Archive", "Projects"}, store.IPMSubtree.SubFolderList(False, Nothing).Select(Function(f) f.DisplayName).Where(Function(n) n <> "Inbox").OrderBy(Function(n) n))
            End Using
        End Using
        session.Dispose()
    End Sub
    <Fact>
    Public Sub MessagesListedCopiedSavedAsMsgAndFolderByCounter()
        Dim session As Session = Nothing
        Using store = OpenAnnsStore(session),
              projects = store.IPMSubtree.NewSubFolder("Projects", FolderClass.FolderTypes.Generic, "\", False),
              archive = store.IPMSubtree.NewSubFolder("Archive", FolderClass.FolderTypes.Generic, "\", False)
            For Each messageClass In {"IPM.Note", "IPM.Note", "IPM.Contact"}
                Using msg = projects.NewMessage()
                    msg(StringTags.PR_MESSAGE_CLASS_W, "|") = messageClass
                    msg(StringTags.PR_SUBJECT_W, "|") = messageClass & ": figures"
                    Assert.True(msg.SaveChanges())
                End Using
            Next
            Dim listed = projects.Messages.Cast(Of MessagesClass.MessageClass).ToList
            Assert.Equal(3, listed.Count)
            Assert.Equal(3, projects.Messages.Count)
            Assert.Equal(2, New MessagesClass(projects, "ipm.note").Count)

            ' A copy's entry ID, from either overload, opens the copy, which can be copied again.
            Dim copyID As MAPI33.ENTRYID = Nothing
            Assert.True(listed(0).CopyMessage(archive, False, True, copyID).Success)
            Using copy = store.MessageFromID(copyID)
                Assert.Equal({"\Archive", "IPM.Note: figures"}, {copy.FolderPath(), copy(StringTags.PR_SUBJECT_W, "|")})
                Assert.True(copy.CopyMessage(projects).Success)
            End Using
            Dim copiedProps As MAPI33.MapiTypes.Value() = Nothing
            Using copy = store.MessageFromID(listed(2).CopyMessage(archive, False, copiedProps, MAPI33.Tags.PR_MESSAGE_CLASS_W))
                Assert.Equal({"\Archive", "IPM.Contact"}, {copy.FolderPath(), copy(StringTags.PR_MESSAGE_CLASS_W, "|")})
                Assert.Equal("IPM.Contact", Utility.GetString(copiedProps.Single))
            End Using

            ' The .msg file is written in the folder asked for, only its name cleaned.
            Dim msgFile = listed(0).SaveAsMSG(Path.Combine(DataFolder, "IPM.Note: figures.msg"))
            Assert.Equal(Path.Combine(DataFolder, "IPM.Note. figures.msg"), msgFile.FullName)
            Assert.True(msgFile.Exists)
            Using copy = store.MessageFromID(listed(0).CopyMessageByMSG(archive, False, copiedProps))
                Assert.Equal("IPM.Note: figures", copy(StringTags.PR_SUBJECT_W, "|"))
            End Using
            Assert.Equal(3, archive.Messages.Count)

            ' Into a folder that already holds messages, the ID given is the new copy's, from either
            ' overload and through a temporary folder; a failed copy gives none and leaves no folder.
            Dim before = archive.MessageList().Keys.ToList
            Assert.True(listed(0).CopyMessage(archive, False, True, copyID).Success)
            Assert.DoesNotContain(copyID, before)
            Using copy = store.MessageFromID(copyID)
                Assert.Equal("IPM.Note: figures", copy(StringTags.PR_SUBJECT_W, "|"))
            End Using
            Using copy = store.MessageFromID(listed(1).CopyMessage(archive, False, copiedProps, MAPI33.Tags.PR_MESSAGE_CLASS_W))
                Assert.Equal({"IPM.Note", "IPM.Note"}, {Utility.GetString(copiedProps.Single), copy(StringTags.PR_MESSAGE_CLASS_W, "|")})
            End Using
            Using copy = store.MessageFromID(listed(1).CopyMessageUsingTempFolder(archive, False, copiedProps))
                Assert.Equal({"\Archive", "IPM.Note: figures"}, {copy.FolderPath(), copy(StringTags.PR_SUBJECT_W, "|")})
            End Using
            Assert.True(projects.DeleteMessage(listed(2).EntryID))
            Assert.Null(listed(2).CopyMessageUsingTempFolder(archive, False, copiedProps))
            Assert.Empty(archive.SubFolderList(False, Nothing))
            listed.ForEach(Sub(m) m.Dispose())

            ' A folder made after the messages and copies has a counter of 10 or more (a short-term ID).
            Using reports = store.IPMSubtree.NewSubFolder("Reports", FolderClass.FolderTypes.Generic, "\", False),
                  byCounter = store.FolderFromID(Utility.GetGlobalCounterFromFolderID(reports.EntryID))
                Assert.Equal("Reports", byCounter.DisplayName)
            End Using
            Assert.Equal(&H8004010FUI, Assert.Throws(Of MapiException)(Function() store.FolderFromID(&H7FFFFFL)).ErrorCode)
        End Using
        session.Dispose()
    End Sub
    <Fact>
    Public Sub MessageAddedToFolderIsSaved()
        Dim session As Session = Nothing
        Using store = OpenAnnsStore(session),
              projects = store.IPMSubtree.NewSubFolder("Projects", FolderClass.FolderTypes.Generic, "\", False)
            Using added = projects.Messages.Add()
                added(StringTags.PR_SUBJECT_W, "|") = "Added"
            End Using
            Assert.Equal("Added", projects.MessageList().Values.Single)
        End Using
        session.Dispose()
    End Sub
    <Fact>
    Public Sub RpcOverHttpSettingsReadBack()
        Dim profile = NewAnnsProfile()
        profile.ROHSettings = New MAPI33.Helpers.Profile.RpcOnHttp With {.UseRpcOnHttpMode = True, .UseSslOnly = True, .HttpFirstOnSlow = True,
            .ProxyServer = "mail.contoso.test", .ProxyServerPrincipalName = "msstd:mail.contoso.test", .ProxyAuthenticationFlags = 2}
        Dim back = profile.ROHSettings
        Assert.Equal({"mail.contoso.test", "msstd:mail.contoso.test"}, {back.ProxyServer, back.ProxyServerPrincipalName})
        Assert.Equal({True, True, True, False, False}, {back.UseRpcOnHttpMode, back.UseSslOnly, back.HttpFirstOnSlow, back.HttpFirstOnFast, back.MutuallyAuthenticate})
        Assert.Equal(2, back.ProxyAuthenticationFlags)
        Assert.True(profile.BeginProfileAdministration())
        Assert.NotNull(profile.EllerixConfigSection(True))
        profile.EndProfileAdministration()
    End Sub
    <Fact>
    Public Sub FolderAclEntryAndRule()
        Dim session As Session = Nothing
        Using store = OpenAnnsStore(session),
              teamFolder = store.IPMSubtree.NewSubFolder("Shared", FolderClass.FolderTypes.Generic, "\", False)
            Using acl As New ACLClass(teamFolder)
                acl.AddACE(MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(BobDN), ACLClass.ACEClass.AceRights.RightsNone, ACLClass.ACEClass.AceRoles.RoleReviewer)
                acl.SaveChanges()
            End Using
            Using acl As New ACLClass(teamFolder)
                Assert.Equal({BobDN}, acl.UserDNs)
                Dim bob = acl.ACEs.Cast(Of ACLClass.ACEClass).Single(Function(a) a.UserDN = BobDN)
                Assert.Equal(ACLClass.ACEClass.AceRoles.RoleReviewer, bob.Role)
            End Using

            Dim rules As New RulesTable(teamFolder)
            Dim rule = rules.NewRule()
            rule.PR_RULE_NAME = "Move reports"
            rule.PR_RULE_SEQUENCE = 10
            rule.PR_RULE_STATE = 1
            rule.PR_RULE_LEVEL = 0
            rule.PR_RULE_USER_FLAGS = 0
            rule.PR_RULE_PROVIDER = "RuleOrganizer"
            rule.PR_RULE_CONDITION = New MAPI33.MapiRestrictions.Content(MAPI33.MapiRestrictions.Content.TYPES.SUBSTRING, MAPI33.Tags.PR_SUBJECT_W, MAPI33.MapiTypes.Value.Create(MAPI33.Tags.PR_SUBJECT_W, "report"))
            rule.PR_RULE_ACTIONS = New MAPI33.MapiRuleActions.Actions(New MAPI33.MapiRuleActions.Action(1, teamFolder.EntryID.ab))
            teamFolder.Rules = rules
            Dim reread = New RulesTable(teamFolder).rows.Cast(Of RulesTable.RuleItemClass).Single
            Assert.Equal("Move reports", reread.PR_RULE_NAME)
            Assert.Equal(10, reread.PR_RULE_SEQUENCE)
            ' A rule deleted from the table is removed from the folder when the table is saved.
            Dim current As New RulesTable(teamFolder)
            current.rows(0).DeleteRule()
            teamFolder.Rules = current
            Assert.Equal(0, New RulesTable(teamFolder).rows.Count)
        End Using
        session.Dispose()
    End Sub
    <Fact>
    Public Sub FolderAclEntryChangedOrDeletedBeforeSave()
        Dim session As Session = Nothing
        Using store = OpenAnnsStore(session),
              teamFolder = store.IPMSubtree.NewSubFolder("Shared", FolderClass.FolderTypes.Generic, "\", False)
            Const CarlDN As String = "/o=Contoso/ou=Exchange Administrative Group/cn=Recipients/cn=carl"
            Using acl As New ACLClass(teamFolder)
                acl.AddACE(MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(BobDN), ACLClass.ACEClass.AceRights.RightsNone, ACLClass.ACEClass.AceRoles.RoleReviewer)
                acl.AddACE(MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(BobDN), ACLClass.ACEClass.AceRights.RightsNone, ACLClass.ACEClass.AceRoles.RoleEditor)
                acl.AddACE(MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(CarlDN), ACLClass.ACEClass.AceRights.RightsNone, ACLClass.ACEClass.AceRoles.RoleAuthor)
                acl.DeleteACE(CarlDN)
                acl.SaveChanges()
            End Using
            Using acl As New ACLClass(teamFolder)
                Assert.Equal({BobDN}, acl.UserDNs)
                Assert.Equal(ACLClass.ACEClass.AceRoles.RoleEditor, acl(BobDN).Role)
            End Using
        End Using
        session.Dispose()
    End Sub
    <Fact>
    Public Sub EntryIDsParseAndBuild()
        ' A mailbox store entry ID built by MapiNET is read back by 012's own parser and by MapiNET.
        Dim storeID As New MapiNET.EIDs.MailboxStoreEntryID(AnnDN, "MBX1")
        Dim parsed As MapiEntryID = storeID.Bytes
        Assert.Equal("MBX1", Assert.IsType(Of MailboxEntryID)(parsed).ServerShortName)
        Assert.Equal(AnnDN, Assert.IsType(Of MapiNET.EIDs.MailboxStoreEntryID)(MapiNET.EIDs.EntryID.FromBytes(parsed.Bytes)).MailboxX500)

        Dim bob = MapiNET.EIDs.AddressBookEntryID.Create(BobDN, MapiNET.Flags.AddrEntryDisplayType.MailUser)
        Assert.Equal(BobDN, Assert.IsType(Of MapiNET.EIDs.AddressBookEntryID)(CType(bob.ToString, MapiNET.EIDs.EntryID)).X500)

        Dim db = Guid.NewGuid.ToString("N")
        Dim folder = Assert.IsType(Of MapiNET.EIDs.ExchangeFolderEntryID)(CType("00000000" & db & "0100" & db & "0000000012340000", MapiNET.EIDs.EntryID))
        Assert.Equal(&H1234L, folder.FolderGlobalCounter)
        Dim message = folder.CreateMessageID(New Guid(db), &H5678L)
        Assert.Equal(&H5678L, message.MessageGlobalCounter)
        Assert.Equal(&H1234L, message.FolderEntryID.FolderGlobalCounter)
        ' A mailbox message's folder ID is a private folder's, a public folder message's a public one's.
        Assert.Equal({MapiNET.Flags.ExchangeFolderTypeFromEntryID.PrivateFolder, MapiNET.Flags.ExchangeFolderTypeFromEntryID.PrivateFolder, MapiNET.Flags.ExchangeFolderTypeFromEntryID.PublicFolder},
                     {message.FolderEntryID.FolderType, MapiNET.EIDs.ExchangeFolderEntryID.FromMessageID(message).FolderType, MapiNET.EIDs.ExchangeFolderEntryID.FromMessageID(folder.CreateMessageID(New Guid(db), 1L, True)).FolderType})
    End Sub
    <Fact>
    Public Sub RegistryProfileWithPstIsCopied()
        Dim name = "Reg " & Guid.NewGuid.ToString("N")
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegProfs.Profiles.ProfilesKeyPath & "\" & name).Close()
        Dim pst = Path.Combine(DataFolder, "archive.pst")
        Directory.CreateDirectory(DataFolder)
        ' A personal folders file header: magic, CRC, client magic, then version 23 (Unicode).
        IO.File.WriteAllBytes(pst, {&H21, &H42, &H44, &H4E, 0, 0, 0, 0, &H53, &H4D, 23, 0})
        Dim original As New RegProfs.Profile(name)
        original.CreateSection(RegProfs.Utility.ManifestGuid)
        Dim service = original.AddPST(pst)

        Dim copy = original.Copy(name & " copy")
        Try
            Dim copied = copy.Services.Cast(Of RegProfs.ProfileService).Single
            Assert.Equal("MSUPST MS", copied.PR_SERVICE_NAME)
            Assert.Equal(service.UID, copied.UID)
            Assert.Equal({service.UID}, copy.ManifestSection.PR_SERVICES)
            Assert.Equal(pst, CStr(copied.Providers.Cast(Of RegProfs.ProfileProvider).Single()(RegProfs.Utility.PR_PST_PATH_W)))
            Assert.True(RegProfs.Profile.Exists(name & " copy"))
            ' Copying again onto the existing profile without overwrite is refused.
            Assert.Throws(Of ArgumentException)(Function() original.Copy(name & " copy"))
        Finally
            copy.Delete()
            original.Delete()
        End Try
        Assert.False(RegProfs.Profile.Exists(name & " copy"))
    End Sub
    <Fact>
    Public Sub ExchangeGlobalSectionNamedByTheServiceOnOutlook14()
        Dim name = "Reg " & Guid.NewGuid.ToString("N")
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegProfs.Profiles.ProfilesKeyPath & "\" & name).Close()
        Dim profile As New RegProfs.Profile(name)
        Dim service = profile.Services.AddNew()
        service.PR_SERVICE_NAME = "MSEMS"
        Dim globalID = Guid.NewGuid
        profile.CreateSection(globalID)
        service(&H3D150102UI).Value = RegProfs.Utility.GuidToRegBytes(globalID)
        ' Outlook 2010 (version 14) as the installed Outlook.
        Dim outlookExe = GetType(AutoDiscoverUtils).GetField("_outlookExe", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim installed = outlookExe.GetValue(Nothing)
        Dim outlook14 = Activator.CreateInstance(GetType(AutoDiscoverUtils.OutlookExecutable), True)
        GetType(AutoDiscoverUtils.OutlookExecutable).GetField("Version").SetValue(outlook14, New Version(14, 0))
        outlookExe.SetValue(Nothing, outlook14)
        Try
            Assert.Equal(globalID, service.ExchangeGlobalSection?.UID)
        Finally
            outlookExe.SetValue(Nothing, installed)
            profile.Delete()
        End Try
    End Sub
    <Fact>
    Public Sub SyncDatabaseIsSetUp()
        Directory.CreateDirectory(DataFolder)
        Dim db As New Sync.Database(Path.Combine(DataFolder, "sync.db"))
        Dim items As New Sync.TableDef("SyncItems")
        Assert.True(items.Columns.AddPrimaryKey("SourceID", Sync.ColumnTypes.TEXT, Data.SqlClient.SortOrder.Ascending))
        Assert.True(items.Columns.Add("TargetID", Sync.ColumnTypes.TEXT, True))
        Assert.True(items.Columns.Add("Modified", Sync.ColumnTypes.INTEGER))
        Assert.True(items.Indexes.Add("Target", True, True, items.Columns("TargetID")))
        db.TableDefs.Add(items.Name, items)
        db.SetupDB()
        db.SetupDB()
        Dim secondWriter As Threading.Tasks.Task
        Using cn = db.GetCN(True), cmd = cn.CreateCommand
            cmd.CommandText = "select group_concat(name) from (select name from sqlite_master where name not like 'sqlite%' order by name)"
            Assert.Equal("IX_SyncItems_Target,SyncItems", cmd.ExecuteScalar)
            cmd.CommandText = "insert into SyncItems (SourceID, TargetID, Modified) values (@s, @t, 1)"
            cmd.Parameters.AddWithValue("s", "A1")
            cmd.Parameters.AddWithValue("t", "B1")
            cmd.ExecuteNonQuery()
            cmd.Parameters("s").Value = "A2"
            Assert.Throws(Of Data.SQLite.SQLiteException)(Sub() cmd.ExecuteNonQuery())
            ' A second writer waits until this connection is closed.
            secondWriter = Threading.Tasks.Task.Run(Sub() db.GetCN(True).Dispose())
            Assert.False(secondWriter.Wait(1000))
        End Using
        Assert.True(secondWriter.Wait(10000))
    End Sub
    <Fact>
    Public Sub TokenFromMapiRCStartedByTokenCache()
        ' Run as a program beside MapiRC.exe: TokenCache starts the helper and reads its port and ID.
        Dim cwd = Environment.CurrentDirectory
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Try
            Dim cache = TokenCache.CreateInstanceAndConnect()
            Dim token = cache("ann@contoso.test")
            Assert.Equal("ann@contoso.test", token.UPN)
            Assert.False(token.IsExpired)
            Dim renewed = cache.RefreshToken(token.RefreshToken)
            Assert.Equal({token.UPN, token.OID, token.TID}, {renewed.UPN, renewed.OID, renewed.TID})
            Assert.False(renewed.IsExpired)
        Finally
            Environment.CurrentDirectory = cwd
            ' The helper this test host started (its child) is ended.
            For Each p In Process.GetProcesses()
                Try
                    If File.ReadAllText("/proc/" & p.Id & "/stat").Split(" "c)(3) = Process.GetCurrentProcess.Id.ToString AndAlso File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("MapiRC") Then p.Kill()
                Catch ex As IOException
                End Try
            Next
        End Try
    End Sub
End Class
