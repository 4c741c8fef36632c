Partial Public Class frmAccountPicker
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Required by the Windows Form Designer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Accounts", -1)
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ObjectType")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccountPicker))
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ConditionValueAppearance1 As Infragistics.Win.ConditionValueAppearance = New Infragistics.Win.ConditionValueAppearance(New Infragistics.Win.ICondition() {New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "user", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "group", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "computer", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "contact", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "publicfolder", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "organizationalunit", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "container", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "mexchexchangeserver", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "mailboxuser", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "mailuser", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Equals, "msexchprivatemdb", False, GetType(String)), New Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.Like, "*", False, GetType(String))}, New Infragistics.Win.Appearance() {Appearance6, Appearance7, Appearance8, Appearance9, Appearance10, Appearance11, Appearance12, Appearance13, Appearance14, Appearance15, Appearance16, Appearance17})
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Location")
        Dim UltraGridColumn20 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LastModified")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FirstName")
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LastName")
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrimarySMTP", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Descending, False)
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("NT Logon Name")
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("UPN")
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Created")
        Dim UltraGridColumn14 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ExchangeServer")
        Dim UltraGridColumn15 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Department")
        Dim UltraGridColumn16 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MailAlias")
        Dim UltraGridColumn17 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("isdeleted")
        Dim UltraGridColumn18 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("hidden")
        Dim UltraGridColumn19 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("disabled")
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("legdn")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("office")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("proxyaddresses")
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraDataColumn20 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ObjectType")
        Dim UltraDataColumn21 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DisplayName")
        Dim UltraDataColumn22 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Location")
        Dim UltraDataColumn23 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("LastModified")
        Dim UltraDataColumn24 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("FirstName")
        Dim UltraDataColumn25 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("LastName")
        Dim UltraDataColumn26 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Name")
        Dim UltraDataColumn27 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("PrimarySMTP")
        Dim UltraDataColumn28 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("NT Logon Name")
        Dim UltraDataColumn29 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("UPN")
        Dim UltraDataColumn30 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Created")
        Dim UltraDataColumn31 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ExchangeServer")
        Dim UltraDataColumn32 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Department")
        Dim UltraDataColumn33 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("MailAlias")
        Dim UltraDataColumn34 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("isdeleted")
        Dim UltraDataColumn35 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("hidden")
        Dim UltraDataColumn36 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("disabled")
        Dim UltraDataColumn37 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("legdn")
        Dim UltraDataColumn38 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("office")
        Dim UltraDataColumn39 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("proxyaddresses")
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.False)
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.True)
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Go up a container", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Invert selection", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Clear all selections", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select all", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim EditorButton1 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton("cancel")
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim EditorButton2 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton("apply")
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnCancelSubcontainerLoad = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.progressSubcontainers = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.gridMain = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.dsMain = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.KryptonPanel2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.grpCurLocation = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.btnShowTree = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblCurLocation = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.txtTypes = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.btnShowTypes = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblTypes = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnGoUp = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.grpTasks = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btnNewOU = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnChangeServer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnLoadListFromClipboard = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.progressImport = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.chkGroupsAsContainers = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.chkGroupingPanel = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.chkSubcontainers = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.btnLoadFromFile = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnExport = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.grpHeader = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.btnRefresh = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblConnectedAs = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnConnectAs = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnInvertSelection = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton
        Me.btnSelectNone = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnSelectAll = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblConnectedTo = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.grpFilter = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.txtFilter = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.tipsMain = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.statMain = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.popTree = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.grpCaption = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btnCloseCaption = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.lblCaption = New System.Windows.Forms.Label
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.gridMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel2.SuspendLayout()
        CType(Me.grpCurLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCurLocation.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCurLocation.Panel.SuspendLayout()
        Me.grpCurLocation.SuspendLayout()
        CType(Me.txtTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTypes.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.txtTypes.Panel.SuspendLayout()
        Me.txtTypes.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        CType(Me.grpTasks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpTasks.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTasks.Panel.SuspendLayout()
        Me.grpTasks.SuspendLayout()
        CType(Me.grpHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpHeader.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHeader.Panel.SuspendLayout()
        Me.grpHeader.SuspendLayout()
        CType(Me.grpFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFilter.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFilter.Panel.SuspendLayout()
        Me.grpFilter.SuspendLayout()
        CType(Me.txtFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCaption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCaption.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCaption.Panel.SuspendLayout()
        Me.grpCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.btnCancelSubcontainerLoad)
        Me.UltraTabPageControl1.Controls.Add(Me.progressSubcontainers)
        Me.UltraTabPageControl1.Controls.Add(Me.gridMain)
        Me.UltraTabPageControl1.Controls.Add(Me.KryptonBorderEdge1)
        Me.UltraTabPageControl1.Controls.Add(Me.KryptonPanel2)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(558, 316)
        '
        'btnCancelSubcontainerLoad
        '
        Me.btnCancelSubcontainerLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelSubcontainerLoad.AutoSize = True
        Me.btnCancelSubcontainerLoad.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCancelSubcontainerLoad.Location = New System.Drawing.Point(541, 302)
        Me.btnCancelSubcontainerLoad.Name = "btnCancelSubcontainerLoad"
        Me.btnCancelSubcontainerLoad.Size = New System.Drawing.Size(14, 14)
        Me.btnCancelSubcontainerLoad.TabIndex = 19
        Me.btnCancelSubcontainerLoad.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.stop__Custom___Custom_
        Me.btnCancelSubcontainerLoad.Values.Text = ""
        Me.btnCancelSubcontainerLoad.Visible = False
        '
        'progressSubcontainers
        '
        Me.progressSubcontainers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance22.BackColor = System.Drawing.Color.DarkSeaGreen
        Appearance22.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal3DBar
        Appearance22.BorderColor = System.Drawing.Color.DarkGreen
        Me.progressSubcontainers.Appearance = Appearance22
        Me.progressSubcontainers.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Appearance1.BackColor = System.Drawing.Color.DarkGreen
        Appearance1.BackColor2 = System.Drawing.Color.DarkSeaGreen
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.RadialBox
        Me.progressSubcontainers.FillAppearance = Appearance1
        Me.progressSubcontainers.Location = New System.Drawing.Point(1, 300)
        Me.progressSubcontainers.Name = "progressSubcontainers"
        Me.progressSubcontainers.SegmentWidth = 8
        Me.progressSubcontainers.Size = New System.Drawing.Size(538, 16)
        Me.progressSubcontainers.TabIndex = 18
        Me.progressSubcontainers.Text = "[Formatted]"
        Me.progressSubcontainers.TextVisible = False
        Me.progressSubcontainers.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.progressSubcontainers.Value = 33
        Me.progressSubcontainers.Visible = False
        '
        'gridMain
        '
        Me.gridMain.DataMember = "Accounts"
        Me.gridMain.DataSource = Me.dsMain
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.gridMain.DisplayLayout.Appearance = Appearance2
        UltraGridBand1.AutoPreviewField = "Subject"
        UltraGridBand1.AutoPreviewIndentation = 20
        UltraGridBand1.AutoPreviewMaxLines = 1
        UltraGridColumn4.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        UltraGridColumn4.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Appearance4.Image = CType(resources.GetObject("Appearance4.Image"), Object)
        UltraGridColumn4.CellAppearance = Appearance4
        UltraGridColumn4.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        Appearance5.Image = CType(resources.GetObject("Appearance5.Image"), Object)
        UltraGridColumn4.Header.Appearance = Appearance5
        UltraGridColumn4.Header.Caption = ""
        UltraGridColumn4.Header.Fixed = True
        UltraGridColumn4.Header.VisiblePosition = 0
        UltraGridColumn4.LockedWidth = True
        UltraGridColumn4.MaxWidth = 20
        UltraGridColumn4.MinWidth = 20
        UltraGridColumn4.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn4.Tag = "objectclass"
        Appearance6.Image = CType(resources.GetObject("Appearance6.Image"), Object)
        Appearance7.Image = CType(resources.GetObject("Appearance7.Image"), Object)
        Appearance8.Image = CType(resources.GetObject("Appearance8.Image"), Object)
        Appearance9.Image = CType(resources.GetObject("Appearance9.Image"), Object)
        Appearance10.Image = CType(resources.GetObject("Appearance10.Image"), Object)
        Appearance11.Image = CType(resources.GetObject("Appearance11.Image"), Object)
        Appearance12.Image = CType(resources.GetObject("Appearance12.Image"), Object)
        Appearance13.Image = CType(resources.GetObject("Appearance13.Image"), Object)
        Appearance14.Image = CType(resources.GetObject("Appearance14.Image"), Object)
        Appearance15.Image = CType(resources.GetObject("Appearance15.Image"), Object)
        Appearance16.Image = CType(resources.GetObject("Appearance16.Image"), Object)
        Appearance17.Image = CType(resources.GetObject("Appearance17.Image"), Object)
        UltraGridColumn4.ValueBasedAppearance = ConditionValueAppearance1
        UltraGridColumn4.Width = 20
        UltraGridColumn5.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn5.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn5.Header.VisiblePosition = 5
        UltraGridColumn5.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn5.Tag = "displayName"
        UltraGridColumn5.Width = 163
        UltraGridColumn6.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn6.Header.VisiblePosition = 1
        UltraGridColumn6.Hidden = True
        UltraGridColumn6.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn6.Tag = "distinguishedName"
        UltraGridColumn6.Width = 58
        UltraGridColumn20.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn20.Format = "f"
        UltraGridColumn20.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.Raw
        UltraGridColumn20.Header.VisiblePosition = 13
        UltraGridColumn20.Hidden = True
        UltraGridColumn20.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn20.Tag = "whenChanged"
        UltraGridColumn20.Width = 102
        UltraGridColumn7.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn7.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn7.Header.VisiblePosition = 2
        UltraGridColumn7.Hidden = True
        UltraGridColumn7.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn7.Tag = "givenName"
        UltraGridColumn7.Width = 25
        UltraGridColumn8.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn8.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn8.Header.VisiblePosition = 3
        UltraGridColumn8.Hidden = True
        UltraGridColumn8.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn8.Tag = "sn"
        UltraGridColumn8.Width = 30
        UltraGridColumn9.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn9.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn9.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn9.Header.VisiblePosition = 4
        UltraGridColumn9.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn9.Tag = "name"
        UltraGridColumn9.Width = 156
        UltraGridColumn10.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn10.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn10.Header.VisiblePosition = 6
        UltraGridColumn10.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn10.Tag = "mail"
        UltraGridColumn10.Width = 81
        UltraGridColumn11.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn11.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn11.Header.VisiblePosition = 8
        UltraGridColumn11.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn11.Tag = "samAccountName"
        UltraGridColumn11.Width = 98
        UltraGridColumn12.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn12.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn12.Header.VisiblePosition = 9
        UltraGridColumn12.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn12.Tag = "userprincipalname"
        UltraGridColumn12.Width = 127
        UltraGridColumn13.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn13.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.Raw
        UltraGridColumn13.Header.VisiblePosition = 10
        UltraGridColumn13.Hidden = True
        UltraGridColumn13.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn13.Tag = "whenCreated"
        UltraGridColumn13.Width = 88
        UltraGridColumn14.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn14.Header.VisiblePosition = 11
        UltraGridColumn14.Hidden = True
        UltraGridColumn14.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn14.Tag = "msexchhomeservername"
        UltraGridColumn14.Width = 99
        UltraGridColumn15.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn15.Header.VisiblePosition = 12
        UltraGridColumn15.Hidden = True
        UltraGridColumn15.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn15.Tag = "department"
        UltraGridColumn15.Width = 130
        UltraGridColumn16.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn16.GroupByMode = Infragistics.Win.UltraWinGrid.GroupByMode.DataValue
        UltraGridColumn16.Header.VisiblePosition = 7
        UltraGridColumn16.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.String
        UltraGridColumn16.Tag = "mailnickname"
        UltraGridColumn16.Width = 137
        UltraGridColumn17.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn17.Header.Caption = "Deleted Object (5.5 Only)"
        UltraGridColumn17.Header.VisiblePosition = 14
        UltraGridColumn17.Hidden = True
        UltraGridColumn18.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn18.Header.Caption = "Hidden from Exchange Address Books"
        UltraGridColumn18.Header.VisiblePosition = 15
        UltraGridColumn18.Hidden = True
        UltraGridColumn19.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn19.Header.Caption = "Disabled User"
        UltraGridColumn19.Header.VisiblePosition = 16
        UltraGridColumn19.Hidden = True
        UltraGridColumn1.Header.Caption = "Legacy Exchange DN"
        UltraGridColumn1.Header.VisiblePosition = 17
        UltraGridColumn1.Hidden = True
        UltraGridColumn1.Tag = "legacyexchangedn"
        UltraGridColumn2.Header.Caption = "Office"
        UltraGridColumn2.Header.VisiblePosition = 18
        UltraGridColumn2.Hidden = True
        UltraGridColumn2.Tag = "office"
        UltraGridColumn3.Header.Caption = "E-Mail Addresses"
        UltraGridColumn3.Header.VisiblePosition = 19
        UltraGridColumn3.Hidden = True
        UltraGridColumn3.Tag = "proxyaddresses"
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn4, UltraGridColumn5, UltraGridColumn6, UltraGridColumn20, UltraGridColumn7, UltraGridColumn8, UltraGridColumn9, UltraGridColumn10, UltraGridColumn11, UltraGridColumn12, UltraGridColumn13, UltraGridColumn14, UltraGridColumn15, UltraGridColumn16, UltraGridColumn17, UltraGridColumn18, UltraGridColumn19, UltraGridColumn1, UltraGridColumn2, UltraGridColumn3})
        Me.gridMain.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.gridMain.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridMain.DisplayLayout.BorderStyleCaption = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance23.BackColor = System.Drawing.SystemColors.InactiveCaption
        Appearance23.BackColor2 = System.Drawing.SystemColors.Desktop
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance23.FontData.BoldAsString = "True"
        Appearance23.FontData.Name = "Microsoft Sans Serif"
        Appearance23.FontData.SizeInPoints = 12.0!
        Appearance23.ForeColor = System.Drawing.SystemColors.HighlightText
        Appearance23.TextHAlignAsString = "Left"
        Appearance23.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.gridMain.DisplayLayout.CaptionAppearance = Appearance23
        Me.gridMain.DisplayLayout.ColumnChooserEnabled = Infragistics.Win.DefaultableBoolean.[True]
        Appearance19.BackColor2 = System.Drawing.Color.White
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalLeft
        Me.gridMain.DisplayLayout.GroupByBox.Appearance = Appearance19
        Me.gridMain.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.gridMain.DisplayLayout.GroupByBox.Hidden = True
        Appearance18.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance18.ForeColor = System.Drawing.Color.White
        Me.gridMain.DisplayLayout.GroupByBox.PromptAppearance = Appearance18
        Me.gridMain.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridMain.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridMain.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridMain.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[True]
        Me.gridMain.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridMain.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridMain.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance26.BackColor = System.Drawing.Color.Transparent
        Me.gridMain.DisplayLayout.Override.CardAreaAppearance = Appearance26
        Me.gridMain.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridMain.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridMain.DisplayLayout.Override.CellPadding = 2
        Me.gridMain.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Appearance27.BackColor = System.Drawing.Color.Silver
        Appearance27.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalLeft
        Me.gridMain.DisplayLayout.Override.FilterRowAppearance = Appearance27
        Me.gridMain.DisplayLayout.Override.FilterRowPrompt = " "
        Appearance28.BackColor = System.Drawing.Color.Transparent
        Appearance28.BackColor2 = System.Drawing.Color.Transparent
        Appearance28.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalLeft
        Appearance28.ForeColor = System.Drawing.Color.DimGray
        Me.gridMain.DisplayLayout.Override.GroupByColumnHeaderAppearance = Appearance28
        Appearance29.BackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(252, Byte), Integer))
        Appearance29.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(252, Byte), Integer))
        Appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal3DBar
        Appearance29.BorderColor = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(236, Byte), Integer))
        Appearance29.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(236, Byte), Integer))
        Appearance29.BorderColor3DBase = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.gridMain.DisplayLayout.Override.GroupByRowAppearance = Appearance29
        Me.gridMain.DisplayLayout.Override.GroupByRowInitialExpansionState = Infragistics.Win.UltraWinGrid.GroupByRowInitialExpansionState.Expanded
        Appearance20.BackColor = System.Drawing.Color.White
        Appearance20.BorderAlpha = Infragistics.Win.Alpha.Transparent
        Appearance20.FontData.BoldAsString = "False"
        Appearance20.FontData.SizeInPoints = 9.0!
        Appearance20.FontData.UnderlineAsString = "True"
        Appearance20.ForeColor = System.Drawing.Color.SlateGray
        Appearance20.TextHAlignAsString = "Left"
        Appearance20.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.gridMain.DisplayLayout.Override.HeaderAppearance = Appearance20
        Me.gridMain.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance21.ThemedElementAlpha = Infragistics.Win.Alpha.OverrideAlphaFade
        Me.gridMain.DisplayLayout.Override.HotTrackHeaderAppearance = Appearance21
        Appearance24.BackColor = System.Drawing.Color.White
        Appearance24.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(252, Byte), Integer))
        Appearance24.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance24.BorderColor = System.Drawing.Color.FromArgb(CType(CType(184, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(251, Byte), Integer))
        Appearance24.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(184, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(251, Byte), Integer))
        Appearance24.BorderColor3DBase = System.Drawing.Color.FromArgb(CType(CType(184, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.gridMain.DisplayLayout.Override.HotTrackRowAppearance = Appearance24
        Appearance25.BorderColor = System.Drawing.Color.White
        Appearance25.TextVAlignAsString = "Middle"
        Me.gridMain.DisplayLayout.Override.RowAppearance = Appearance25
        Me.gridMain.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.HideFilteredOutRows
        Appearance30.BackColor = System.Drawing.SystemColors.Window
        Appearance30.BorderColor = System.Drawing.Color.Transparent
        Appearance30.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.gridMain.DisplayLayout.Override.RowPreviewAppearance = Appearance30
        Appearance31.BackColor = System.Drawing.Color.Transparent
        Appearance31.BorderColor = System.Drawing.Color.Transparent
        Appearance31.BorderColor2 = System.Drawing.Color.Transparent
        Appearance31.BorderColor3DBase = System.Drawing.Color.Transparent
        Appearance31.ForeColor = System.Drawing.Color.Transparent
        Me.gridMain.DisplayLayout.Override.RowSelectorAppearance = Appearance31
        Appearance32.BackColor = System.Drawing.Color.Transparent
        Me.gridMain.DisplayLayout.Override.RowSelectorHeaderAppearance = Appearance32
        Me.gridMain.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton
        Me.gridMain.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.AutoFixed
        Me.gridMain.DisplayLayout.Override.RowSpacingAfter = 0
        Me.gridMain.DisplayLayout.Override.RowSpacingBefore = 1
        Appearance33.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(252, Byte), Integer))
        Appearance33.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(252, Byte), Integer))
        Appearance33.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal3DBar
        Appearance33.BorderColor = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(236, Byte), Integer))
        Appearance33.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(236, Byte), Integer))
        Appearance33.BorderColor3DBase = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(236, Byte), Integer))
        Appearance33.ForeColor = System.Drawing.Color.Black
        Me.gridMain.DisplayLayout.Override.SelectedRowAppearance = Appearance33
        Me.gridMain.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Me.gridMain.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Me.gridMain.DisplayLayout.Override.TipStyleCell = Infragistics.Win.UltraWinGrid.TipStyle.Show
        Me.gridMain.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Solid
        Me.gridMain.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridMain.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.gridMain.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridMain.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMain.Location = New System.Drawing.Point(0, 40)
        Me.gridMain.Name = "gridMain"
        Me.gridMain.Size = New System.Drawing.Size(558, 276)
        Me.gridMain.TabIndex = 2
        '
        'dsMain
        '
        Me.dsMain.AllowAdd = False
        Me.dsMain.AllowDelete = False
        UltraDataColumn23.DataType = GetType(Date)
        UltraDataColumn30.DataType = GetType(Date)
        UltraDataColumn34.DataType = GetType(Boolean)
        UltraDataColumn34.DefaultValue = False
        UltraDataColumn35.DataType = GetType(Boolean)
        UltraDataColumn35.DefaultValue = False
        UltraDataColumn36.DataType = GetType(Boolean)
        UltraDataColumn36.DefaultValue = False
        Me.dsMain.Band.Columns.AddRange(New Object() {UltraDataColumn20, UltraDataColumn21, UltraDataColumn22, UltraDataColumn23, UltraDataColumn24, UltraDataColumn25, UltraDataColumn26, UltraDataColumn27, UltraDataColumn28, UltraDataColumn29, UltraDataColumn30, UltraDataColumn31, UltraDataColumn32, UltraDataColumn33, UltraDataColumn34, UltraDataColumn35, UltraDataColumn36, UltraDataColumn37, UltraDataColumn38, UltraDataColumn39})
        Me.dsMain.Band.Key = "Accounts"
        Me.dsMain.Rows.AddRange(New Object() {New Infragistics.Win.UltraWinDataSource.UltraDataRow(New Object() {"DisplayName", "Joe User", "Location", "cn=users"}), New Infragistics.Win.UltraWinDataSource.UltraDataRow(New Object() {"DisplayName", "Jimmy User", "Location", "cn=users"}), New Infragistics.Win.UltraWinDataSource.UltraDataRow(New Object() {"DisplayName", "Jack User", "Location", "cn=users"}), New Infragistics.Win.UltraWinDataSource.UltraDataRow(New Object() {"DisplayName", "Richard D", "Location", "cn=users2"}), New Infragistics.Win.UltraWinDataSource.UltraDataRow(New Object() {"DisplayName", "Alton Brown", "Location", "cn=food"}), New Infragistics.Win.UltraWinDataSource.UltraDataRow(New Object() {"DisplayName", "Jimmy Chu", "Location", "cn=shoes"})})
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(0, 39)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(558, 1)
        Me.KryptonBorderEdge1.StateCommon.Color1 = System.Drawing.Color.Transparent
        Me.KryptonBorderEdge1.StateCommon.Color2 = System.Drawing.Color.CornflowerBlue
        Me.KryptonBorderEdge1.StateCommon.ColorAngle = 0.0!
        Me.KryptonBorderEdge1.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.SolidRaised
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
        '
        'KryptonPanel2
        '
        Me.KryptonPanel2.Controls.Add(Me.grpCurLocation)
        Me.KryptonPanel2.Controls.Add(Me.txtTypes)
        Me.KryptonPanel2.Controls.Add(Me.KryptonLabel4)
        Me.KryptonPanel2.Controls.Add(Me.KryptonLabel1)
        Me.KryptonPanel2.Controls.Add(Me.btnGoUp)
        Me.KryptonPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonPanel2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel2.Name = "KryptonPanel2"
        Me.KryptonPanel2.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient
        Me.KryptonPanel2.Size = New System.Drawing.Size(558, 39)
        Me.KryptonPanel2.StateCommon.Color1 = System.Drawing.Color.Silver
        Me.KryptonPanel2.StateCommon.Color2 = System.Drawing.Color.White
        Me.KryptonPanel2.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.LinearVertical
        Me.KryptonPanel2.TabIndex = 0
        '
        'grpCurLocation
        '
        Me.grpCurLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCurLocation.Location = New System.Drawing.Point(66, 7)
        Me.grpCurLocation.Name = "grpCurLocation"
        '
        'grpCurLocation.Panel
        '
        Me.grpCurLocation.Panel.Controls.Add(Me.AdTree)
        Me.grpCurLocation.Panel.Controls.Add(Me.btnShowTree)
        Me.grpCurLocation.Panel.Controls.Add(Me.lblCurLocation)
        Me.grpCurLocation.Size = New System.Drawing.Size(274, 24)
        Me.grpCurLocation.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.grpCurLocation.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpCurLocation.StateCommon.Border.Rounding = 2
        Me.grpCurLocation.TabIndex = 4
        '
        'AdTree
        '
        Me.AdTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AdTree.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.AdTree.Location = New System.Drawing.Point(107, 19)
        Me.AdTree.Name = "AdTree"
        Me.AdTree.Size = New System.Drawing.Size(161, 154)
        Me.AdTree.TabIndex = 2
        Me.AdTree.TreatGroupsAsContainers = False
        Me.AdTree.Visible = False
        '
        'btnShowTree
        '
        Me.btnShowTree.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnShowTree.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnShowTree.Location = New System.Drawing.Point(252, 2)
        Me.btnShowTree.Name = "btnShowTree"
        Me.btnShowTree.Size = New System.Drawing.Size(17, 17)
        Me.btnShowTree.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnShowTree.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Marlett", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowTree.TabIndex = 1
        Me.btnShowTree.Values.Text = "u"
        '
        'lblCurLocation
        '
        Me.lblCurLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurLocation.AutoSize = False
        Me.lblCurLocation.Location = New System.Drawing.Point(3, 3)
        Me.lblCurLocation.Name = "lblCurLocation"
        Me.lblCurLocation.Size = New System.Drawing.Size(246, 14)
        Me.lblCurLocation.StateCommon.Padding = New System.Windows.Forms.Padding(-2)
        Me.lblCurLocation.TabIndex = 0
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        Me.tipsMain.SetUltraToolTip(Me.lblCurLocation, UltraToolTipInfo1)
        Me.lblCurLocation.Values.Text = "Users, Groups, Contacts"
        '
        'txtTypes
        '
        Me.txtTypes.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.txtTypes.Location = New System.Drawing.Point(413, 7)
        Me.txtTypes.Name = "txtTypes"
        '
        'txtTypes.Panel
        '
        Me.txtTypes.Panel.Controls.Add(Me.btnShowTypes)
        Me.txtTypes.Panel.Controls.Add(Me.lblTypes)
        Me.txtTypes.Size = New System.Drawing.Size(136, 24)
        Me.txtTypes.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.txtTypes.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtTypes.StateCommon.Border.Rounding = 2
        Me.txtTypes.TabIndex = 3
        '
        'btnShowTypes
        '
        Me.btnShowTypes.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnShowTypes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnShowTypes.Location = New System.Drawing.Point(114, 2)
        Me.btnShowTypes.Name = "btnShowTypes"
        Me.btnShowTypes.Size = New System.Drawing.Size(17, 17)
        Me.btnShowTypes.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-3)
        Me.btnShowTypes.TabIndex = 1
        Me.btnShowTypes.Values.Text = "..."
        '
        'lblTypes
        '
        Me.lblTypes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTypes.AutoSize = False
        Me.lblTypes.Location = New System.Drawing.Point(3, 3)
        Me.lblTypes.Name = "lblTypes"
        Me.lblTypes.Size = New System.Drawing.Size(108, 14)
        Me.lblTypes.StateCommon.Padding = New System.Windows.Forms.Padding(-2)
        Me.lblTypes.TabIndex = 0
        UltraToolTipInfo2.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        Me.tipsMain.SetUltraToolTip(Me.lblTypes, UltraToolTipInfo2)
        Me.lblTypes.Values.Text = "Users, Groups, Contacts"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KryptonLabel4.Location = New System.Drawing.Point(368, 9)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(39, 20)
        Me.KryptonLabel4.TabIndex = 1
        Me.KryptonLabel4.Values.Text = "Type:"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KryptonLabel1.Location = New System.Drawing.Point(7, 9)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(53, 20)
        Me.KryptonLabel1.TabIndex = 1
        Me.KryptonLabel1.Values.Text = "Look in:"
        '
        'btnGoUp
        '
        Me.btnGoUp.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnGoUp.AutoSize = True
        Me.btnGoUp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnGoUp.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnGoUp.Location = New System.Drawing.Point(342, 9)
        Me.btnGoUp.Name = "btnGoUp"
        Me.btnGoUp.Size = New System.Drawing.Size(22, 22)
        Me.btnGoUp.TabIndex = 1
        UltraToolTipInfo5.ToolTipText = "Go up a container"
        Me.tipsMain.SetUltraToolTip(Me.btnGoUp, UltraToolTipInfo5)
        Me.btnGoUp.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.folder_up
        Me.btnGoUp.Values.Text = ""
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(558, 316)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.UltraTabControl1)
        Me.pnlMain.Controls.Add(Me.grpTasks)
        Me.pnlMain.Controls.Add(Me.grpHeader)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient
        Me.pnlMain.Size = New System.Drawing.Size(744, 347)
        Me.pnlMain.TabIndex = 0
        '
        'UltraTabControl1
        '
        Appearance3.BackColor = System.Drawing.Color.White
        Me.UltraTabControl1.Appearance = Appearance3
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl1.Location = New System.Drawing.Point(186, 31)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.KryptonBorderEdge1, Me.KryptonPanel2})
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(558, 316)
        Me.UltraTabControl1.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Office2007Ribbon
        Me.UltraTabControl1.TabIndex = 12
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "tab1"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "tab2"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.KryptonBorderEdge1)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.KryptonPanel2)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(558, 316)
        '
        'grpTasks
        '
        Me.grpTasks.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpTasks.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.grpTasks.HeaderVisibleSecondary = False
        Me.grpTasks.Location = New System.Drawing.Point(0, 31)
        Me.grpTasks.Name = "grpTasks"
        Me.grpTasks.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        '
        'grpTasks.Panel
        '
        Me.grpTasks.Panel.Controls.Add(Me.btnNewOU)
        Me.grpTasks.Panel.Controls.Add(Me.btnChangeServer)
        Me.grpTasks.Panel.Controls.Add(Me.btnLoadListFromClipboard)
        Me.grpTasks.Panel.Controls.Add(Me.progressImport)
        Me.grpTasks.Panel.Controls.Add(Me.KryptonBorderEdge2)
        Me.grpTasks.Panel.Controls.Add(Me.chkGroupsAsContainers)
        Me.grpTasks.Panel.Controls.Add(Me.chkGroupingPanel)
        Me.grpTasks.Panel.Controls.Add(Me.chkSubcontainers)
        Me.grpTasks.Panel.Controls.Add(Me.btnLoadFromFile)
        Me.grpTasks.Panel.Controls.Add(Me.btnExport)
        Me.grpTasks.Panel.Padding = New System.Windows.Forms.Padding(12)
        Me.grpTasks.Size = New System.Drawing.Size(186, 316)
        Me.grpTasks.StateCommon.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Scale
        Me.grpTasks.StateCommon.HeaderPrimary.Back.Color1 = System.Drawing.Color.FromArgb(CType(CType(86, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(176, Byte), Integer))
        Me.grpTasks.StateCommon.HeaderPrimary.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.OneNote
        Me.grpTasks.TabIndex = 13
        Me.grpTasks.ValuesPrimary.Heading = ""
        Me.grpTasks.ValuesPrimary.Image = Nothing
        '
        'btnNewOU
        '
        Me.btnNewOU.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnNewOU.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnNewOU.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNewOU.Enabled = False
        Me.btnNewOU.Location = New System.Drawing.Point(11, 208)
        Me.btnNewOU.Name = "btnNewOU"
        Me.btnNewOU.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.btnNewOU.Size = New System.Drawing.Size(163, 21)
        Me.btnNewOU.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0)
        Me.btnNewOU.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewOU.TabIndex = 20
        Me.btnNewOU.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.folder______16_x_16_x_32
        Me.btnNewOU.Values.Text = "Create New OU here"
        Me.btnNewOU.Visible = False
        '
        'btnChangeServer
        '
        Me.btnChangeServer.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnChangeServer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnChangeServer.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnChangeServer.Enabled = False
        Me.btnChangeServer.Location = New System.Drawing.Point(11, 5)
        Me.btnChangeServer.Name = "btnChangeServer"
        Me.btnChangeServer.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.btnChangeServer.Size = New System.Drawing.Size(163, 21)
        Me.btnChangeServer.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChangeServer.TabIndex = 20
        Me.btnChangeServer.Values.Text = "Change Directory Server"
        Me.btnChangeServer.Visible = False
        '
        'btnLoadListFromClipboard
        '
        Me.btnLoadListFromClipboard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadListFromClipboard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnLoadListFromClipboard.Location = New System.Drawing.Point(11, 68)
        Me.btnLoadListFromClipboard.Name = "btnLoadListFromClipboard"
        Me.btnLoadListFromClipboard.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.SparkleBlue
        Me.btnLoadListFromClipboard.Size = New System.Drawing.Size(163, 18)
        Me.btnLoadListFromClipboard.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0)
        Me.btnLoadListFromClipboard.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadListFromClipboard.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnLoadListFromClipboard.StateNormal.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnLoadListFromClipboard.StateNormal.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnLoadListFromClipboard.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnLoadListFromClipboard.StateNormal.Content.ShortText.Color1 = System.Drawing.Color.Navy
        Me.btnLoadListFromClipboard.StateNormal.Content.ShortText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadListFromClipboard.TabIndex = 18
        Me.btnLoadListFromClipboard.Values.Text = "Load list from clipboard..."
        '
        'progressImport
        '
        Appearance34.BackColor = System.Drawing.Color.DarkSeaGreen
        Appearance34.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance34.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal3DBar
        Appearance34.BorderColor = System.Drawing.Color.DarkGreen
        Me.progressImport.Appearance = Appearance34
        Me.progressImport.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Appearance35.BackColor = System.Drawing.Color.DarkGreen
        Me.progressImport.FillAppearance = Appearance35
        Me.progressImport.Location = New System.Drawing.Point(11, 96)
        Me.progressImport.Name = "progressImport"
        Me.progressImport.SegmentWidth = 8
        Me.progressImport.Size = New System.Drawing.Size(162, 7)
        Me.progressImport.TabIndex = 17
        Me.progressImport.Text = "[Formatted]"
        Me.progressImport.TextVisible = False
        Me.progressImport.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.progressImport.Value = 33
        Me.progressImport.Visible = False
        '
        'KryptonBorderEdge2
        '
        Me.KryptonBorderEdge2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonBorderEdge2.AutoSize = False
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(11, 235)
        Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
        Me.KryptonBorderEdge2.Size = New System.Drawing.Size(162, 1)
        Me.KryptonBorderEdge2.StateCommon.Color1 = System.Drawing.Color.White
        Me.KryptonBorderEdge2.StateCommon.ColorAngle = 0.0!
        Me.KryptonBorderEdge2.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.SolidRaised
        Me.KryptonBorderEdge2.Text = "KryptonBorderEdge2"
        '
        'chkGroupsAsContainers
        '
        Me.chkGroupsAsContainers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGroupsAsContainers.Location = New System.Drawing.Point(11, 242)
        Me.chkGroupsAsContainers.Name = "chkGroupsAsContainers"
        Me.chkGroupsAsContainers.Size = New System.Drawing.Size(137, 14)
        Me.chkGroupsAsContainers.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGroupsAsContainers.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkGroupsAsContainers.TabIndex = 14
        Me.chkGroupsAsContainers.Values.Text = "Treat groups as containers"
        '
        'chkGroupingPanel
        '
        Me.chkGroupingPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGroupingPanel.Location = New System.Drawing.Point(11, 262)
        Me.chkGroupingPanel.Name = "chkGroupingPanel"
        Me.chkGroupingPanel.Size = New System.Drawing.Size(113, 14)
        Me.chkGroupingPanel.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGroupingPanel.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkGroupingPanel.TabIndex = 14
        Me.chkGroupingPanel.Values.Text = "Show grouping panel"
        '
        'chkSubcontainers
        '
        Me.chkSubcontainers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSubcontainers.Location = New System.Drawing.Point(12, 282)
        Me.chkSubcontainers.Name = "chkSubcontainers"
        Me.chkSubcontainers.Size = New System.Drawing.Size(164, 14)
        Me.chkSubcontainers.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubcontainers.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkSubcontainers.TabIndex = 14
        Me.chkSubcontainers.Values.Text = "Show objects from subcontainers"
        '
        'btnLoadFromFile
        '
        Me.btnLoadFromFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadFromFile.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnLoadFromFile.Location = New System.Drawing.Point(11, 50)
        Me.btnLoadFromFile.Name = "btnLoadFromFile"
        Me.btnLoadFromFile.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.SparkleBlue
        Me.btnLoadFromFile.Size = New System.Drawing.Size(163, 18)
        Me.btnLoadFromFile.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0)
        Me.btnLoadFromFile.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadFromFile.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnLoadFromFile.StateNormal.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnLoadFromFile.StateNormal.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnLoadFromFile.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnLoadFromFile.StateNormal.Content.ShortText.Color1 = System.Drawing.Color.Navy
        Me.btnLoadFromFile.StateNormal.Content.ShortText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadFromFile.TabIndex = 0
        Me.btnLoadFromFile.Values.Text = "Load list from file..."
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExport.Location = New System.Drawing.Point(11, 32)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.SparkleBlue
        Me.btnExport.Size = New System.Drawing.Size(163, 18)
        Me.btnExport.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0)
        Me.btnExport.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnExport.StateNormal.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnExport.StateNormal.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnExport.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnExport.StateNormal.Content.ShortText.Color1 = System.Drawing.Color.Navy
        Me.btnExport.StateNormal.Content.ShortText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.TabIndex = 0
        Me.btnExport.Values.Text = "Export List..."
        '
        'grpHeader
        '
        Me.grpHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHeader.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.grpHeader.Location = New System.Drawing.Point(0, 0)
        Me.grpHeader.Name = "grpHeader"
        Me.grpHeader.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.SparkleBlue
        '
        'grpHeader.Panel
        '
        Me.grpHeader.Panel.Controls.Add(Me.btnRefresh)
        Me.grpHeader.Panel.Controls.Add(Me.lblConnectedAs)
        Me.grpHeader.Panel.Controls.Add(Me.KryptonLabel6)
        Me.grpHeader.Panel.Controls.Add(Me.KryptonLabel3)
        Me.grpHeader.Panel.Controls.Add(Me.btnConnectAs)
        Me.grpHeader.Panel.Controls.Add(Me.btnInvertSelection)
        Me.grpHeader.Panel.Controls.Add(Me.btnSelectNone)
        Me.grpHeader.Panel.Controls.Add(Me.btnSelectAll)
        Me.grpHeader.Panel.Controls.Add(Me.lblConnectedTo)
        Me.grpHeader.Panel.Controls.Add(Me.KryptonLabel2)
        Me.grpHeader.Size = New System.Drawing.Size(744, 31)
        Me.grpHeader.TabIndex = 11
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRefresh.AutoSize = True
        Me.btnRefresh.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnRefresh.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnRefresh.Location = New System.Drawing.Point(489, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(60, 22)
        Me.btnRefresh.StateCommon.Content.ShortText.Color1 = System.Drawing.Color.Silver
        Me.btnRefresh.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.TabIndex = 6
        Me.btnRefresh.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.refresh_window______16_x_16_x_32
        Me.btnRefresh.Values.Text = "Refresh"
        '
        'lblConnectedAs
        '
        Me.lblConnectedAs.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblConnectedAs.Location = New System.Drawing.Point(273, 0)
        Me.lblConnectedAs.Name = "lblConnectedAs"
        Me.lblConnectedAs.Size = New System.Drawing.Size(80, 29)
        Me.lblConnectedAs.StateCommon.ShortText.Color1 = System.Drawing.Color.White
        Me.lblConnectedAs.TabIndex = 5
        Me.lblConnectedAs.Values.Text = "user\domain"
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel6.Location = New System.Drawing.Point(184, 0)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.KryptonLabel6.Size = New System.Drawing.Size(89, 29)
        Me.KryptonLabel6.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkGray
        Me.KryptonLabel6.TabIndex = 4
        Me.KryptonLabel6.Values.Text = "Connected As:"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel3.Location = New System.Drawing.Point(174, 0)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(10, 29)
        Me.KryptonLabel3.StateCommon.ShortText.Color1 = System.Drawing.Color.White
        Me.KryptonLabel3.TabIndex = 3
        Me.KryptonLabel3.Values.Text = "    "
        '
        'btnConnectAs
        '
        Me.btnConnectAs.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnConnectAs.AutoSize = True
        Me.btnConnectAs.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnConnectAs.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnConnectAs.Location = New System.Drawing.Point(559, 3)
        Me.btnConnectAs.Name = "btnConnectAs"
        Me.btnConnectAs.Size = New System.Drawing.Size(83, 22)
        Me.btnConnectAs.StateCommon.Content.ShortText.Color1 = System.Drawing.Color.Silver
        Me.btnConnectAs.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConnectAs.TabIndex = 2
        Me.btnConnectAs.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.key1
        Me.btnConnectAs.Values.Text = "Connect as..."
        '
        'btnInvertSelection
        '
        Me.btnInvertSelection.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnInvertSelection.AutoSize = True
        Me.btnInvertSelection.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnInvertSelection.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnInvertSelection.Location = New System.Drawing.Point(653, 3)
        Me.btnInvertSelection.Name = "btnInvertSelection"
        Me.btnInvertSelection.Size = New System.Drawing.Size(22, 22)
        Me.btnInvertSelection.TabIndex = 2
        UltraToolTipInfo4.ToolTipText = "Invert selection"
        Me.tipsMain.SetUltraToolTip(Me.btnInvertSelection, UltraToolTipInfo4)
        Me.btnInvertSelection.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.table_replace
        Me.btnInvertSelection.Values.Text = ""
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnSelectNone.AutoSize = True
        Me.btnSelectNone.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSelectNone.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnSelectNone.Location = New System.Drawing.Point(689, 3)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(22, 22)
        Me.btnSelectNone.TabIndex = 1
        UltraToolTipInfo6.ToolTipText = "Clear all selections"
        Me.tipsMain.SetUltraToolTip(Me.btnSelectNone, UltraToolTipInfo6)
        Me.btnSelectNone.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.table
        Me.btnSelectNone.Values.Text = ""
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnSelectAll.AutoSize = True
        Me.btnSelectAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSelectAll.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnSelectAll.Location = New System.Drawing.Point(717, 3)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(22, 22)
        Me.btnSelectAll.TabIndex = 1
        UltraToolTipInfo7.ToolTipText = "Select all"
        Me.tipsMain.SetUltraToolTip(Me.btnSelectAll, UltraToolTipInfo7)
        Me.btnSelectAll.Values.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.row
        Me.btnSelectAll.Values.Text = ""
        '
        'lblConnectedTo
        '
        Me.lblConnectedTo.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblConnectedTo.Location = New System.Drawing.Point(87, 0)
        Me.lblConnectedTo.Name = "lblConnectedTo"
        Me.lblConnectedTo.Size = New System.Drawing.Size(87, 29)
        Me.lblConnectedTo.StateCommon.ShortText.Color1 = System.Drawing.Color.White
        Me.lblConnectedTo.TabIndex = 0
        Me.lblConnectedTo.Values.Text = "Connected to:"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(87, 29)
        Me.KryptonLabel2.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkGray
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Connected to:"
        '
        'grpFilter
        '
        Me.grpFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpFilter.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.grpFilter.GroupBorderStyle = ComponentFactory.Krypton.Toolkit.PaletteBorderStyle.ControlClient
        Me.grpFilter.Location = New System.Drawing.Point(0, 347)
        Me.grpFilter.Name = "grpFilter"
        Me.grpFilter.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Silver
        '
        'grpFilter.Panel
        '
        Me.grpFilter.Panel.Controls.Add(Me.txtFilter)
        Me.grpFilter.Panel.Controls.Add(Me.KryptonLabel5)
        Me.grpFilter.Panel.Controls.Add(Me.btnCancel)
        Me.grpFilter.Panel.Controls.Add(Me.btnOK)
        Me.grpFilter.Size = New System.Drawing.Size(744, 52)
        Me.grpFilter.TabIndex = 12
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Appearance36.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.cancel______16_x_16_x_32
        EditorButton1.Appearance = Appearance36
        EditorButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton
        EditorButton1.Key = "cancel"
        EditorButton1.Visible = False
        Appearance37.FontData.SizeInPoints = 7.0!
        Appearance37.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.check_mark_copy______16_x_16_x_32
        EditorButton2.Appearance = Appearance37
        EditorButton2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton
        EditorButton2.Key = "apply"
        EditorButton2.Text = ""
        EditorButton2.Visible = False
        Me.txtFilter.ButtonsRight.Add(EditorButton1)
        Me.txtFilter.ButtonsRight.Add(EditorButton2)
        Me.txtFilter.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005
        Me.txtFilter.Location = New System.Drawing.Point(75, 14)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.NullText = "<enter object name or an LDAP filter>"
        Appearance38.ForeColor = System.Drawing.Color.Gray
        Appearance38.TextHAlignAsString = "Center"
        Me.txtFilter.NullTextAppearance = Appearance38
        Me.txtFilter.Size = New System.Drawing.Size(494, 21)
        Me.txtFilter.TabIndex = 3
        Me.txtFilter.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.txtFilter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.txtFilter.WordWrap = False
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KryptonLabel5.Location = New System.Drawing.Point(10, 14)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(59, 20)
        Me.KryptonLabel5.TabIndex = 2
        Me.KryptonLabel5.Values.Text = "Name(s):"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(587, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.btnCancel.Size = New System.Drawing.Size(68, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Values.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnOK.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(661, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.btnOK.Size = New System.Drawing.Size(68, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Values.Text = "&Ok"
        '
        'tipsMain
        '
        Me.tipsMain.ContainingControl = Me
        '
        'statMain
        '
        Appearance39.FontData.SizeInPoints = 7.0!
        Me.statMain.Appearance = Appearance39
        Me.statMain.Location = New System.Drawing.Point(0, 399)
        Me.statMain.Name = "statMain"
        Me.statMain.Size = New System.Drawing.Size(744, 20)
        Me.statMain.TabIndex = 13
        Me.statMain.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007
        '
        'popTree
        '
        Me.popTree.PopupControl = Me.AdTree
        '
        'grpCaption
        '
        Me.grpCaption.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnCloseCaption})
        Me.grpCaption.HeaderVisibleSecondary = False
        Me.grpCaption.Location = New System.Drawing.Point(148, 134)
        Me.grpCaption.Name = "grpCaption"
        '
        'grpCaption.Panel
        '
        Me.grpCaption.Panel.Controls.Add(Me.lblCaption)
        Me.grpCaption.Size = New System.Drawing.Size(448, 150)
        Me.grpCaption.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpCaption.StateCommon.Border.Rounding = 8
        Me.grpCaption.TabIndex = 14
        Me.grpCaption.ValuesPrimary.Heading = ""
        Me.grpCaption.ValuesPrimary.Image = Global.Ellerix.Classes.ADObjectBrowser.My.Resources.Resources.Icon______16_x_16_x_32
        Me.grpCaption.Visible = False
        '
        'btnCloseCaption
        '
        Me.btnCloseCaption.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
        Me.btnCloseCaption.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Custom1
        Me.btnCloseCaption.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Close
        Me.btnCloseCaption.UniqueName = "2CF6032CFD2747FD41A1C1B3A0E77E1D"
        '
        'lblCaption
        '
        Me.lblCaption.BackColor = System.Drawing.Color.White
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCaption.ForeColor = System.Drawing.Color.Navy
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Padding = New System.Windows.Forms.Padding(12)
        Me.lblCaption.Size = New System.Drawing.Size(440, 124)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "This is some really long text in order to see how the word-wrap will work in this" & _
            " control.  This next set of text should also make it wrap."
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAccountPicker
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(744, 419)
        Me.Controls.Add(Me.grpCaption)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.grpFilter)
        Me.Controls.Add(Me.statMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAccountPicker"
        Me.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Directory Object Browser - cn=<unknown>"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.gridMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel2.ResumeLayout(False)
        Me.KryptonPanel2.PerformLayout()
        CType(Me.grpCurLocation.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCurLocation.Panel.ResumeLayout(False)
        CType(Me.grpCurLocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCurLocation.ResumeLayout(False)
        CType(Me.txtTypes.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.txtTypes.Panel.ResumeLayout(False)
        CType(Me.txtTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.txtTypes.ResumeLayout(False)
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.PerformLayout()
        CType(Me.grpTasks.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTasks.Panel.ResumeLayout(False)
        Me.grpTasks.Panel.PerformLayout()
        CType(Me.grpTasks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTasks.ResumeLayout(False)
        CType(Me.grpHeader.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHeader.Panel.ResumeLayout(False)
        Me.grpHeader.Panel.PerformLayout()
        CType(Me.grpHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHeader.ResumeLayout(False)
        CType(Me.grpFilter.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilter.Panel.ResumeLayout(False)
        Me.grpFilter.Panel.PerformLayout()
        CType(Me.grpFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilter.ResumeLayout(False)
        CType(Me.txtFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpCaption.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCaption.Panel.ResumeLayout(False)
        CType(Me.grpCaption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
