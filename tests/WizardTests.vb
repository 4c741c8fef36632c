Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Ellerix.Components
Imports Ellerix.Migration.Staging
Imports Xunit

''' <summary>
''' The agreement wizard (SynchConfig.exe, 020) driven through its own controls under Xvfb,
''' against the directory stand-in's seed: source forest at localhost (SOURCE\Administrator),
''' target forest with an Exchange 2016 server at 127.0.0.2 (TARGET\Administrator). Message boxes
''' are answered and recorded; the dialogs the wizard opens are worked as a person would.
''' </summary>
<Collection("Directory")>
Public Class WizardTests

    Private ReadOnly Messages As New List(Of String)

    ''' <summary>Opens the wizard as SynchConfig.exe would, with these command line arguments.</summary>
    Private Shared Function OpenWizard(ParamArray args() As String) As FrmWiz
        Dim app As Object = GetType(FrmWiz).Assembly.GetType("My.MyProject").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        app.GetType.GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, New ReadOnlyCollection(Of String)(args))
        Dim wiz As New FrmWiz
        wiz.Show()
        Application.DoEvents()
        Return wiz
    End Function

    ''' <summary>
    ''' Runs action while a timer answers what opens over the wizard: each message box is recorded
    ''' as "caption: text" and answered Yes (or OK); any other dialog is handed to dialog.
    ''' </summary>
    Private Sub Answering(ByVal action As Action, Optional ByVal dialog As Action(Of Form) = Nothing)
        Dim handled As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                           If Not f.Modal OrElse Not handled.Add(f) Then Continue For
                                           If f.GetType.Name = "MessageBoxForm" Then
                                               Messages.Add(f.Text & ": " & CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                               f.DialogResult = DialogResult.Yes
                                           ElseIf dialog IsNot Nothing Then
                                               dialog(f)
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    Private Sub ClickNext(ByVal wiz As FrmWiz, Optional ByVal expectedTab As Integer = -1)
        Answering(Sub() wiz.cmdNext.PerformClick())
        If expectedTab >= 0 Then Assert.Equal(expectedTab.ToString, CStr(wiz.UltraTab1.SelectedTab.Tag))
    End Sub

    ''' <summary>In the container picker, selects the container of that name under the root.</summary>
    Private Shared Function PickContainer(ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   Dim picker As FormBrowseAD = CType(f, FormBrowseAD)
                   picker.AdBrowser1.treeview2.Nodes(0).Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode).First(Function(n) n.Text = name).Selected = True
                   picker.CmdSelect.PerformClick()
               End Sub
    End Function

    ''' <summary>In the store picker, opens the first server and its storage group and selects its first store.</summary>
    Private Shared Sub PickStore(ByVal f As Form)
        Dim tree = CType(f, FormStorageBrowse).EllerixADStorageGroupBrowser1.TvSGMS
        Dim server = tree.Nodes(0).Nodes(0)
        server.Expanded = True
        server.Nodes(0).Expanded = True
        server.Nodes(0).Nodes(0).Selected = True
        CType(f, FormStorageBrowse).EllerixADStorageGroupBrowser1.CmdSelect.PerformClick()
    End Sub

    Private Shared Sub TypeSource(ByVal wiz As FrmWiz, ByVal password As String)
        wiz.txtSource_DC.Text = "localhost"
        wiz.TxtSource_Domain.Text = "SOURCE"
        wiz.TxtSource_UserName.Text = "Administrator"
        wiz.TxtSource_Password.Text = password
    End Sub

    Private Shared Sub TypeTarget(ByVal wiz As FrmWiz)
        wiz.txtTarget_DC.Text = "127.0.0.2"
        wiz.txtTarget_Domain.Text = "TARGET"
        wiz.txtTarget_UserName.Text = "Administrator"
        wiz.txtTarget_password.Text = "Target#Pass1"
    End Sub

    ''' <summary>On the query tab: picks the root, the search type and runs the query test.</summary>
    Private Sub TestQuery(ByVal wiz As FrmWiz, ByVal root As String, ByVal searchType As Integer, ByVal expectedCount As Integer)
        Answering(Sub() wiz.butBrowseforSourceRoot.PerformClick(), PickContainer(root))
        wiz.cboSourceSearchType.SelectedIndex = searchType
        wiz.cbosourceSearchScope.SelectedIndex = 2
        Answering(Sub() wiz.CmdTest.PerformClick())
        Assert.Contains("returned (" & expectedCount & ") total results", Messages.Last)
    End Sub

    ''' <summary>Clicks Finish; returns the agreement folder written, the new one for a new agreement.</summary>
    Private Function Finish(ByVal wiz As FrmWiz, Optional ByVal folder As String = Nothing) As String
        Dim before() As String = Directory.GetDirectories(Common.ConnectionAgreementDir)
        ClickNext(wiz)
        Assert.True(wiz.IsDisposed)
        If folder Is Nothing Then folder = Directory.GetDirectories(Common.ConnectionAgreementDir).Except(before).Single
        Assert.True(File.Exists(Path.Combine(folder, "options.dat")) AndAlso File.Exists(Path.Combine(folder, "props.dat")))
        Dim props As New PropsCollection
        props.DeSerializeFromFile(Path.Combine(folder, "props.dat"))
        Assert.NotEmpty(props)
        Return folder
    End Function

    <Fact>
    Public Sub NewUserAgreement_IsMadeThroughEveryTab()
        ' The credential store offers the source account.
        Dim store As clsCredentials = clsCredentials.Load
        Dim saved As Connection = store.AddCredential("SOURCE\Administrator", "Source#Pass1", "localhost")
        store.Save()
        Dim folder As String = Nothing
        Try
            Dim wiz As FrmWiz = OpenWizard()
            wiz.txtAgreementName.Text = "Staff mailboxes"
            ClickNext(wiz, 1)
            Answering(Sub() CType(wiz.Controls.Find("btnSelectSourceCreds", True)(0), Button).PerformClick(),
                      Sub(f)
                          Dim picker As frmCredentials = CType(f, frmCredentials)
                          picker.lvCredentials.Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem).First(Function(i) CType(i.Tag, Connection).DateCreated = saved.DateCreated).Selected = True
                          picker.btnSelect.PerformClick()
                      End Sub)
            Assert.Equal("SOURCE", wiz.TxtSource_Domain.Text)
            Assert.Equal("Administrator", wiz.TxtSource_UserName.Text)
            ClickNext(wiz, 2)
            TypeTarget(wiz)
            ClickNext(wiz, 3)
            ' Users having mailboxes under OU=Staff: four in the seed.
            TestQuery(wiz, "Staff", 2, 4)
            ClickNext(wiz, 4)
            Answering(Sub() wiz.ButBrowseForNewTargetContiner.PerformClick(), PickContainer("Migrated"))
            ClickNext(wiz, 5)
            wiz.ChkOverrideDefaultMailstore.Checked = True
            Answering(Sub() wiz.cmdBrowseForMailstore.PerformClick(), AddressOf PickStore)
            Assert.Equal("TargetDB01", wiz.txtMailboxStoreOverride.Text)
            ' Show Parameters lists the script parameters; the one copied from the list is pasted
            ' into the pre-script's parameter box.
            wiz.UltraTabControl2.SelectedTab = wiz.UltraTabControl2.Tabs("Scripting")
            Answering(Sub() wiz.cmdShowPreParameters.PerformClick())
            Using list As FormScriptParameters = Application.OpenForms.OfType(Of FormScriptParameters).Single
                list.lstvScriptParameters.SelectedItems.Add(list.lstvScriptParameters.Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem).Single(Function(i) i.Text = "%SourceSamAccountName%"))
                list.CopyParameterToClipboardToolStripMenuItem.PerformClick()
            End Using
            CType(wiz.Controls.Find("txtPreScriptParameters", True)(0), TextBox).Paste()
            ClickNext(wiz, 6)
            ClickNext(wiz, 7)
            folder = Finish(wiz)

            Dim options As options = options.DeSerializeFromFile(Path.Combine(folder, "options.dat"))
            Assert.Equal("Staff mailboxes", options.AgreementDescription)
            Assert.False(options.IsGroupMode)
            Assert.Equal("OU=Staff,DC=source,DC=example", options.SourceFilter.SearchRootDN)
            Assert.Equal(iBase.FilterSearchType.MailboxEnabledUser, options.SourceFilter.SearchType)
            Assert.Equal("Source#Pass1", options.SourceCreds.Password)
            Assert.Equal("127.0.0.2", options.TargetCreds.ServerName)
            Assert.Equal("OU=Migrated,DC=target,DC=example", options.TargetLocation)
            Assert.Equal("TargetDB01", options.OverrideMailstoreAssignment)
            Assert.Equal("%SourceSamAccountName%", options.PreScript.ScriptParameters)
            Assert.EndsWith(Path.GetFileName(folder), options.AgreementFileSystemLocation)
            ' The shortcut runs the engine beside the wizard on the quoted agreement folder.
            Dim link As Byte() = File.ReadAllBytes(Path.Combine(folder, "RunAgreement.lnk"))
            Assert.Equal(&H4C, link(0))
            Assert.Contains("Ellerix.Staging.Engine.exe", Encoding.Default.GetString(link))
            Assert.Contains(Path.GetFileName(folder) & """", Encoding.Unicode.GetString(link) & Encoding.Unicode.GetString(link, 1, link.Length - 1))
        Finally
            store = clsCredentials.Load
            store.Remove(store.First(Function(c) c.DateCreated = saved.DateCreated))
            store.Save()
            If folder IsNot Nothing Then Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub NewGroupAgreement_IsMadeThroughEveryTab()
        Dim wiz As FrmWiz = OpenWizard()
        wiz.RdoGroups.Checked = True
        wiz.txtAgreementName.Text = "Sales groups"
        ClickNext(wiz, 1)
        TypeSource(wiz, "Source#Pass1")
        ClickNext(wiz, 2)
        TypeTarget(wiz)
        ClickNext(wiz, 3)
        ' Mail enabled groups under OU=Groups: two in the seed.
        TestQuery(wiz, "Groups", 1, 2)
        ClickNext(wiz, 4)
        Answering(Sub() wiz.ButBrowseForNewTargetContiner.PerformClick(), PickContainer("Migrated"))
        For tab As Integer = 5 To 7
            ClickNext(wiz, tab)
        Next
        wiz.ChkExecuteNow.Checked = True
        Dim folder As String = Finish(wiz)
        Try
            ' Executed now: the engine runs on the saved agreement and writes its log there.
            Dim log As String = Nothing
            Dim until As Date = Now.AddSeconds(60)
            While log Is Nothing AndAlso Now < until
                Threading.Thread.Sleep(500)
                If Directory.Exists(Path.Combine(folder, "logs")) Then log = Directory.GetFiles(Path.Combine(folder, "logs"), "*.Synch.log").FirstOrDefault
            End While
            Threading.Thread.Sleep(1000)
            Assert.NotNull(log)
            Dim options As options = options.DeSerializeFromFile(Path.Combine(folder, "options.dat"))
            Assert.True(options.IsGroupMode)
            Assert.Equal(iBase.FilterSearchType.MailEnabledGroup, options.SourceFilter.SearchType)
            Assert.Equal(iBase.ObjectType.MailEnabledGroup, options.TargetObjectType)
            Assert.Equal("OU=Groups,DC=source,DC=example", options.SourceFilter.SearchRootDN)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ModifyMode_ReopensTheAgreementAndSavesAChange()
        ' An agreement folder as the wizard writes it.
        Dim folder As String = Path.Combine(Path.GetTempPath, "CA-" & Guid.NewGuid.ToString)
        Directory.CreateDirectory(folder)
        Try
            Dim agreement As New options With {.AgreementDescription = "Before", .TargetLocation = "OU=Migrated,DC=target,DC=example",
                .SourceCreds = New NetCredential With {.ServerName = "localhost", .Domain = "SOURCE", .Username = "Administrator", .Password = "Source#Pass1"},
                .TargetCreds = New NetCredential With {.ServerName = "127.0.0.2", .Domain = "TARGET", .Username = "Administrator", .Password = "Target#Pass1"},
                .LinkAttribute = iBase.LinkAttrib.extensionAttribute2}
            agreement.SourceFilter.SearchRootDN = "OU=Staff,DC=source,DC=example"
            agreement.SerializeToFile(Path.Combine(folder, "options.dat"))
            Logic.GetSchemaAttributes(agreement.SourceCreds, "user").SerializeToFile(Path.Combine(folder, "props.dat"))

            Dim wiz As FrmWiz = OpenWizard(folder)
            Assert.Equal("Before", wiz.txtAgreementName.Text)
            Assert.Equal("localhost", wiz.txtSource_DC.Text)
            Assert.False(wiz.RdoGroups.Enabled)
            wiz.txtAgreementName.Text = "After"
            ClickNext(wiz, 1)
            ClickNext(wiz, 2)
            Assert.Equal("127.0.0.2", wiz.txtTarget_DC.Text)
            ClickNext(wiz, 3)
            Assert.Equal("OU=Staff,DC=source,DC=example", wiz.txtsourceRoot.Text)
            Answering(Sub() wiz.CmdTest.PerformClick())
            ClickNext(wiz, 4)
            Assert.Equal("extensionAttribute2", wiz.cboLinkAttribute.Text)
            For tab As Integer = 5 To 7
                ClickNext(wiz, tab)
            Next
            Finish(wiz, folder)

            Dim saved As options = options.DeSerializeFromFile(Path.Combine(folder, "options.dat"))
            Assert.Equal("After", saved.AgreementDescription)
            Assert.Equal(iBase.LinkAttrib.extensionAttribute2, saved.LinkAttribute)
            Assert.True(File.Exists(Path.Combine(folder, "RunAgreement.lnk")))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ModifyMode_SavesTheCustomLinkAttributeWhenPicked()
        Dim folder As String = Path.Combine(Path.GetTempPath, "CA-" & Guid.NewGuid.ToString)
        Directory.CreateDirectory(folder)
        Try
            Dim agreement As New options With {.AgreementDescription = "Custom link", .TargetLocation = "OU=Migrated,DC=target,DC=example",
                .SourceCreds = New NetCredential With {.ServerName = "localhost", .Domain = "SOURCE", .Username = "Administrator", .Password = "Source#Pass1"},
                .TargetCreds = New NetCredential With {.ServerName = "127.0.0.2", .Domain = "TARGET", .Username = "Administrator", .Password = "Target#Pass1"},
                .LinkAttribute = iBase.LinkAttrib.extensionAttribute2, .CustomLinkAttribute = "employeeID"}
            agreement.SourceFilter.SearchRootDN = "OU=Staff,DC=source,DC=example"
            agreement.SerializeToFile(Path.Combine(folder, "options.dat"))
            Logic.GetSchemaAttributes(agreement.SourceCreds, "user").SerializeToFile(Path.Combine(folder, "props.dat"))

            Dim wiz As FrmWiz = OpenWizard(folder)
            For tab As Integer = 1 To 3
                ClickNext(wiz, tab)
            Next
            Answering(Sub() wiz.CmdTest.PerformClick())
            ClickNext(wiz, 4)
            wiz.cboLinkAttribute.SelectedIndex = 15
            Assert.Equal("Custom", wiz.cboLinkAttribute.Text)
            For tab As Integer = 5 To 7
                ClickNext(wiz, tab)
            Next
            Finish(wiz, folder)

            Assert.Equal(iBase.LinkAttrib.Custom, options.DeSerializeFromFile(Path.Combine(folder, "options.dat")).LinkAttribute)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyNameAndFailedCredentials_AreRefused()
        Dim wiz As FrmWiz = OpenWizard()
        ClickNext(wiz, 0)
        Assert.StartsWith("Missing value: You must provide a description", Messages.Last)
        wiz.txtAgreementName.Text = "Refused"
        ClickNext(wiz, 1)
        TypeSource(wiz, "wrong password")
        ClickNext(wiz, 1)
        Assert.StartsWith("Source connection failed: ", Messages.Last)
        wiz.Close()
    End Sub

    <Fact>
    Public Sub SynchConfigExe_OpensTheWizard()
        Using wizard As Process = Process.Start(New ProcessStartInfo("mono", """" & New Uri(GetType(FrmWiz).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False})
            ' The program shows its window, titled as the wizard.
            Dim window As String = ""
            Dim until As Date = Now.AddSeconds(30)
            While window = "" AndAlso Now < until AndAlso Not wizard.HasExited
                Threading.Thread.Sleep(500)
                Using search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --pid " & wizard.Id & " --name ""Collaboration Services - Wizard""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    window = search.StandardOutput.ReadToEnd.Trim
                    search.WaitForExit()
                End Using
            End While
            If Not wizard.HasExited Then wizard.Kill()
            Assert.NotEqual("", window)
        End Using
    End Sub

End Class
