Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Ellerix.Migration.Staging
Imports StagingMainUI
Imports Xunit

<CollectionDefinition("MainWindow", DisableParallelization:=True)>
Public Class MainWindowCollection
End Class

''' <summary>
''' StagingMainUI's main window as the program opens it: the licence check of My.MyApplication's
''' start (the licence server stand-in refuses), then FrmMainUI over agreement folders made with
''' 019's classes in Common.ConnectionAgreementDir. Jobs run through the window's own handlers;
''' every dialog they open is answered (message boxes with Yes) and noted in Dialogs. The gated
''' jobs are tried unlicensed, then behind the gate.
''' </summary>
<Collection("MainWindow")>
Public Class MainWindowTests
    Implements IDisposable

    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private Shared ReadOnly App As Object = StartApplication()
    Private ReadOnly Folders As New List(Of String)
    Private ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Main As New FrmMainUI

    ''' <summary>The licence check of the program's start.</summary>
    Private Shared Function StartApplication() As Object
        Dim Application As Object = GetType(FrmMainUI).Assembly.GetType("StagingMainUI.My.MyProject").GetProperty("Application", Any).GetValue(Nothing)
        Application.GetType.GetMethod("MyApplication_Startup", Any).Invoke(Application, {Nothing, Nothing})
        ' The test host's own agreement folder starts empty, as a run stopped midway leaves its agreements there.
        For Each Folder In Directory.GetDirectories(Common.ConnectionAgreementDir, "CA-*")
            Directory.Delete(Folder, True)
        Next
        Return Application
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Licensed = False
        Try
            Main.Dispose()
        Finally
            For Each Folder In Folders.Where(Function(f) Directory.Exists(f))
                Directory.Delete(Folder, True)
            Next
        End Try
    End Sub

    Private Shared Property Licensed As Boolean
        Get
            Return CBool(App.GetType.GetField("IsLicensed").GetValue(App))
        End Get
        Set(value As Boolean)
            App.GetType.GetField("IsLicensed").SetValue(App, value)
        End Set
    End Property

    ''' <summary>
    ''' An agreement folder as the wizard leaves it: options.dat, props.dat (displayName) and
    ''' name.dat. Failed below 0 means it has not run.
    ''' </summary>
    Private Function MakeAgreement(Name As String, Type As iBase.FilterSearchType, Optional Failed As Integer = -1) As String
        Dim Folder As String = Path.Combine(Common.ConnectionAgreementDir, "CA-" & Guid.NewGuid.ToString)
        Directory.CreateDirectory(Folder)
        Folders.Add(Folder)
        Dim Options As New options With {.HasRun = Failed >= 0, .TotalFailed = Math.Max(Failed, 0), .AgreementDescription = Name & " description"}
        Options.SourceCreds = New NetCredential With {.ServerName = "source.example"}
        Options.TargetCreds = New NetCredential With {.ServerName = "target.example"}
        Options.SourceFilter.SearchType = Type
        Options.SerializeToFile(Path.Combine(Folder, "options.dat"))
        Dim Props As New PropsCollection From {New Synch_Property("displayName", ActiveDirectorySyntax.DirectoryString, False, True, True) With {.IsEnabled = True}}
        Props.SerializeToFile(Path.Combine(Folder, "props.dat"))
        File.WriteAllText(Path.Combine(Folder, "name.dat"), Name)
        Return Folder
    End Function

    Private Function Member(Of T)(Owner As Object, Name As String) As T
        Dim Prop As PropertyInfo = Owner.GetType.GetProperty(Name, Any)
        Return CType(If(Prop IsNot Nothing, Prop.GetValue(Owner), Owner.GetType.GetField(Name, Any).GetValue(Owner)), T)
    End Function

    ''' <summary>
    ''' Calls a handler of Owner (the main window by default) with the arguments it takes.
    ''' </summary>
    Private Sub Handler(Name As String, Optional Owner As Object = Nothing, Optional e As EventArgs = Nothing)
        Owner = If(Owner, Main)
        Dim Method As MethodInfo = Owner.GetType.GetMethod(Name, Any)
        Method.Invoke(Owner, If(Method.GetParameters.Length = 0, {}, {Owner, If(e, EventArgs.Empty)}))
    End Sub

    ''' <summary>
    ''' Runs Job; each modal dialog it opens is noted, and answered: a message box with Yes, any
    ''' other form by Answer, which closes it.
    ''' </summary>
    Private Sub Run(Job As Action, Optional Answer As Action(Of Form) = Nothing)
        Dim Seen As New HashSet(Of Form)
        Dim Failure As Exception = Nothing
        Using Watch As New Timer With {.Interval = 50}
            AddHandler Watch.Tick, Sub()
                                       For Each Dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso Seen.Add(f)).ToArray
                                           Dim Text As FieldInfo = Dialog.GetType.GetField("msgbox_text", Any)
                                           If Text IsNot Nothing Then
                                               Dialogs.Add(Dialog.Text & ": " & CStr(Text.GetValue(Dialog)))
                                               Dialog.DialogResult = DialogResult.Yes
                                           Else
                                               Dialogs.Add(Dialog.GetType.Name)
                                               Try
                                                   Answer(Dialog)
                                               Catch ex As Exception
                                                   Failure = If(Failure, ex)
                                                   Dialog.Close()
                                               End Try
                                           End If
                                       Next
                                   End Sub
            Watch.Start()
            Job()
        End Using
        If Failure IsNot Nothing Then Throw New Exception("In a dialog: " & Failure.Message, Failure)
    End Sub

    Private Sub Open()
        Main.Show()
        Application.DoEvents()
    End Sub

    Private ReadOnly Property Tree As TreeView
        Get
            Return Member(Of TreeView)(Main, "TreeView")
        End Get
    End Property

    Private Function Node(Text As String) As TreeNode
        Dim All As New List(Of TreeNode)
        Dim Walk As Action(Of TreeNodeCollection) = Sub(Nodes)
                                                        For Each N As TreeNode In Nodes
                                                            All.Add(N)
                                                            Walk(N.Nodes)
                                                        Next
                                                    End Sub
        Walk(Tree.Nodes)
        Return All.FirstOrDefault(Function(n) n.Text = Text)
    End Function

    Private Sub SelectAgreement(Text As String)
        Dim Agreement As TreeNode = Node(Text)
        Tree.SelectedNode = Agreement
        Handler("TreeView_NodeMouseClick", e:=New TreeNodeMouseClickEventArgs(Agreement, MouseButtons.Left, 1, 0, 0))
    End Sub

    Private Function Grid(Dialog As Form) As DataGridView
        Return Member(Of DataGridView)(Dialog, "KryptonDataGridView1")
    End Function

    Private Function Column(Dialog As Form, Name As String) As String()
        Return Grid(Dialog).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(Name).Value)).ToArray
    End Function

    <Fact>
    Public Sub OpensWithTheAgreementTreeByTypeAndStatus()
        MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        Directory.CreateDirectory(Path.Combine(MakeAgreement("Groups", iBase.FilterSearchType.MailEnabledGroup, 0), "Group Reports"))
        File.WriteAllText(Path.Combine(Folders.Last, "Group Reports", "CN=Sales.Incomplete"), "")
        MakeAgreement("Contacts", iBase.FilterSearchType.MailEnabledContact, 2)
        File.WriteAllText(Path.Combine(MakeAgreement("Broken", iBase.FilterSearchType.Custom), "options.dat"), "not an agreement")
        File.Delete(Path.Combine(MakeAgreement("No schema", iBase.FilterSearchType.Custom), "props.dat"))
        Open()

        Dim Header As String = Member(Of Object)(Main, "KryptonHeaderGroup1").ValuesPrimary.Description
        Assert.StartsWith(If(IntPtr.Size = 8, "(64 bit) Version: ", "(32 bit) Version: "), Header)
        Assert.EndsWith(" - Is Licensed: False", Header)
        Assert.Equal({"Mailbox Enabled Users", "Mail Enabled Groups", "Mail Enabled Contacts", "Has Errors"}, {"Users", "Groups", "Contacts", "Broken"}.Select(Function(t) Node(t).Parent.Text))
        Assert.Equal({1, 2, 4}, {"Users", "Groups", "Contacts"}.Select(Function(t) Node(t).ImageIndex))
        Assert.Null(Node("No schema"))

        Handler("timerStatusBar_Tick")
        Dim Agreements As Integer = Node("Agreements by Source Type").Nodes.Cast(Of TreeNode).Sum(Function(n) n.Nodes.Count)
        Assert.Equal(Agreements & " Connection Agreements", Member(Of ToolStripStatusLabel)(Main, "tsstatus").Text)

        SelectAgreement("Contacts")
        Dim View As Object = Member(Of Object)(Main, "AView")
        Assert.Equal("Contacts", Member(Of Object)(View, "KryptonHeaderGroup1").ValuesPrimary.Heading)
        Assert.Contains(Member(Of ListView)(View, "LvDetails").Items.Cast(Of ListViewItem), Function(i) i.Text = "Total failed" AndAlso i.SubItems(1).Text = "2")
    End Sub

    <Fact>
    Public Sub RefreshListsANewAgreementFolder()
        Open()
        MakeAgreement("Later", iBase.FilterSearchType.MailEnabledUser)
        Dim Refresh As ToolStripItem = Member(Of ToolStripItem)(Main, "TSRefresh")
        Handler("ToolStrip1_ItemClicked", e:=New ToolStripItemClickedEventArgs(Refresh))
        Assert.Equal("Mail Enabled Users", Node("Later").Parent.Text)
    End Sub

    <Fact>
    Public Sub InventoryReportFiltersAndExports()
        MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        MakeAgreement("Groups", iBase.FilterSearchType.MailEnabledGroup, 1)
        Open()
        Dim Export As String = Path.GetTempFileName
        Run(Sub() Handler("TsRunAgreementReport_Click"),
            Sub(Report)
                Assert.Contains("Users", Column(Report, "NameDataGridViewTextBoxColumn"))
                Handler("OnlyGroupAgreementsToolStripMenuItem_Click", Report)
                Assert.Equal({"MailEnabledGroup"}, Column(Report, "AgreementTypeDataGridViewTextBoxColumn").Distinct)
                Handler("ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem_Click", Report)
                Assert.Contains("Groups", Column(Report, "NameDataGridViewTextBoxColumn"))
                Report.GetType.GetMethod("ExportViewToFile", Any).Invoke(Report, {Export})
                Report.Close()
            End Sub)
        Dim Lines() As String = File.ReadAllLines(Export)
        File.Delete(Export)
        Assert.StartsWith("Agreement Name" & vbTab, Lines(0))
        Assert.Contains(Lines, Function(l) l.StartsWith("Groups" & vbTab & "MailEnabledGroup" & vbTab))
        Assert.DoesNotContain(Lines, Function(l) l.StartsWith("Users" & vbTab))
    End Sub

    <Fact>
    Public Sub GroupReportsShowGroupStatusAndFailedMembers()
        Dim Folder As String = MakeAgreement("Groups", iBase.FilterSearchType.MailEnabledGroup, 0)
        Dim Results As New DS_JobResults
        Dim Sales As Guid = Guid.NewGuid
        Results.Tables("TS_GroupResults").Rows.Add(Sales, Guid.NewGuid, "CN=Sales", "CN=Sales,OU=T", True, 2, 1, 1, "Sales", Now)
        Results.Tables("TS_GroupResults").Rows.Add(Guid.NewGuid, Guid.NewGuid, "CN=HR", "CN=HR,OU=T", False, 1, 1, 0, "HR", Now)
        For Each Status In {"Completed", "Failed"}
            Results.Tables("TS_GroupMemberStatus").Rows.Add(Sales, Status, "user", "", Status & " member")
        Next
        Directory.CreateDirectory(Path.Combine(Folder, "Group Reports"))
        Results.WriteXml(Path.Combine(Folder, "Group Reports", "GroupMemberResults.Data.xml"), XmlWriteMode.WriteSchema)
        Open()
        SelectAgreement("Groups")
        Dim Members() As String = Nothing
        Run(Sub() Handler("IncompleteGroupMembersReportToolStripMenuItem_Click"),
            Sub(Report)
                If TypeOf Report Is FrmGroupStatusReport Then
                    Assert.Equal({"Sales"}, Column(Report, "SourceDisplayNameDataGridViewTextBoxColumn"))
                    ' A right-click on the group's row (press, then release) brings up the row's menu.
                    Report.BeginInvoke(New MethodInvoker(Sub()
                                                             Dim Cell As Drawing.Rectangle = Grid(Report).GetCellDisplayRectangle(0, 0, False)
                                                             For Each Press In {"OnMouseDown", "OnMouseUp"}
                                                                 GetType(DataGridView).GetMethod(Press, Any).Invoke(Grid(Report), {New MouseEventArgs(MouseButtons.Right, 1, Cell.X + 2, Cell.Y + 2, 0)})
                                                             Next
                                                             Dim Menu As ContextMenuStrip = Member(Of ContextMenuStrip)(Report, "ContextMenuStrip1")
                                                             If Menu.Visible Then Menu.Items("ShowIncompleteMembersReportToolStripMenuItem").PerformClick()
                                                             Report.Close()
                                                         End Sub))
                Else
                    Members = Column(Report, "DisplayNameDataGridViewTextBoxColumn")
                    Report.Close()
                End If
            End Sub)
        Assert.Equal({"FrmGroupStatusReport", "FrmGroupMembersReport"}, Dialogs)
        Assert.Equal({"Failed member"}, Members)
    End Sub

    <Fact>
    Public Sub StaleReportPurgesTheSelectedObjectFromTheTarget()
        Dim DirectoryFile As String = Path.GetTempFileName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.xml"), DirectoryFile, True)
        Environment.SetEnvironmentVariable("ELLERIX_DIRECTORY", DirectoryFile)
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser, 0)
        Dim Options As options = options.DeSerializeFromFile(Path.Combine(Folder, "options.dat"))
        Options.TargetCreds = New NetCredential With {.ServerName = "127.0.0.2", .Domain = "TARGET", .Username = "Administrator", .Password = "Target#Pass1"}
        Options.SerializeToFile(Path.Combine(Folder, "options.dat"))
        Dim Objects As New DS_SynchObjectDataBase
        For Each Name In {"Gone", "Kept"}
            Dim SourceGuid As Guid = Guid.NewGuid
            Objects.Ts_SynchDatabase.Rows.Add(SourceGuid, Guid.NewGuid, Name, "CN=" & Name & ",OU=Staff", "CN=" & Name & ",OU=Migrated", Now, Name = "Gone", 1)
            Using Migrated As New DirectoryServices.DirectoryEntry("LDAP://127.0.0.2/OU=Migrated,DC=target,DC=example", "TARGET\Administrator", "Target#Pass1")
                Dim Contact As DirectoryServices.DirectoryEntry = Migrated.Children.Add("CN=" & Name, "contact")
                Contact.Properties("extensionAttribute3").Value = SourceGuid.ToString
                Contact.CommitChanges()
            End Using
        Next
        Objects.WriteXml(Path.Combine(Folder, "users.data"), XmlWriteMode.WriteSchema)
        Open()
        SelectAgreement("Users")
        Dim Shown As New List(Of String)
        Dim Purged() As String = Nothing
        For Each Report In {"StaleObjectReportToolStripMenuItem_Click", "CompleteObjectsReportToolStripMenuItem_Click"}
            Run(Sub() Handler(Report),
                Sub(Dialog)
                    If TypeOf Dialog Is FrmPurgeResults Then
                        Purged = Member(Of ListView)(Dialog, "LvResults").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ": " & i.SubItems(1).Text).ToArray
                        Dialog.Close()
                        Return
                    End If
                    Shown.AddRange(Column(Dialog, "DisplayNameDataGridViewTextBoxColumn"))
                    If Shown.Count > 1 Then Dialog.Close() : Return
                    Grid(Dialog).Rows(0).Selected = True
                    Dialog.BeginInvoke(New MethodInvoker(Sub()
                                                             Handler("PurgeTargetSelectedStaleObjects_Click", Dialog)
                                                             Dialog.Close()
                                                         End Sub))
                End Sub)
        Next
        Environment.SetEnvironmentVariable("ELLERIX_DIRECTORY", Nothing)
        Dim Target As String = File.ReadAllText(DirectoryFile)
        File.Delete(DirectoryFile)
        Assert.Equal({"Gone", "Kept"}, Shown)
        Assert.Equal({"Gone: Completed"}, Purged)
        Assert.DoesNotContain("CN=Gone,OU=Migrated", Target)
        Assert.Contains("CN=Kept,OU=Migrated", Target)
        Dim Left As New DS_SynchObjectDataBase
        Left.ReadXml(Path.Combine(Folder, "users.data"))
        Assert.Equal({"Kept"}, Left.Ts_SynchDatabase.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("DisplayName"))))
    End Sub

    <Fact>
    Public Sub SchemaEditorSavesPropsDat()
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        Open()
        SelectAgreement("Users")
        Run(Sub() Handler("SchemaPropertyEditorToolStripMenuItem_Click"),
            Sub(Editor)
                Member(Of DataGridView)(Editor, "GridProps").Rows(0).Cells("IsEnabledColumn").Value = False
                Member(Of Button)(Editor, "BtnOK").PerformClick()
            End Sub)
        Dim Props As New PropsCollection
        Props.DeSerializeFromFile(Path.Combine(Folder, "props.dat"))
        Assert.False(Props.Single.IsEnabled)
    End Sub

    <Fact>
    Public Sub UsnTrackingIsToggledInOptionsDat()
        Dim OptionsFile As String = Path.Combine(MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser), "options.dat")
        Open()
        For Each Expected In {True, False}
            SelectAgreement("Users")
            Handler("mnyConnectAgreements_Opening", e:=New System.ComponentModel.CancelEventArgs)
            Handler("TsUsnTracking_Click")
            Assert.Equal(Expected, options.DeSerializeFromFile(OptionsFile).UseUSNBasedObjectTracking)
        Next
    End Sub

    <Fact>
    Public Sub LogsFolderIsOpenedAndPurged()
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        ' The engine writes a run's log to the agreement's logs folder.
        Dim Logs As String = Directory.CreateDirectory(Path.Combine(Folder, "logs")).FullName
        File.WriteAllText(Path.Combine(Logs, "run.Synch.log"), "log")
        Open()
        SelectAgreement("Users")
        Run(Sub() Handler("ViewLogsToolStripMenuItem_Click"))
        Assert.Equal({"logs"}, Directory.GetDirectories(Folder).Select(Function(d) Path.GetFileName(d)))
        Run(Sub() Handler("PurgeAllLogsToolStripMenuItem_Click"))
        Assert.Empty(Directory.GetFiles(Logs))
        Assert.Contains(Dialogs, Function(d) d.StartsWith("Confirm delete: "))
        ' An agreement that has not run yet has no logs folder: its purge deletes nothing.
        MakeAgreement("Not run", iBase.FilterSearchType.MailboxEnabledUser)
        Handler("ToolStrip1_ItemClicked", e:=New ToolStripItemClickedEventArgs(Member(Of ToolStripItem)(Main, "TSRefresh")))
        SelectAgreement("Not run")
        Run(Sub() Handler("PurgeAllLogsToolStripMenuItem_Click"))
    End Sub

    <Fact>
    Public Sub NotificationSettingsAreSaved()
        Open()
        Try
            Run(Sub() Handler("NotificationiToolStripMenuItem_Click"),
                Sub(Settings)
                    Member(Of CheckBox)(Settings, "ChkSendNotifications").Checked = True
                    Member(Of TextBox)(Settings, "TxtEmailList").Text = "admin@example.com" & vbCrLf & " ops@example.com "
                    Member(Of Button)(Settings, "BtnOK").PerformClick()
                End Sub)
            Assert.True(CBool(Common.ObtainAppSetting("SendNotifications", Common.AppSettingType.LOGICALTYPE)))
            Assert.Equal({"admin@example.com", "ops@example.com"}, Common.ObtainAppSetting("NotificationEmailList", Common.AppSettingType.STRINGARRAYTYPE))
        Finally
            Common.PersistAppSetting("SendNotifications", False)
            Common.PersistAppSetting("NotificationEmailList", New String() {})
        End Try
    End Sub

    <Fact>
    Public Sub UpdateCheckOffersTheNewerVersionFromTheStandIn()
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim Settings = CType(GetType(FrmMainUI).Assembly.GetType("StagingMainUI.My.MySettings").GetProperty("Default", Any).GetValue(Nothing), Configuration.ApplicationSettingsBase)
        Settings("UpdateCheckURL") = "CurrentCSVersion.txt"
        Open()
        GetType(FrmMainUI).GetField("FileVersion", Any).SetValue(Main, "1.0.0.0")
        Dim Offer As String = Nothing
        Run(Sub()
                Dim Worker = Member(Of System.ComponentModel.BackgroundWorker)(Main, "BGwCheckForUpdates")
                If Not Worker.IsBusy Then Worker.RunWorkerAsync()
                Dim Until As Date = Now.AddSeconds(20)
                While Offer Is Nothing AndAlso Now < Until
                    Application.DoEvents()
                End While
            End Sub,
            Sub(Dialog)
                Offer = Member(Of Label)(Dialog, "LblVersions").Text
                Dialog.DialogResult = DialogResult.No
            End Sub)
        Assert.StartsWith("Version 1.0.1.0 is available.", Offer)
    End Sub

    <Fact>
    Public Sub RunsBehindTheGateStartTheEngineWithTheAgreementFolder()
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        Open()
        Licensed = True
        Dim Workers As List(Of Process) = Member(Of List(Of Process))(Main, "Workers")
        Dim Started As New List(Of String)
        For Each Item In {"RunAgreementToolStripMenuItem_Click", "RunAgreementWMergeToolStripMenuItem_Click", "RunAgreementInWhatIfModeToolStripMenuItem_Click"}
            ' A worker's exit rebuilds the tree, so the agreement is selected again for each run.
            SelectAgreement("Users")
            Run(Sub() Handler(Item))
            Started.AddRange(Workers.ToArray.Select(Function(p) Path.GetFileName(p.StartInfo.FileName.Replace("\", "/")) & " " & p.StartInfo.Arguments))
            EndWorkers()
        Next
        Assert.Equal(Enumerable.Repeat("Ellerix.Staging.Engine.exe """ & Folder & """", 3), Started)
        Assert.Empty(Workers)
        Dim Saved As options = options.DeSerializeFromFile(Path.Combine(Folder, "options.dat"))
        Assert.True(Saved.TreatMatchingObjectsAsMatch AndAlso Not Saved.FailObjectifTargetExists AndAlso Saved.IsWhatIfMode)
    End Sub

    ''' <summary>
    ''' Ends what a launcher started (the wizards wait for their user), then lets the window handle
    ''' the exits: it refreshes the tree under its named mutex, then re-enables itself.
    ''' </summary>
    Private Sub EndWorkers()
        Dim Workers As List(Of Process) = Member(Of List(Of Process))(Main, "Workers")
        For Each Worker In Workers.ToArray
            Try
                Worker.Kill()
            Catch ex As InvalidOperationException
            End Try
        Next
        Dim Until As Date = Now.AddSeconds(30)
        Using Refreshed As New Threading.Mutex(False, "Ellerix.CA.WorkerComplete")
            While (Workers.Count > 0 OrElse Not Refreshed.WaitOne(0)) AndAlso Now < Until
                Application.DoEvents()
            End While
            Refreshed.ReleaseMutex()
        End Using
        Until = Now.AddSeconds(1)
        While Now < Until
            Application.DoEvents()
        End While
    End Sub

    <Fact>
    Public Sub GatedActionsAnswerWithTheLicenceMessage()
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        Open()
        SelectAgreement("Users")
        Dim Gated() As String = {"RemoveAgreementToolStripMenuItem_Click", "RunAgreementToolStripMenuItem_Click", "RunAgreementWMergeToolStripMenuItem_Click", "RunAgreementInWhatIfModeToolStripMenuItem_Click", "EditAgreementToolStripMenuItem_Click", "RenameAgreementToolStripMenuItem_Click", "CloneAgreementToolStripMenuItem1_Click", "CopyToolStripMenuItem_Click", "PasteAgreementSchemaToolStripMenuItem_Click", "ContactCleanupWizardToolStripMenuItem_Click", "ADGuidLookupToolStripMenuItem_Click"}
        Run(Sub()
                Handler("ToolStrip1_ItemClicked", e:=New ToolStripItemClickedEventArgs(Member(Of ToolStripItem)(Main, "tsNewAgreement")))
                For Each Name In Gated
                    Handler(Name)
                Next
            End Sub)
        Assert.Equal(Gated.Length + 1, Dialogs.Count)
        Assert.All(Dialogs, Sub(d) Assert.StartsWith("No license: You must have at least 1 ", d))
        Assert.True(File.Exists(Path.Combine(Folder, "options.dat")))
        Assert.Empty(Member(Of List(Of Process))(Main, "Workers"))
        Assert.Equal(1, Node("Mailbox Enabled Users").Nodes.Cast(Of TreeNode).Count(Function(n) n.Text.EndsWith("Users")))
    End Sub

    <Fact>
    Public Sub CloneBehindTheGateMakesAFreshAgreementWithItsShortcut()
        Dim Folder As String = MakeAgreement("Contacts", iBase.FilterSearchType.MailEnabledContact, 3)
        Open()
        SelectAgreement("Contacts")
        Licensed = True
        Handler("CloneAgreementToolStripMenuItem1_Click")
        Dim Clone As String = CType(Tree.SelectedNode.Tag, FrmMainUI.ConnectionAgreement).FullPath
        Folders.Add(Clone)
        Assert.Equal("Clone of - Contacts", Tree.SelectedNode.Text)
        Assert.NotEqual(Folder, Clone)
        Assert.False(options.DeSerializeFromFile(Path.Combine(Clone, "options.dat")).HasRun)
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "props.dat")), File.ReadAllBytes(Path.Combine(Clone, "props.dat")))
        Assert.Equal(&H4C, File.ReadAllBytes(Path.Combine(Clone, "RunAgreement.lnk"))(0))
    End Sub

    <Fact>
    Public Sub RenameBehindTheGateWritesNameDat()
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        Open()
        SelectAgreement("Users")
        Licensed = True
        Handler("RenameAgreementToolStripMenuItem_Click")
        Assert.True(Tree.LabelEdit)
        Handler("TreeView_AfterLabelEdit", e:=New NodeLabelEditEventArgs(Tree.SelectedNode, "Finance users"))
        Assert.Equal("Finance users", File.ReadAllText(Path.Combine(Folder, "name.dat")))
    End Sub

    <Fact>
    Public Sub RemoveBehindTheGateDeletesTheFolder()
        Dim Folder As String = MakeAgreement("Users", iBase.FilterSearchType.MailboxEnabledUser)
        Open()
        SelectAgreement("Users")
        Licensed = True
        Run(Sub() Handler("RemoveAgreementToolStripMenuItem_Click"))
        Assert.False(Directory.Exists(Folder))
        Assert.Null(Node("Users"))
    End Sub

    <Fact>
    Public Sub CopyPasteSchemaBehindTheGateReplacesPropsDatKeepingABackup()
        Dim Source As String = Path.Combine(MakeAgreement("Source", iBase.FilterSearchType.MailboxEnabledUser), "props.dat")
        Dim Target As String = Path.Combine(MakeAgreement("Target", iBase.FilterSearchType.MailEnabledUser), "props.dat")
        File.WriteAllText(Target, "old schema")
        Open()
        Licensed = True
        SelectAgreement("Source")
        Handler("CopyToolStripMenuItem_Click")
        SelectAgreement("Target")
        ' A user schema is offered for a mail-enabled user agreement too.
        Handler("mnyConnectAgreements_Opening", e:=New System.ComponentModel.CancelEventArgs)
        Assert.True(Member(Of ToolStripMenuItem)(Main, "PasteAgreementSchemaToolStripMenuItem").Enabled)
        Run(Sub() Handler("PasteAgreementSchemaToolStripMenuItem_Click"))
        Assert.Equal({"Confirm paste"}, Dialogs.Select(Function(d) d.Split(":"c)(0)))
        Assert.Equal(File.ReadAllBytes(Source), File.ReadAllBytes(Target))
        Assert.Equal("old schema", File.ReadAllText(Target & ".bak"))
    End Sub
End Class
