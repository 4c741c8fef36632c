<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMainUI
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Connection Agreements")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMainUI))
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonSplitContainer1 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.TVImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsNewAgreement = New System.Windows.Forms.ToolStripButton()
        Me.TSRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.AgreementsInventoryReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton4 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.NotificationiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ContactCleanupWizardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ADGuidLookupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripHelpButton = New System.Windows.Forms.ToolStripButton()
        Me.AView = New StagingMainUI.CtlAgreementView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsstatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolstriptime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.timerStatusBar = New System.Windows.Forms.Timer(Me.components)
        Me.mnyConnectAgreements = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RunAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunAgreementWMergeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunAgreementInWhatIfModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IncompleteGroupMembersReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupsStatusReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserAndContactReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StaleObjectReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompleteObjectsReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloneAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloneAgreementToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchemaPropertyEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenAgreementFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaintenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurgeAllLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsUsnTracking = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAgreementSchemaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnyRootNode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsRunAgreementReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.BGwCheckForUpdates = New System.ComponentModel.BackgroundWorker()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonSplitContainer1.Panel1.SuspendLayout()
        CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonSplitContainer1.Panel2.SuspendLayout()
        Me.KryptonSplitContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.mnyConnectAgreements.SuspendLayout()
        Me.mnyRootNode.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.KryptonSplitContainer1)
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(794, 596)
        Me.KryptonHeaderGroup1.StateNormal.Border.Color1 = System.Drawing.Color.Transparent
        Me.KryptonHeaderGroup1.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonHeaderGroup1.TabIndex = 0
        Me.KryptonHeaderGroup1.ValuesPrimary.Description = "Version 0.0.0.0"
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Connection Agreement Manager"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = My.Resources.Resources.chardevice
        Me.KryptonHeaderGroup1.ValuesSecondary.Heading = " "
        '
        'KryptonSplitContainer1
        '
        Me.KryptonSplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.KryptonSplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonSplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonSplitContainer1.Name = "KryptonSplitContainer1"
        Me.KryptonSplitContainer1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        '
        'KryptonSplitContainer1.Panel1
        '
        Me.KryptonSplitContainer1.Panel1.Controls.Add(Me.TreeView)
        Me.KryptonSplitContainer1.Panel1.Controls.Add(Me.ToolStrip1)
        '
        'KryptonSplitContainer1.Panel2
        '
        Me.KryptonSplitContainer1.Panel2.AutoScroll = True
        Me.KryptonSplitContainer1.Panel2.Controls.Add(Me.AView)
        Me.KryptonSplitContainer1.Size = New System.Drawing.Size(792, 559)
        Me.KryptonSplitContainer1.SplitterDistance = 352
        Me.KryptonSplitContainer1.TabIndex = 2
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.FullRowSelect = True
        Me.TreeView.HideSelection = False
        Me.TreeView.ImageIndex = 0
        Me.TreeView.ImageList = Me.TVImageList
        Me.TreeView.Indent = 25
        Me.TreeView.Location = New System.Drawing.Point(0, 46)
        Me.TreeView.Name = "TreeView"
        TreeNode1.ImageIndex = 0
        TreeNode1.Name = "Root"
        TreeNode1.Text = "Connection Agreements"
        Me.TreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.TreeView.SelectedImageIndex = 0
        Me.TreeView.ShowNodeToolTips = True
        Me.TreeView.ShowRootLines = False
        Me.TreeView.Size = New System.Drawing.Size(352, 513)
        Me.TreeView.TabIndex = 0
        '
        'TVImageList
        '
        Me.TVImageList.ImageStream = CType(resources.GetObject("TVImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TVImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TVImageList.Images.SetKeyName(0, "Untitled.png")
        Me.TVImageList.Images.SetKeyName(1, "User.png")
        Me.TVImageList.Images.SetKeyName(2, "User-Info.png")
        Me.TVImageList.Images.SetKeyName(3, "User-Ok.png")
        Me.TVImageList.Images.SetKeyName(4, "User-Warn.png")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNewAgreement, Me.TSRefresh, Me.ToolStripDropDownButton1, Me.ToolStripDropDownButton4, Me.ToolStripDropDownButton2, Me.ToolStripDropDownButton3, Me.ToolStripHelpButton})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(352, 46)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsNewAgreement
        '
        Me.tsNewAgreement.Image = My.Resources.Resources.chardevice1
        Me.tsNewAgreement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsNewAgreement.Name = "tsNewAgreement"
        Me.tsNewAgreement.Size = New System.Drawing.Size(51, 20)
        Me.tsNewAgreement.Text = "New"
        '
        'TSRefresh
        '
        Me.TSRefresh.Image = My.Resources.Resources.copy_16
        Me.TSRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSRefresh.Name = "TSRefresh"
        Me.TSRefresh.Size = New System.Drawing.Size(66, 20)
        Me.TSRefresh.Text = "Refresh"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AgreementsInventoryReportToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.text_tree
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(138, 20)
        Me.ToolStripDropDownButton1.Text = "Agreement Reports"
        '
        'AgreementsInventoryReportToolStripMenuItem
        '
        Me.AgreementsInventoryReportToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.AgreementsInventoryReportToolStripMenuItem.Name = "AgreementsInventoryReportToolStripMenuItem"
        Me.AgreementsInventoryReportToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AgreementsInventoryReportToolStripMenuItem.Text = "&Agreements Inventory Report"
        '
        'ToolStripDropDownButton4
        '
        Me.ToolStripDropDownButton4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NotificationiToolStripMenuItem})
        Me.ToolStripDropDownButton4.Image = My.Resources.Resources.form_blue
        Me.ToolStripDropDownButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton4.Name = "ToolStripDropDownButton4"
        Me.ToolStripDropDownButton4.Size = New System.Drawing.Size(78, 20)
        Me.ToolStripDropDownButton4.Text = "Settings"
        '
        'NotificationiToolStripMenuItem
        '
        Me.NotificationiToolStripMenuItem.Image = My.Resources.Resources.mail_forward
        Me.NotificationiToolStripMenuItem.Name = "NotificationiToolStripMenuItem"
        Me.NotificationiToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.NotificationiToolStripMenuItem.Text = "Notification Settings"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4})
        Me.ToolStripDropDownButton2.Image = My.Resources.Resources.User
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(133, 20)
        Me.ToolStripDropDownButton2.Text = "Status icon legend"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = My.Resources.Resources.User
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(304, 22)
        Me.ToolStripMenuItem1.Text = "Agreement is new or has not run yet"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.User_Info
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(304, 22)
        Me.ToolStripMenuItem2.Text = "Group agreement has incomplete members"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Image = My.Resources.Resources.User_Ok
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(304, 22)
        Me.ToolStripMenuItem3.Text = "Agreement has no failed objects"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Image = My.Resources.Resources.User_Warn
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(304, 22)
        Me.ToolStripMenuItem4.Text = "Agreement has failed objects"
        '
        'ToolStripDropDownButton3
        '
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContactCleanupWizardToolStripMenuItem, Me.ADGuidLookupToolStripMenuItem})
        Me.ToolStripDropDownButton3.Image = My.Resources.Resources.options
        Me.ToolStripDropDownButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton3.Name = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton3.Size = New System.Drawing.Size(65, 20)
        Me.ToolStripDropDownButton3.Text = "Tools"
        '
        'ContactCleanupWizardToolStripMenuItem
        '
        Me.ContactCleanupWizardToolStripMenuItem.Image = My.Resources.Resources.Toolbar_Customize
        Me.ContactCleanupWizardToolStripMenuItem.Name = "ContactCleanupWizardToolStripMenuItem"
        Me.ContactCleanupWizardToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ContactCleanupWizardToolStripMenuItem.Text = "Contact Cleanup Wizard"
        '
        'ADGuidLookupToolStripMenuItem
        '
        Me.ADGuidLookupToolStripMenuItem.Image = My.Resources.Resources.Toolbar_Customize
        Me.ADGuidLookupToolStripMenuItem.Name = "ADGuidLookupToolStripMenuItem"
        Me.ADGuidLookupToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ADGuidLookupToolStripMenuItem.Text = "ADGuid Lookup"
        Me.ADGuidLookupToolStripMenuItem.ToolTipText = "Command line tool to lookup ADSI GUID used to link objects in CS"
        '
        'ToolStripHelpButton
        '
        Me.ToolStripHelpButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripHelpButton.Image = My.Resources.Resources.help16
        Me.ToolStripHelpButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripHelpButton.Name = "ToolStripHelpButton"
        Me.ToolStripHelpButton.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripHelpButton.ToolTipText = "Help"
        '
        'AView
        '
        Me.AView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AView.Location = New System.Drawing.Point(0, 0)
        Me.AView.Name = "AView"
        Me.AView.Size = New System.Drawing.Size(435, 559)
        Me.AView.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(794, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.MenuStrip1.Visible = False
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CloseToolStripMenuItem.Text = "&Close"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsstatus, Me.toolstriptime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 574)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(794, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsstatus
        '
        Me.tsstatus.Name = "tsstatus"
        Me.tsstatus.Size = New System.Drawing.Size(779, 17)
        Me.tsstatus.Spring = True
        Me.tsstatus.Tag = "{0} Connection Agreements"
        Me.tsstatus.Text = "{0} Connection Agreements"
        Me.tsstatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolstriptime
        '
        Me.toolstriptime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolstriptime.Enabled = False
        Me.toolstriptime.Name = "toolstriptime"
        Me.toolstriptime.Size = New System.Drawing.Size(0, 17)
        Me.toolstriptime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'timerStatusBar
        '
        Me.timerStatusBar.Enabled = True
        Me.timerStatusBar.Interval = 1000
        '
        'mnyConnectAgreements
        '
        Me.mnyConnectAgreements.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.mnyConnectAgreements.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RunAgreementToolStripMenuItem, Me.RunAgreementWMergeToolStripMenuItem, Me.RunAgreementInWhatIfModeToolStripMenuItem, Me.ToolStripSeparator2, Me.ReportsToolStripMenuItem1, Me.CloneAgreementToolStripMenuItem, Me.ToolStripSeparator3, Me.EditAgreementToolStripMenuItem, Me.CloneAgreementToolStripMenuItem1, Me.RenameAgreementToolStripMenuItem, Me.SchemaPropertyEditorToolStripMenuItem, Me.ViewLogsToolStripMenuItem, Me.OpenAgreementFolderToolStripMenuItem, Me.MaintenanceToolStripMenuItem, Me.RemoveAgreementToolStripMenuItem, Me.ToolStripSeparator1, Me.TsUsnTracking, Me.ToolStripSeparator4, Me.CopyToolStripMenuItem, Me.PasteAgreementSchemaToolStripMenuItem})
        Me.mnyConnectAgreements.Name = "mnyConnectAgreements"
        Me.mnyConnectAgreements.Size = New System.Drawing.Size(246, 402)
        '
        'RunAgreementToolStripMenuItem
        '
        Me.RunAgreementToolStripMenuItem.Image = My.Resources.Resources.Arrow_forward
        Me.RunAgreementToolStripMenuItem.Name = "RunAgreementToolStripMenuItem"
        Me.RunAgreementToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RunAgreementToolStripMenuItem.Text = "&Run Agreement Now"
        Me.RunAgreementToolStripMenuItem.ToolTipText = "Runs the selected agreement now.."
        '
        'RunAgreementWMergeToolStripMenuItem
        '
        Me.RunAgreementWMergeToolStripMenuItem.Image = My.Resources.Resources.environsummary16
        Me.RunAgreementWMergeToolStripMenuItem.Name = "RunAgreementWMergeToolStripMenuItem"
        Me.RunAgreementWMergeToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RunAgreementWMergeToolStripMenuItem.Text = "R&un Agreement w/ Merge"
        Me.RunAgreementWMergeToolStripMenuItem.ToolTipText = "Run the selected agreement with the merge option enabled (Only do this if you unde" & _
    "rstand the impact)"
        '
        'RunAgreementInWhatIfModeToolStripMenuItem
        '
        Me.RunAgreementInWhatIfModeToolStripMenuItem.Image = My.Resources.Resources.DryRun
        Me.RunAgreementInWhatIfModeToolStripMenuItem.Name = "RunAgreementInWhatIfModeToolStripMenuItem"
        Me.RunAgreementInWhatIfModeToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RunAgreementInWhatIfModeToolStripMenuItem.Text = "Run Agreement in &What If Mode"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(242, 6)
        '
        'ReportsToolStripMenuItem1
        '
        Me.ReportsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GroupReportsToolStripMenuItem, Me.UserAndContactReportsToolStripMenuItem})
        Me.ReportsToolStripMenuItem1.Image = My.Resources.Resources.text_tree
        Me.ReportsToolStripMenuItem1.Name = "ReportsToolStripMenuItem1"
        Me.ReportsToolStripMenuItem1.Size = New System.Drawing.Size(245, 22)
        Me.ReportsToolStripMenuItem1.Text = "Reports"
        '
        'GroupReportsToolStripMenuItem
        '
        Me.GroupReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IncompleteGroupMembersReportToolStripMenuItem, Me.GroupsStatusReportToolStripMenuItem})
        Me.GroupReportsToolStripMenuItem.Enabled = False
        Me.GroupReportsToolStripMenuItem.Image = My.Resources.Resources.text_tree
        Me.GroupReportsToolStripMenuItem.Name = "GroupReportsToolStripMenuItem"
        Me.GroupReportsToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.GroupReportsToolStripMenuItem.Text = "Group reports"
        '
        'IncompleteGroupMembersReportToolStripMenuItem
        '
        Me.IncompleteGroupMembersReportToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.IncompleteGroupMembersReportToolStripMenuItem.Name = "IncompleteGroupMembersReportToolStripMenuItem"
        Me.IncompleteGroupMembersReportToolStripMenuItem.Size = New System.Drawing.Size(397, 22)
        Me.IncompleteGroupMembersReportToolStripMenuItem.Text = "Groups Status Report (Only groups w/ Incomplete members) "
        '
        'GroupsStatusReportToolStripMenuItem
        '
        Me.GroupsStatusReportToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.GroupsStatusReportToolStripMenuItem.Name = "GroupsStatusReportToolStripMenuItem"
        Me.GroupsStatusReportToolStripMenuItem.Size = New System.Drawing.Size(397, 22)
        Me.GroupsStatusReportToolStripMenuItem.Text = "Groups Status Report (All groups)"
        '
        'UserAndContactReportsToolStripMenuItem
        '
        Me.UserAndContactReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaleObjectReportToolStripMenuItem, Me.CompleteObjectsReportToolStripMenuItem})
        Me.UserAndContactReportsToolStripMenuItem.Enabled = False
        Me.UserAndContactReportsToolStripMenuItem.Image = My.Resources.Resources.text_tree
        Me.UserAndContactReportsToolStripMenuItem.Name = "UserAndContactReportsToolStripMenuItem"
        Me.UserAndContactReportsToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.UserAndContactReportsToolStripMenuItem.Text = "General reports"
        '
        'StaleObjectReportToolStripMenuItem
        '
        Me.StaleObjectReportToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.StaleObjectReportToolStripMenuItem.Name = "StaleObjectReportToolStripMenuItem"
        Me.StaleObjectReportToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.StaleObjectReportToolStripMenuItem.Text = "Stale Object Report"
        Me.StaleObjectReportToolStripMenuItem.ToolTipText = "Reports on objects that are stale (objects that were synched but are no longer in " & _
    "scope -- i.e. Deleted from the source)"
        '
        'CompleteObjectsReportToolStripMenuItem
        '
        Me.CompleteObjectsReportToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.CompleteObjectsReportToolStripMenuItem.Name = "CompleteObjectsReportToolStripMenuItem"
        Me.CompleteObjectsReportToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.CompleteObjectsReportToolStripMenuItem.Text = "Completed Objects Report"
        Me.CompleteObjectsReportToolStripMenuItem.ToolTipText = "Shows completed objects"
        '
        'CloneAgreementToolStripMenuItem
        '
        Me.CloneAgreementToolStripMenuItem.Name = "CloneAgreementToolStripMenuItem"
        Me.CloneAgreementToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.CloneAgreementToolStripMenuItem.Text = "&Clone Agreement"
        Me.CloneAgreementToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(242, 6)
        '
        'EditAgreementToolStripMenuItem
        '
        Me.EditAgreementToolStripMenuItem.Image = My.Resources.Resources.chardevice
        Me.EditAgreementToolStripMenuItem.Name = "EditAgreementToolStripMenuItem"
        Me.EditAgreementToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.EditAgreementToolStripMenuItem.Text = "&Edit Agreement"
        Me.EditAgreementToolStripMenuItem.ToolTipText = "Edit this agreement with the wizard"
        '
        'CloneAgreementToolStripMenuItem1
        '
        Me.CloneAgreementToolStripMenuItem1.Image = My.Resources.Resources.copy_16
        Me.CloneAgreementToolStripMenuItem1.Name = "CloneAgreementToolStripMenuItem1"
        Me.CloneAgreementToolStripMenuItem1.Size = New System.Drawing.Size(245, 22)
        Me.CloneAgreementToolStripMenuItem1.Text = "&Clone Agreement"
        Me.CloneAgreementToolStripMenuItem1.ToolTipText = "Allows you to clone this agreement to quickly create another"
        '
        'RenameAgreementToolStripMenuItem
        '
        Me.RenameAgreementToolStripMenuItem.Image = My.Resources.Resources.mail_new
        Me.RenameAgreementToolStripMenuItem.Name = "RenameAgreementToolStripMenuItem"
        Me.RenameAgreementToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RenameAgreementToolStripMenuItem.Text = "&Rename Agreement"
        Me.RenameAgreementToolStripMenuItem.ToolTipText = "Allows you to rename this agreement"
        '
        'SchemaPropertyEditorToolStripMenuItem
        '
        Me.SchemaPropertyEditorToolStripMenuItem.Image = My.Resources.Resources.activedirectory
        Me.SchemaPropertyEditorToolStripMenuItem.Name = "SchemaPropertyEditorToolStripMenuItem"
        Me.SchemaPropertyEditorToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.SchemaPropertyEditorToolStripMenuItem.Text = "&Schema Property Editor"
        Me.SchemaPropertyEditorToolStripMenuItem.ToolTipText = "Allows you to control which schema attributes are replicated as part of this conn" & _
    "ection agreement"
        '
        'ViewLogsToolStripMenuItem
        '
        Me.ViewLogsToolStripMenuItem.Image = My.Resources.Resources.options
        Me.ViewLogsToolStripMenuItem.Name = "ViewLogsToolStripMenuItem"
        Me.ViewLogsToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.ViewLogsToolStripMenuItem.Text = "&View Logs"
        Me.ViewLogsToolStripMenuItem.ToolTipText = "Opens the agreement logs folder"
        '
        'OpenAgreementFolderToolStripMenuItem
        '
        Me.OpenAgreementFolderToolStripMenuItem.Image = My.Resources.Resources.Selections
        Me.OpenAgreementFolderToolStripMenuItem.Name = "OpenAgreementFolderToolStripMenuItem"
        Me.OpenAgreementFolderToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.OpenAgreementFolderToolStripMenuItem.Text = "&Open Agreement Folder"
        Me.OpenAgreementFolderToolStripMenuItem.ToolTipText = "Opens the root folder where the agreement is located on disk"
        '
        'MaintenanceToolStripMenuItem
        '
        Me.MaintenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PurgeAllLogsToolStripMenuItem})
        Me.MaintenanceToolStripMenuItem.Image = My.Resources.Resources.Toolbar_Customize
        Me.MaintenanceToolStripMenuItem.Name = "MaintenanceToolStripMenuItem"
        Me.MaintenanceToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.MaintenanceToolStripMenuItem.Text = "Maintenance"
        '
        'PurgeAllLogsToolStripMenuItem
        '
        Me.PurgeAllLogsToolStripMenuItem.Image = My.Resources.Resources.Aqua_Glass_Folders_Icon_07
        Me.PurgeAllLogsToolStripMenuItem.Name = "PurgeAllLogsToolStripMenuItem"
        Me.PurgeAllLogsToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.PurgeAllLogsToolStripMenuItem.Text = "Purge all logs"
        Me.PurgeAllLogsToolStripMenuItem.ToolTipText = "Will delete all files in the logs directory for this connection agreement"
        '
        'RemoveAgreementToolStripMenuItem
        '
        Me.RemoveAgreementToolStripMenuItem.Image = My.Resources.Resources.remove_16
        Me.RemoveAgreementToolStripMenuItem.Name = "RemoveAgreementToolStripMenuItem"
        Me.RemoveAgreementToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.RemoveAgreementToolStripMenuItem.Text = "&Remove Agreement"
        Me.RemoveAgreementToolStripMenuItem.ToolTipText = "Deletes the select agreement"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(242, 6)
        '
        'TsUsnTracking
        '
        Me.TsUsnTracking.Image = My.Resources.Resources.mom32
        Me.TsUsnTracking.Name = "TsUsnTracking"
        Me.TsUsnTracking.Size = New System.Drawing.Size(245, 22)
        Me.TsUsnTracking.Text = "Enable USN tracking"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(242, 6)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.windows
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.CopyToolStripMenuItem.Text = "Co&py Agreement Schema "
        Me.CopyToolStripMenuItem.ToolTipText = "Copies this agreements schema so that it can replace the schema of another agreem" & _
    "ent of the same type"
        '
        'PasteAgreementSchemaToolStripMenuItem
        '
        Me.PasteAgreementSchemaToolStripMenuItem.Enabled = False
        Me.PasteAgreementSchemaToolStripMenuItem.Image = My.Resources.Resources.window
        Me.PasteAgreementSchemaToolStripMenuItem.Name = "PasteAgreementSchemaToolStripMenuItem"
        Me.PasteAgreementSchemaToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.PasteAgreementSchemaToolStripMenuItem.Text = "Pas&te Agreement Schema"
        Me.PasteAgreementSchemaToolStripMenuItem.ToolTipText = "Replaces the schema of this agreement with the schema of the copied agreements"
        '
        'mnyRootNode
        '
        Me.mnyRootNode.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.mnyRootNode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReportsToolStripMenuItem})
        Me.mnyRootNode.Name = "mnyRootNode"
        Me.mnyRootNode.Size = New System.Drawing.Size(115, 26)
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsRunAgreementReport})
        Me.ReportsToolStripMenuItem.Image = My.Resources.Resources.text_tree
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ReportsToolStripMenuItem.Text = "&Reports"
        '
        'TsRunAgreementReport
        '
        Me.TsRunAgreementReport.Image = My.Resources.Resources.all_reports_16
        Me.TsRunAgreementReport.Name = "TsRunAgreementReport"
        Me.TsRunAgreementReport.Size = New System.Drawing.Size(229, 22)
        Me.TsRunAgreementReport.Text = "&Agreements Inventory Report"
        '
        'BGwCheckForUpdates
        '
        Me.BGwCheckForUpdates.WorkerReportsProgress = True
        '
        'FrmMainUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 596)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmMainUI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ellerix Collaboration Suite"
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer1.Panel1.ResumeLayout(False)
        Me.KryptonSplitContainer1.Panel1.PerformLayout()
        CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.mnyConnectAgreements.ResumeLayout(False)
        Me.mnyRootNode.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents KryptonSplitContainer1 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsNewAgreement As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents TVImageList As System.Windows.Forms.ImageList
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsstatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents toolstriptime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents timerStatusBar As System.Windows.Forms.Timer
    Friend WithEvents mnyConnectAgreements As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SchemaPropertyEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenAgreementFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AView As StagingMainUI.CtlAgreementView
    Friend WithEvents EditAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloneAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloneAgreementToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunAgreementWMergeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnyRootNode As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsRunAgreementReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteAgreementSchemaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AgreementsInventoryReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaintenanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurgeAllLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReportsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserAndContactReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IncompleteGroupMembersReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupsStatusReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton2 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunAgreementInWhatIfModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton3 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ContactCleanupWizardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BGwCheckForUpdates As System.ComponentModel.BackgroundWorker
    Friend WithEvents StaleObjectReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompleteObjectsReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ADGuidLookupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton4 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents NotificationiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripHelpButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsUsnTracking As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator

End Class
