Imports Infragistics.Win
Imports PureComponents.EntrySet.Controls
Imports Infragistics.Win.UltraWinEditors
Imports System.ComponentModel
Imports Infragistics.Win.Misc

Namespace Ellerix.Licensing.MMMLicenseWizard
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim UltraLabel35 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Dim UltraLabel40 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel37 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel38 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel36 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel6 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel5 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel4 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel3 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel2 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel1 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel17 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel16 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel18 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel11 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel15 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel14 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel10 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel13 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel20 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel19 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel21 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel26 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel25 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel24 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel23 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel27 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel29 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel30 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel31 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel33 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel34 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraLabel32 As Infragistics.Win.Misc.UltraLabel
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Header_Appearance As PureComponents.EntrySet.Controls.HeaderStyle = New PureComponents.EntrySet.Controls.HeaderStyle
        Dim HeaderBorderStyle5 As PureComponents.EntrySet.Controls.HeaderBorderStyle = New PureComponents.EntrySet.Controls.HeaderBorderStyle
        Dim HeaderBorderStyle8 As PureComponents.EntrySet.Controls.HeaderBorderStyle = New PureComponents.EntrySet.Controls.HeaderBorderStyle
        Dim HeaderBorderStyle9 As PureComponents.EntrySet.Controls.HeaderBorderStyle = New PureComponents.EntrySet.Controls.HeaderBorderStyle
        Dim HeaderBorderStyle10 As PureComponents.EntrySet.Controls.HeaderBorderStyle = New PureComponents.EntrySet.Controls.HeaderBorderStyle
        Dim Panel_Appearance As PureComponents.EntrySet.Controls.TaskPanelStyle = New PureComponents.EntrySet.Controls.TaskPanelStyle
        Dim Panel_HeaderAppearance As PureComponents.EntrySet.Controls.TaskPanelHeaderStyle = New PureComponents.EntrySet.Controls.TaskPanelHeaderStyle
        Dim Panel_PanelAppearance As PureComponents.EntrySet.Controls.TaskPanelPanelStyle = New PureComponents.EntrySet.Controls.TaskPanelPanelStyle
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim EditorButton1 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton("browse")
        Dim Appearance77 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim EditorButton2 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton
        Dim Appearance86 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance88 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance93 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance94 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance95 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance96 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance97 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance87 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem0 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance111 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance112 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance113 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ScrollBarLook_ButtonLook_Metal_Light__ScrollBarLook As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook
        Dim Appearance114 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance115 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance116 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance117 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance118 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance119 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim EditorButton3 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton
        Dim Appearance123 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab(True)
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.tabpageTaskSelection = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Header1 = New PureComponents.EntrySet.Controls.Header
        Me.taskpanelLicensing = New PureComponents.EntrySet.Controls.TaskPanel
        Me.taskRequest = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.taskInstallLicense = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.taskSpliter1 = New PureComponents.EntrySet.Controls.TaskPanelItemSeparator
        Me.TaskExportToCloud = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.TaskImportFromCloud = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.TaskPanelItem3 = New PureComponents.EntrySet.Controls.TaskPanelItemSeparator
        Me.taskExport = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.taskImport = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.taskSpliter2 = New PureComponents.EntrySet.Controls.TaskPanelItemSeparator
        Me.taskView = New PureComponents.EntrySet.Controls.TaskPanelItem
        Me.TaskPanelItem4 = New PureComponents.EntrySet.Controls.TaskPanelItemSeparator
        Me.btnReturn = New Infragistics.Win.Misc.UltraButton
        Me.tabpageRequesterInformation = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnGenerateRequest = New Infragistics.Win.Misc.UltraButton
        Me.Grouper1 = New CodeVendor.Controls.Grouper
        Me.txtMachineID = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtPhoneNumber = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtEmailAddress = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtCompanyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLastName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtFirstName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabpageSendRequest = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Grouper2 = New CodeVendor.Controls.Grouper
        Me.SendViaClound = New Infragistics.Win.Misc.UltraLabel
        Me.lblCloudStatus = New System.Windows.Forms.Label
        Me.UltraLabel9 = New Infragistics.Win.Misc.UltraLabel
        Me.linkCopyRequest = New Infragistics.Win.Misc.UltraLabel
        Me.linkCreateRequestFile = New Infragistics.Win.Misc.UltraLabel
        Me.txtRequestData = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabpageInstallLicense = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnInstallLicense = New Infragistics.Win.Misc.UltraButton
        Me.Grouper3 = New CodeVendor.Controls.Grouper
        Me.txtLicenseCount = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicensePhone = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicenseFirstName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicenseEmail = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicenseLastName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicenseCompanyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicenseFile = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabpageGenerateTransferRequest = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnGenerateTransfreRequest = New Infragistics.Win.Misc.UltraButton
        Me.Grouper4 = New CodeVendor.Controls.Grouper
        Me.txtTransferRequestFile = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabpageTransferPending = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblPendingTransferMessage = New Infragistics.Win.Misc.UltraLabel
        Me.Grouper5 = New CodeVendor.Controls.Grouper
        Me.lblCancelTransferNotice = New Infragistics.Win.Misc.UltraLabel
        Me.btnImportLicenses = New Infragistics.Win.Misc.UltraButton
        Me.btnCancelPendingRequest = New Infragistics.Win.Misc.UltraButton
        Me.tabpageImportSuccess = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Grouper6 = New CodeVendor.Controls.Grouper
        Me.txtCurrentLicenseCount = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtQuantityImported = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtQuantityBefore = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabpageImportFailed = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grpImportFailed = New CodeVendor.Controls.Grouper
        Me.lblImportFailedMessage = New Infragistics.Win.Misc.UltraLabel
        Me.tabpageLicenseView = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblInstalledSuccessfully = New Infragistics.Win.Misc.UltraLabel
        Me.Grouper8 = New CodeVendor.Controls.Grouper
        Me.txtViewLicenseQuantity = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtViewPhone = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtViewFirstName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtViewEmail = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtViewLastName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtViewCompanyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabpageExportLicenses = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnExportNow = New Infragistics.Win.Misc.UltraButton
        Me.Grouper9 = New CodeVendor.Controls.Grouper
        Me.cboComponentExport = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.grpAdjustQuantity = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel2 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.scrollQuantity = New Infragistics.Win.UltraWinScrollBar.UltraScrollBar
        Me.UltraLabel39 = New Infragistics.Win.Misc.UltraLabel
        Me.txtExportQuantity = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtAvailableQuantity = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtTransferRequestFileForExport = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.tabMain = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.OFD = New System.Windows.Forms.OpenFileDialog
        Me.SFD = New System.Windows.Forms.SaveFileDialog
        Me.UltraExpandableGroupBoxPanel1 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.UltraExpandableGroupBox1 = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.timLTRX = New System.Windows.Forms.Timer(Me.components)
        Me.Label9 = New System.Windows.Forms.Label
        UltraLabel35 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel40 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel37 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel38 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel36 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel6 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel5 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel4 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel3 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel17 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel16 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel18 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel11 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel15 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel14 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel10 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel13 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel20 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel19 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel21 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel26 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel25 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel24 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel23 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel27 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel29 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel30 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel31 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel33 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel34 = New Infragistics.Win.Misc.UltraLabel
        UltraLabel32 = New Infragistics.Win.Misc.UltraLabel
        Me.tabpageTaskSelection.SuspendLayout()
        CType(Me.taskpanelLicensing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageRequesterInformation.SuspendLayout()
        Me.Grouper1.SuspendLayout()
        CType(Me.txtMachineID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPhoneNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmailAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLastName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFirstName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageSendRequest.SuspendLayout()
        Me.Grouper2.SuspendLayout()
        CType(Me.txtRequestData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageInstallLicense.SuspendLayout()
        Me.Grouper3.SuspendLayout()
        CType(Me.txtLicenseCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicensePhone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicenseFirstName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicenseEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicenseLastName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicenseCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicenseFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageGenerateTransferRequest.SuspendLayout()
        Me.Grouper4.SuspendLayout()
        CType(Me.txtTransferRequestFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageTransferPending.SuspendLayout()
        Me.Grouper5.SuspendLayout()
        Me.tabpageImportSuccess.SuspendLayout()
        Me.Grouper6.SuspendLayout()
        CType(Me.txtCurrentLicenseCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQuantityImported, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQuantityBefore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageImportFailed.SuspendLayout()
        Me.grpImportFailed.SuspendLayout()
        Me.tabpageLicenseView.SuspendLayout()
        Me.Grouper8.SuspendLayout()
        CType(Me.txtViewLicenseQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtViewPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtViewFirstName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtViewEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtViewLastName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtViewCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageExportLicenses.SuspendLayout()
        Me.Grouper9.SuspendLayout()
        CType(Me.cboComponentExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpAdjustQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAdjustQuantity.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel2.SuspendLayout()
        CType(Me.txtExportQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAvailableQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTransferRequestFileForExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        CType(Me.UltraExpandableGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExpandableGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraLabel35
        '
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance6.TextVAlignAsString = "Middle"
        UltraLabel35.Appearance = Appearance6
        UltraLabel35.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BorderColor = System.Drawing.Color.Blue
        Appearance7.FontData.BoldAsString = "True"
        UltraLabel35.HotTrackAppearance = Appearance7
        UltraLabel35.Location = New System.Drawing.Point(36, 36)
        UltraLabel35.Name = "UltraLabel35"
        UltraLabel35.Size = New System.Drawing.Size(551, 74)
        UltraLabel35.TabIndex = 0
        UltraLabel35.Text = resources.GetString("UltraLabel35.Text")
        '
        'UltraLabel40
        '
        UltraLabel40.Anchor = System.Windows.Forms.AnchorStyles.Top
        Appearance22.ForeColor = System.Drawing.Color.Blue
        UltraLabel40.Appearance = Appearance22
        UltraLabel40.AutoSize = True
        UltraLabel40.Font = New System.Drawing.Font("Tahoma", 8.25!)
        UltraLabel40.Location = New System.Drawing.Point(41, 93)
        UltraLabel40.Name = "UltraLabel40"
        UltraLabel40.Size = New System.Drawing.Size(329, 15)
        UltraLabel40.TabIndex = 6
        UltraLabel40.Text = "(use the slider above to adjust the quantity of licenses to export)"
        '
        'UltraLabel37
        '
        UltraLabel37.Anchor = System.Windows.Forms.AnchorStyles.Top
        Appearance13.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        UltraLabel37.Appearance = Appearance13
        UltraLabel37.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance15.BorderColor = System.Drawing.Color.Blue
        Appearance15.FontData.BoldAsString = "True"
        UltraLabel37.HotTrackAppearance = Appearance15
        UltraLabel37.Location = New System.Drawing.Point(18, 22)
        UltraLabel37.Name = "UltraLabel37"
        UltraLabel37.Size = New System.Drawing.Size(161, 41)
        UltraLabel37.TabIndex = 0
        UltraLabel37.Text = "Licenses Available for Export"
        '
        'UltraLabel38
        '
        UltraLabel38.Anchor = System.Windows.Forms.AnchorStyles.Top
        Appearance17.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        UltraLabel38.Appearance = Appearance17
        UltraLabel38.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance23.BorderColor = System.Drawing.Color.Blue
        Appearance23.FontData.BoldAsString = "True"
        UltraLabel38.HotTrackAppearance = Appearance23
        UltraLabel38.Location = New System.Drawing.Point(227, 22)
        UltraLabel38.Name = "UltraLabel38"
        UltraLabel38.Size = New System.Drawing.Size(161, 41)
        UltraLabel38.TabIndex = 3
        UltraLabel38.Text = "Quantity To Export"
        '
        'UltraLabel36
        '
        Appearance37.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance37.TextVAlignAsString = "Middle"
        UltraLabel36.Appearance = Appearance37
        UltraLabel36.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance38.BorderColor = System.Drawing.Color.Blue
        Appearance38.FontData.BoldAsString = "True"
        UltraLabel36.HotTrackAppearance = Appearance38
        UltraLabel36.Location = New System.Drawing.Point(19, 37)
        UltraLabel36.Name = "UltraLabel36"
        UltraLabel36.Size = New System.Drawing.Size(512, 28)
        UltraLabel36.TabIndex = 0
        UltraLabel36.Text = "Transfer Request File:"
        '
        'UltraLabel6
        '
        Appearance50.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance50.TextVAlignAsString = "Middle"
        UltraLabel6.Appearance = Appearance50
        UltraLabel6.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance51.BorderColor = System.Drawing.Color.Blue
        Appearance51.FontData.BoldAsString = "True"
        UltraLabel6.HotTrackAppearance = Appearance51
        UltraLabel6.Location = New System.Drawing.Point(18, 198)
        UltraLabel6.Name = "UltraLabel6"
        UltraLabel6.Size = New System.Drawing.Size(369, 28)
        UltraLabel6.TabIndex = 10
        UltraLabel6.Text = "Machine ID:"
        '
        'UltraLabel5
        '
        Appearance41.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance41.TextVAlignAsString = "Middle"
        UltraLabel5.Appearance = Appearance41
        UltraLabel5.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance42.BorderColor = System.Drawing.Color.Blue
        Appearance42.FontData.BoldAsString = "True"
        UltraLabel5.HotTrackAppearance = Appearance42
        UltraLabel5.Location = New System.Drawing.Point(18, 167)
        UltraLabel5.Name = "UltraLabel5"
        UltraLabel5.Size = New System.Drawing.Size(369, 28)
        UltraLabel5.TabIndex = 8
        UltraLabel5.Text = "Phone Number:"
        '
        'UltraLabel4
        '
        Appearance32.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance32.TextVAlignAsString = "Middle"
        UltraLabel4.Appearance = Appearance32
        UltraLabel4.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance33.BorderColor = System.Drawing.Color.Blue
        Appearance33.FontData.BoldAsString = "True"
        UltraLabel4.HotTrackAppearance = Appearance33
        UltraLabel4.Location = New System.Drawing.Point(18, 136)
        UltraLabel4.Name = "UltraLabel4"
        UltraLabel4.Size = New System.Drawing.Size(369, 28)
        UltraLabel4.TabIndex = 6
        UltraLabel4.Text = "EMail Address:"
        '
        'UltraLabel3
        '
        Appearance28.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance28.TextVAlignAsString = "Middle"
        UltraLabel3.Appearance = Appearance28
        UltraLabel3.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance29.BorderColor = System.Drawing.Color.Blue
        Appearance29.FontData.BoldAsString = "True"
        UltraLabel3.HotTrackAppearance = Appearance29
        UltraLabel3.Location = New System.Drawing.Point(18, 105)
        UltraLabel3.Name = "UltraLabel3"
        UltraLabel3.Size = New System.Drawing.Size(369, 28)
        UltraLabel3.TabIndex = 4
        UltraLabel3.Text = "Company Name:"
        '
        'UltraLabel2
        '
        Appearance24.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance24.TextVAlignAsString = "Middle"
        UltraLabel2.Appearance = Appearance24
        UltraLabel2.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance25.BorderColor = System.Drawing.Color.Blue
        Appearance25.FontData.BoldAsString = "True"
        UltraLabel2.HotTrackAppearance = Appearance25
        UltraLabel2.Location = New System.Drawing.Point(18, 74)
        UltraLabel2.Name = "UltraLabel2"
        UltraLabel2.Size = New System.Drawing.Size(369, 28)
        UltraLabel2.TabIndex = 2
        UltraLabel2.Text = "Last Name:"
        '
        'UltraLabel1
        '
        Appearance20.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance20.TextVAlignAsString = "Middle"
        UltraLabel1.Appearance = Appearance20
        UltraLabel1.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance21.BorderColor = System.Drawing.Color.Blue
        Appearance21.FontData.BoldAsString = "True"
        UltraLabel1.HotTrackAppearance = Appearance21
        UltraLabel1.Location = New System.Drawing.Point(18, 43)
        UltraLabel1.Name = "UltraLabel1"
        UltraLabel1.Size = New System.Drawing.Size(369, 28)
        UltraLabel1.TabIndex = 0
        UltraLabel1.Text = "First Name:"
        '
        'UltraLabel17
        '
        Appearance46.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance46.TextVAlignAsString = "Middle"
        UltraLabel17.Appearance = Appearance46
        UltraLabel17.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance47.BorderColor = System.Drawing.Color.Blue
        Appearance47.FontData.BoldAsString = "True"
        UltraLabel17.HotTrackAppearance = Appearance47
        UltraLabel17.Location = New System.Drawing.Point(18, 265)
        UltraLabel17.Name = "UltraLabel17"
        UltraLabel17.Size = New System.Drawing.Size(369, 28)
        UltraLabel17.TabIndex = 13
        UltraLabel17.Text = "License Count:"
        '
        'UltraLabel16
        '
        Appearance44.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance44.TextVAlignAsString = "Middle"
        UltraLabel16.Appearance = Appearance44
        UltraLabel16.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance45.BorderColor = System.Drawing.Color.Blue
        Appearance45.FontData.BoldAsString = "True"
        UltraLabel16.HotTrackAppearance = Appearance45
        UltraLabel16.Location = New System.Drawing.Point(18, 234)
        UltraLabel16.Name = "UltraLabel16"
        UltraLabel16.Size = New System.Drawing.Size(369, 28)
        UltraLabel16.TabIndex = 11
        UltraLabel16.Text = "Phone Number:"
        '
        'UltraLabel18
        '
        UltraLabel18.AutoSize = True
        Appearance52.BorderColor = System.Drawing.Color.Blue
        Appearance52.FontData.BoldAsString = "True"
        UltraLabel18.HotTrackAppearance = Appearance52
        UltraLabel18.Location = New System.Drawing.Point(18, 92)
        UltraLabel18.Name = "UltraLabel18"
        UltraLabel18.Size = New System.Drawing.Size(129, 14)
        UltraLabel18.TabIndex = 2
        UltraLabel18.Text = "Data from the license file"
        '
        'UltraLabel11
        '
        Appearance18.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance18.TextVAlignAsString = "Middle"
        UltraLabel11.Appearance = Appearance18
        UltraLabel11.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance19.BorderColor = System.Drawing.Color.Blue
        Appearance19.FontData.BoldAsString = "True"
        UltraLabel11.HotTrackAppearance = Appearance19
        UltraLabel11.Location = New System.Drawing.Point(18, 110)
        UltraLabel11.Name = "UltraLabel11"
        UltraLabel11.Size = New System.Drawing.Size(369, 28)
        UltraLabel11.TabIndex = 3
        UltraLabel11.Text = "First Name:"
        '
        'UltraLabel15
        '
        Appearance36.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance36.TextVAlignAsString = "Middle"
        UltraLabel15.Appearance = Appearance36
        UltraLabel15.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance27.BorderColor = System.Drawing.Color.Blue
        Appearance27.FontData.BoldAsString = "True"
        UltraLabel15.HotTrackAppearance = Appearance27
        UltraLabel15.Location = New System.Drawing.Point(18, 203)
        UltraLabel15.Name = "UltraLabel15"
        UltraLabel15.Size = New System.Drawing.Size(369, 28)
        UltraLabel15.TabIndex = 9
        UltraLabel15.Text = "EMail Address:"
        '
        'UltraLabel14
        '
        Appearance31.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance31.TextVAlignAsString = "Middle"
        UltraLabel14.Appearance = Appearance31
        UltraLabel14.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance35.BorderColor = System.Drawing.Color.Blue
        Appearance35.FontData.BoldAsString = "True"
        UltraLabel14.HotTrackAppearance = Appearance35
        UltraLabel14.Location = New System.Drawing.Point(18, 172)
        UltraLabel14.Name = "UltraLabel14"
        UltraLabel14.Size = New System.Drawing.Size(369, 28)
        UltraLabel14.TabIndex = 7
        UltraLabel14.Text = "Company Name:"
        '
        'UltraLabel10
        '
        Appearance16.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance16.TextVAlignAsString = "Middle"
        UltraLabel10.Appearance = Appearance16
        UltraLabel10.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance26.BorderColor = System.Drawing.Color.Blue
        Appearance26.FontData.BoldAsString = "True"
        UltraLabel10.HotTrackAppearance = Appearance26
        UltraLabel10.Location = New System.Drawing.Point(18, 42)
        UltraLabel10.Name = "UltraLabel10"
        UltraLabel10.Size = New System.Drawing.Size(369, 28)
        UltraLabel10.TabIndex = 0
        UltraLabel10.Text = "License File:"
        '
        'UltraLabel13
        '
        Appearance34.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance34.TextVAlignAsString = "Middle"
        UltraLabel13.Appearance = Appearance34
        UltraLabel13.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance9.BorderColor = System.Drawing.Color.Blue
        Appearance9.FontData.BoldAsString = "True"
        UltraLabel13.HotTrackAppearance = Appearance9
        UltraLabel13.Location = New System.Drawing.Point(18, 141)
        UltraLabel13.Name = "UltraLabel13"
        UltraLabel13.Size = New System.Drawing.Size(369, 28)
        UltraLabel13.TabIndex = 5
        UltraLabel13.Text = "Last Name:"
        '
        'UltraLabel20
        '
        Appearance10.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance10.TextVAlignAsString = "Middle"
        UltraLabel20.Appearance = Appearance10
        UltraLabel20.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance48.BorderColor = System.Drawing.Color.Blue
        Appearance48.FontData.BoldAsString = "True"
        UltraLabel20.HotTrackAppearance = Appearance48
        UltraLabel20.Location = New System.Drawing.Point(18, 122)
        UltraLabel20.Name = "UltraLabel20"
        UltraLabel20.Size = New System.Drawing.Size(369, 28)
        UltraLabel20.TabIndex = 1
        UltraLabel20.Text = "Transfer Request File:"
        '
        'UltraLabel19
        '
        Appearance11.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance11.TextVAlignAsString = "Middle"
        UltraLabel19.Appearance = Appearance11
        UltraLabel19.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance49.BorderColor = System.Drawing.Color.Blue
        Appearance49.FontData.BoldAsString = "True"
        UltraLabel19.HotTrackAppearance = Appearance49
        UltraLabel19.Location = New System.Drawing.Point(19, 34)
        UltraLabel19.Name = "UltraLabel19"
        UltraLabel19.Size = New System.Drawing.Size(369, 75)
        UltraLabel19.TabIndex = 0
        UltraLabel19.Text = resources.GetString("UltraLabel19.Text")
        '
        'UltraLabel21
        '
        Appearance12.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance12.TextVAlignAsString = "Middle"
        UltraLabel21.Appearance = Appearance12
        UltraLabel21.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance30.BorderColor = System.Drawing.Color.Blue
        Appearance30.FontData.BoldAsString = "True"
        UltraLabel21.HotTrackAppearance = Appearance30
        UltraLabel21.Location = New System.Drawing.Point(19, 35)
        UltraLabel21.Name = "UltraLabel21"
        UltraLabel21.Size = New System.Drawing.Size(369, 99)
        UltraLabel21.TabIndex = 1
        UltraLabel21.Text = resources.GetString("UltraLabel21.Text")
        '
        'UltraLabel26
        '
        Appearance39.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance39.TextVAlignAsString = "Middle"
        UltraLabel26.Appearance = Appearance39
        UltraLabel26.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance40.BorderColor = System.Drawing.Color.Blue
        Appearance40.FontData.BoldAsString = "True"
        UltraLabel26.HotTrackAppearance = Appearance40
        UltraLabel26.Location = New System.Drawing.Point(19, 149)
        UltraLabel26.Name = "UltraLabel26"
        UltraLabel26.Size = New System.Drawing.Size(369, 28)
        UltraLabel26.TabIndex = 5
        UltraLabel26.Text = "Current License Count:"
        '
        'UltraLabel25
        '
        Appearance53.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance53.TextVAlignAsString = "Middle"
        UltraLabel25.Appearance = Appearance53
        UltraLabel25.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance58.BorderColor = System.Drawing.Color.Blue
        Appearance58.FontData.BoldAsString = "True"
        UltraLabel25.HotTrackAppearance = Appearance58
        UltraLabel25.Location = New System.Drawing.Point(19, 118)
        UltraLabel25.Name = "UltraLabel25"
        UltraLabel25.Size = New System.Drawing.Size(369, 28)
        UltraLabel25.TabIndex = 3
        UltraLabel25.Text = "Quantity Imported:"
        '
        'UltraLabel24
        '
        Appearance14.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance14.TextVAlignAsString = "Middle"
        UltraLabel24.Appearance = Appearance14
        UltraLabel24.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance54.BorderColor = System.Drawing.Color.Blue
        Appearance54.FontData.BoldAsString = "True"
        UltraLabel24.HotTrackAppearance = Appearance54
        UltraLabel24.Location = New System.Drawing.Point(19, 87)
        UltraLabel24.Name = "UltraLabel24"
        UltraLabel24.Size = New System.Drawing.Size(369, 28)
        UltraLabel24.TabIndex = 1
        UltraLabel24.Text = "Quantity before import:"
        '
        'UltraLabel23
        '
        Appearance55.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance55.TextVAlignAsString = "Middle"
        UltraLabel23.Appearance = Appearance55
        UltraLabel23.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance56.BorderColor = System.Drawing.Color.Blue
        Appearance56.FontData.BoldAsString = "True"
        UltraLabel23.HotTrackAppearance = Appearance56
        UltraLabel23.Location = New System.Drawing.Point(19, 39)
        UltraLabel23.Name = "UltraLabel23"
        UltraLabel23.Size = New System.Drawing.Size(369, 28)
        UltraLabel23.TabIndex = 0
        UltraLabel23.Text = "Licenses were successfully imported.  The summary below shows the results of the " & _
            "import."
        '
        'UltraLabel27
        '
        Appearance43.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance43.TextVAlignAsString = "Middle"
        UltraLabel27.Appearance = Appearance43
        UltraLabel27.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance57.BorderColor = System.Drawing.Color.Blue
        Appearance57.FontData.BoldAsString = "True"
        UltraLabel27.HotTrackAppearance = Appearance57
        UltraLabel27.Location = New System.Drawing.Point(19, 48)
        UltraLabel27.Name = "UltraLabel27"
        UltraLabel27.Size = New System.Drawing.Size(369, 28)
        UltraLabel27.TabIndex = 0
        UltraLabel27.Text = "The import of licenses failed!  The specific reason appears below."
        '
        'UltraLabel29
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance1.TextVAlignAsString = "Middle"
        UltraLabel29.Appearance = Appearance1
        UltraLabel29.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance2.BorderColor = System.Drawing.Color.Blue
        Appearance2.FontData.BoldAsString = "True"
        UltraLabel29.HotTrackAppearance = Appearance2
        UltraLabel29.Location = New System.Drawing.Point(19, 194)
        UltraLabel29.Name = "UltraLabel29"
        UltraLabel29.Size = New System.Drawing.Size(369, 28)
        UltraLabel29.TabIndex = 10
        UltraLabel29.Text = "License Quantity:"
        '
        'UltraLabel30
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance3.TextVAlignAsString = "Middle"
        UltraLabel30.Appearance = Appearance3
        UltraLabel30.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance5.BorderColor = System.Drawing.Color.Blue
        Appearance5.FontData.BoldAsString = "True"
        UltraLabel30.HotTrackAppearance = Appearance5
        UltraLabel30.Location = New System.Drawing.Point(19, 163)
        UltraLabel30.Name = "UltraLabel30"
        UltraLabel30.Size = New System.Drawing.Size(369, 28)
        UltraLabel30.TabIndex = 8
        UltraLabel30.Text = "Phone Number:"
        '
        'UltraLabel31
        '
        Appearance8.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance8.TextVAlignAsString = "Middle"
        UltraLabel31.Appearance = Appearance8
        UltraLabel31.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance59.BorderColor = System.Drawing.Color.Blue
        Appearance59.FontData.BoldAsString = "True"
        UltraLabel31.HotTrackAppearance = Appearance59
        UltraLabel31.Location = New System.Drawing.Point(19, 39)
        UltraLabel31.Name = "UltraLabel31"
        UltraLabel31.Size = New System.Drawing.Size(369, 28)
        UltraLabel31.TabIndex = 0
        UltraLabel31.Text = "First Name:"
        '
        'UltraLabel33
        '
        Appearance60.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance60.TextVAlignAsString = "Middle"
        UltraLabel33.Appearance = Appearance60
        UltraLabel33.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance61.BorderColor = System.Drawing.Color.Blue
        Appearance61.FontData.BoldAsString = "True"
        UltraLabel33.HotTrackAppearance = Appearance61
        UltraLabel33.Location = New System.Drawing.Point(19, 132)
        UltraLabel33.Name = "UltraLabel33"
        UltraLabel33.Size = New System.Drawing.Size(369, 28)
        UltraLabel33.TabIndex = 6
        UltraLabel33.Text = "EMail Address:"
        '
        'UltraLabel34
        '
        Appearance62.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance62.TextVAlignAsString = "Middle"
        UltraLabel34.Appearance = Appearance62
        UltraLabel34.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance64.BorderColor = System.Drawing.Color.Blue
        Appearance64.FontData.BoldAsString = "True"
        UltraLabel34.HotTrackAppearance = Appearance64
        UltraLabel34.Location = New System.Drawing.Point(19, 101)
        UltraLabel34.Name = "UltraLabel34"
        UltraLabel34.Size = New System.Drawing.Size(369, 28)
        UltraLabel34.TabIndex = 4
        UltraLabel34.Text = "Company Name:"
        '
        'UltraLabel32
        '
        Appearance65.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance65.TextVAlignAsString = "Middle"
        UltraLabel32.Appearance = Appearance65
        UltraLabel32.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance67.BorderColor = System.Drawing.Color.Blue
        Appearance67.FontData.BoldAsString = "True"
        UltraLabel32.HotTrackAppearance = Appearance67
        UltraLabel32.Location = New System.Drawing.Point(19, 70)
        UltraLabel32.Name = "UltraLabel32"
        UltraLabel32.Size = New System.Drawing.Size(369, 28)
        UltraLabel32.TabIndex = 2
        UltraLabel32.Text = "Last Name:"
        '
        'tabpageTaskSelection
        '
        Me.tabpageTaskSelection.Controls.Add(Me.Header1)
        Me.tabpageTaskSelection.Controls.Add(Me.taskpanelLicensing)
        Me.tabpageTaskSelection.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageTaskSelection.Name = "tabpageTaskSelection"
        Me.tabpageTaskSelection.Size = New System.Drawing.Size(626, 401)
        '
        'Header1
        '
        Me.Header1.BackColor = System.Drawing.Color.Transparent
        Me.Header1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Header1.Image = Nothing
        Me.Header1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Header1.Location = New System.Drawing.Point(0, 0)
        Me.Header1.Name = "Header1"
        Me.Header1.Size = New System.Drawing.Size(626, 34)
        HeaderBorderStyle5.Width = 3
        Header_Appearance.BorderBottom = HeaderBorderStyle5
        HeaderBorderStyle8.FadeColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(245, Byte), Integer))
        HeaderBorderStyle8.LineColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(245, Byte), Integer))
        HeaderBorderStyle8.Width = 0
        Header_Appearance.BorderLeft = HeaderBorderStyle8
        HeaderBorderStyle9.FadeColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(245, Byte), Integer))
        HeaderBorderStyle9.LineColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        HeaderBorderStyle9.Width = 0
        Header_Appearance.BorderRight = HeaderBorderStyle9
        HeaderBorderStyle10.FadeColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(245, Byte), Integer))
        HeaderBorderStyle10.LineColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        HeaderBorderStyle10.Width = 0
        Header_Appearance.BorderTop = HeaderBorderStyle10
        Header_Appearance.Font = New System.Drawing.Font("Verdana", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Header1.Style = Header_Appearance
        Me.Header1.TabIndex = 0
        Me.Header1.Text = "Choose a licensing task from the options below"
        Me.Header1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'taskpanelLicensing
        '
        Me.taskpanelLicensing.Collapsable = False
        Me.taskpanelLicensing.HeaderImage = My.Resources.Resources.cubes
        Me.taskpanelLicensing.Items.AddRange(New PureComponents.EntrySet.Controls.TaskPanelItem() {Me.taskRequest, Me.taskInstallLicense, Me.taskSpliter1, Me.TaskExportToCloud, Me.TaskImportFromCloud, Me.TaskPanelItem3, Me.taskExport, Me.taskImport, Me.taskSpliter2, Me.taskView, Me.TaskPanelItem4})
        Me.taskpanelLicensing.Location = New System.Drawing.Point(140, 53)
        Me.taskpanelLicensing.Name = "taskpanelLicensing"
        Me.taskpanelLicensing.Size = New System.Drawing.Size(346, 271)
        Panel_HeaderAppearance.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Panel_HeaderAppearance.TextIndent = 36
        Panel_Appearance.HeaderStyle = Panel_HeaderAppearance
        Panel_PanelAppearance.DescriptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Panel_PanelAppearance.DescriptonColor = System.Drawing.Color.FromArgb(CType(CType(89, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(89, Byte), Integer))
        Panel_PanelAppearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Panel_Appearance.PanelStyle = Panel_PanelAppearance
        Me.taskpanelLicensing.Style = Panel_Appearance
        Me.taskpanelLicensing.TabIndex = 1
        Me.taskpanelLicensing.Text = "Licensing Tasks"
        '
        'taskRequest
        '
        Me.taskRequest.Description = "Create a request for licenses to be sent to your sales rep."
        Me.taskRequest.Image = My.Resources.Resources.at
        Me.taskRequest.Text = "Generate License Request"
        '
        'taskInstallLicense
        '
        Me.taskInstallLicense.Description = "Install a license file on this workstation"
        Me.taskInstallLicense.Image = My.Resources.Resources.key1_add
        Me.taskInstallLicense.Text = "Install License File"
        '
        'TaskExportToCloud
        '
        Me.TaskExportToCloud.Description = "Export licenses to the Ellerix cloud"
        Me.TaskExportToCloud.Image = My.Resources.Resources.Synaptic21
        Me.TaskExportToCloud.Text = "Export Licenses to cloud  (Requires Internet)"
        '
        'TaskImportFromCloud
        '
        Me.TaskImportFromCloud.Description = "Import licenses exported to the Ellerix cloud"
        Me.TaskImportFromCloud.Image = My.Resources.Resources.Synaptic11
        Me.TaskImportFromCloud.Text = "Import licenses from cloud  (Requires Internet)"
        '
        'taskExport
        '
        Me.taskExport.Description = "Export one or more licenses to a requesting workstation"
        Me.taskExport.Image = My.Resources.Resources.export1
        Me.taskExport.Text = "Export Licenses (File Based)"
        '
        'taskImport
        '
        Me.taskImport.Description = "Request or Import licenses from another workstation"
        Me.taskImport.Image = My.Resources.Resources.import1
        Me.taskImport.Text = "Request/Import Licenses (File Based)"
        '
        'taskView
        '
        Me.taskView.Description = "View current licensing information for this workstation"
        Me.taskView.Image = My.Resources.Resources.view
        Me.taskView.Text = "View License Info"
        '
        'btnReturn
        '
        Me.btnReturn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance63.Image = My.Resources.Resources.arrow_left_green
        Me.btnReturn.Appearance = Appearance63
        Me.btnReturn.AutoSize = True
        Me.btnReturn.Location = New System.Drawing.Point(12, 363)
        Me.btnReturn.Name = "btnReturn"
        Me.btnReturn.Size = New System.Drawing.Size(130, 26)
        Me.btnReturn.TabIndex = 1
        Me.btnReturn.Text = "&Return to start page"
        Me.btnReturn.Visible = False
        '
        'tabpageRequesterInformation
        '
        Me.tabpageRequesterInformation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabpageRequesterInformation.Controls.Add(Me.btnGenerateRequest)
        Me.tabpageRequesterInformation.Controls.Add(Me.Grouper1)
        Me.tabpageRequesterInformation.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageRequesterInformation.Name = "tabpageRequesterInformation"
        Me.tabpageRequesterInformation.Size = New System.Drawing.Size(626, 401)
        '
        'btnGenerateRequest
        '
        Appearance66.Image = CType(resources.GetObject("Appearance66.Image"), Object)
        Me.btnGenerateRequest.Appearance = Appearance66
        Me.btnGenerateRequest.AutoSize = True
        Me.btnGenerateRequest.Location = New System.Drawing.Point(376, 363)
        Me.btnGenerateRequest.Name = "btnGenerateRequest"
        Me.btnGenerateRequest.Size = New System.Drawing.Size(153, 26)
        Me.btnGenerateRequest.TabIndex = 1
        Me.btnGenerateRequest.Text = "&Generate Request Code"
        '
        'Grouper1
        '
        Me.Grouper1.BackgroundColor = System.Drawing.Color.White
        Me.Grouper1.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper1.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper1.BorderColor = System.Drawing.Color.Navy
        Me.Grouper1.BorderThickness = 1.0!
        Me.Grouper1.Controls.Add(Me.txtMachineID)
        Me.Grouper1.Controls.Add(UltraLabel6)
        Me.Grouper1.Controls.Add(Me.txtPhoneNumber)
        Me.Grouper1.Controls.Add(UltraLabel5)
        Me.Grouper1.Controls.Add(Me.txtEmailAddress)
        Me.Grouper1.Controls.Add(UltraLabel4)
        Me.Grouper1.Controls.Add(Me.txtCompanyName)
        Me.Grouper1.Controls.Add(UltraLabel3)
        Me.Grouper1.Controls.Add(Me.txtLastName)
        Me.Grouper1.Controls.Add(UltraLabel2)
        Me.Grouper1.Controls.Add(Me.txtFirstName)
        Me.Grouper1.Controls.Add(UltraLabel1)
        Me.Grouper1.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper1.GroupImage = My.Resources.Resources.form_blue
        Me.Grouper1.GroupTitle = "Requester Information"
        Me.Grouper1.Location = New System.Drawing.Point(109, 81)
        Me.Grouper1.Name = "Grouper1"
        Me.Grouper1.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper1.PaintGroupBox = True
        Me.Grouper1.RoundCorners = 15
        Me.Grouper1.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper1.ShadowControl = True
        Me.Grouper1.ShadowThickness = 3
        Me.Grouper1.Size = New System.Drawing.Size(407, 250)
        Me.Grouper1.TabIndex = 0
        '
        'txtMachineID
        '
        Me.txtMachineID.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtMachineID.Location = New System.Drawing.Point(144, 201)
        Me.txtMachineID.Name = "txtMachineID"
        Me.txtMachineID.ReadOnly = True
        Me.txtMachineID.Size = New System.Drawing.Size(240, 21)
        Me.txtMachineID.TabIndex = 11
        '
        'txtPhoneNumber
        '
        Me.txtPhoneNumber.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtPhoneNumber.Location = New System.Drawing.Point(144, 170)
        Me.txtPhoneNumber.Name = "txtPhoneNumber"
        Me.txtPhoneNumber.Size = New System.Drawing.Size(240, 21)
        Me.txtPhoneNumber.TabIndex = 9
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtEmailAddress.Location = New System.Drawing.Point(144, 139)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.NullText = "<email address to deliver license to>"
        Me.txtEmailAddress.Size = New System.Drawing.Size(240, 21)
        Me.txtEmailAddress.TabIndex = 7
        '
        'txtCompanyName
        '
        Me.txtCompanyName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtCompanyName.Location = New System.Drawing.Point(144, 108)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(240, 21)
        Me.txtCompanyName.TabIndex = 5
        '
        'txtLastName
        '
        Me.txtLastName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLastName.Location = New System.Drawing.Point(144, 77)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(240, 21)
        Me.txtLastName.TabIndex = 3
        '
        'txtFirstName
        '
        Me.txtFirstName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtFirstName.Location = New System.Drawing.Point(144, 46)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(240, 21)
        Me.txtFirstName.TabIndex = 1
        '
        'tabpageSendRequest
        '
        Me.tabpageSendRequest.Controls.Add(Me.Grouper2)
        Me.tabpageSendRequest.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageSendRequest.Name = "tabpageSendRequest"
        Me.tabpageSendRequest.Size = New System.Drawing.Size(626, 401)
        '
        'Grouper2
        '
        Me.Grouper2.BackgroundColor = System.Drawing.Color.White
        Me.Grouper2.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper2.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper2.BorderColor = System.Drawing.Color.Navy
        Me.Grouper2.BorderThickness = 1.0!
        Me.Grouper2.Controls.Add(Me.SendViaClound)
        Me.Grouper2.Controls.Add(Me.lblCloudStatus)
        Me.Grouper2.Controls.Add(Me.UltraLabel9)
        Me.Grouper2.Controls.Add(Me.linkCopyRequest)
        Me.Grouper2.Controls.Add(Me.linkCreateRequestFile)
        Me.Grouper2.Controls.Add(Me.txtRequestData)
        Me.Grouper2.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper2.GroupImage = My.Resources.Resources.mail_forward
        Me.Grouper2.GroupTitle = "Send Request"
        Me.Grouper2.Location = New System.Drawing.Point(110, 75)
        Me.Grouper2.Name = "Grouper2"
        Me.Grouper2.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper2.PaintGroupBox = True
        Me.Grouper2.RoundCorners = 15
        Me.Grouper2.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper2.ShadowControl = True
        Me.Grouper2.ShadowThickness = 3
        Me.Grouper2.Size = New System.Drawing.Size(407, 237)
        Me.Grouper2.TabIndex = 0
        '
        'SendViaClound
        '
        Appearance4.Cursor = System.Windows.Forms.Cursors.Hand
        Appearance4.FontData.UnderlineAsString = "True"
        Appearance4.ForeColor = System.Drawing.Color.DarkBlue
        Me.SendViaClound.Appearance = Appearance4
        Me.SendViaClound.AutoSize = True
        Me.SendViaClound.Enabled = False
        Appearance68.ForeColor = System.Drawing.Color.Blue
        Me.SendViaClound.HotTrackAppearance = Appearance68
        Me.SendViaClound.Location = New System.Drawing.Point(18, 94)
        Me.SendViaClound.Name = "SendViaClound"
        Me.SendViaClound.Size = New System.Drawing.Size(256, 14)
        Me.SendViaClound.TabIndex = 6
        Me.SendViaClound.Text = "Click here to send request to Ellerix via the cloud"
        '
        'lblCloudStatus
        '
        Me.lblCloudStatus.AutoSize = True
        Me.lblCloudStatus.Location = New System.Drawing.Point(18, 75)
        Me.lblCloudStatus.Name = "lblCloudStatus"
        Me.lblCloudStatus.Size = New System.Drawing.Size(145, 13)
        Me.lblCloudStatus.TabIndex = 5
        Me.lblCloudStatus.Text = "Ellerix Cloud Status: OnLine"
        '
        'UltraLabel9
        '
        Me.UltraLabel9.Location = New System.Drawing.Point(18, 36)
        Me.UltraLabel9.Name = "UltraLabel9"
        Me.UltraLabel9.Size = New System.Drawing.Size(366, 27)
        Me.UltraLabel9.TabIndex = 0
        Me.UltraLabel9.Text = "Please save your license request. The License request needs to be delivered to yo" & _
            "ur sales representative or to {0}"
        '
        'linkCopyRequest
        '
        Appearance69.Cursor = System.Windows.Forms.Cursors.Hand
        Appearance69.FontData.UnderlineAsString = "True"
        Appearance69.ForeColor = System.Drawing.Color.DarkBlue
        Me.linkCopyRequest.Appearance = Appearance69
        Me.linkCopyRequest.AutoSize = True
        Appearance70.ForeColor = System.Drawing.Color.Blue
        Me.linkCopyRequest.HotTrackAppearance = Appearance70
        Me.linkCopyRequest.Location = New System.Drawing.Point(18, 185)
        Me.linkCopyRequest.Name = "linkCopyRequest"
        Me.linkCopyRequest.Size = New System.Drawing.Size(261, 14)
        Me.linkCopyRequest.TabIndex = 4
        Me.linkCopyRequest.Text = "Click here to copy the request code to the clipboard"
        Me.linkCopyRequest.Visible = False
        '
        'linkCreateRequestFile
        '
        Appearance71.Cursor = System.Windows.Forms.Cursors.Hand
        Appearance71.FontData.UnderlineAsString = "True"
        Appearance71.ForeColor = System.Drawing.Color.DarkBlue
        Appearance71.TextHAlignAsString = "Left"
        Me.linkCreateRequestFile.Appearance = Appearance71
        Appearance72.ForeColor = System.Drawing.Color.Blue
        Me.linkCreateRequestFile.HotTrackAppearance = Appearance72
        Me.linkCreateRequestFile.Location = New System.Drawing.Point(18, 118)
        Me.linkCreateRequestFile.Name = "linkCreateRequestFile"
        Me.linkCreateRequestFile.Size = New System.Drawing.Size(365, 27)
        Me.linkCreateRequestFile.TabIndex = 3
        Me.linkCreateRequestFile.Text = "Click here to save the license request. The saved file should then be sent to you" & _
            "r sales representative via email"
        '
        'txtRequestData
        '
        Me.txtRequestData.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtRequestData.Location = New System.Drawing.Point(337, 162)
        Me.txtRequestData.Multiline = True
        Me.txtRequestData.Name = "txtRequestData"
        Me.txtRequestData.ReadOnly = True
        Me.txtRequestData.Size = New System.Drawing.Size(34, 27)
        Me.txtRequestData.TabIndex = 2
        Me.txtRequestData.Visible = False
        Me.txtRequestData.WordWrap = False
        '
        'tabpageInstallLicense
        '
        Me.tabpageInstallLicense.Controls.Add(Me.btnInstallLicense)
        Me.tabpageInstallLicense.Controls.Add(Me.Grouper3)
        Me.tabpageInstallLicense.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageInstallLicense.Name = "tabpageInstallLicense"
        Me.tabpageInstallLicense.Size = New System.Drawing.Size(626, 401)
        '
        'btnInstallLicense
        '
        Appearance73.Image = CType(resources.GetObject("Appearance73.Image"), Object)
        Me.btnInstallLicense.Appearance = Appearance73
        Me.btnInstallLicense.AutoSize = True
        Me.btnInstallLicense.Enabled = False
        Me.btnInstallLicense.Location = New System.Drawing.Point(392, 363)
        Me.btnInstallLicense.Name = "btnInstallLicense"
        Me.btnInstallLicense.Size = New System.Drawing.Size(127, 26)
        Me.btnInstallLicense.TabIndex = 1
        Me.btnInstallLicense.Text = "&Install This License"
        '
        'Grouper3
        '
        Me.Grouper3.BackgroundColor = System.Drawing.Color.White
        Me.Grouper3.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper3.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper3.BorderColor = System.Drawing.Color.Navy
        Me.Grouper3.BorderThickness = 1.0!
        Me.Grouper3.Controls.Add(Me.txtLicenseCount)
        Me.Grouper3.Controls.Add(UltraLabel17)
        Me.Grouper3.Controls.Add(Me.txtLicensePhone)
        Me.Grouper3.Controls.Add(Me.txtLicenseFirstName)
        Me.Grouper3.Controls.Add(UltraLabel16)
        Me.Grouper3.Controls.Add(UltraLabel18)
        Me.Grouper3.Controls.Add(UltraLabel11)
        Me.Grouper3.Controls.Add(Me.txtLicenseEmail)
        Me.Grouper3.Controls.Add(UltraLabel15)
        Me.Grouper3.Controls.Add(Me.txtLicenseLastName)
        Me.Grouper3.Controls.Add(Me.txtLicenseCompanyName)
        Me.Grouper3.Controls.Add(UltraLabel14)
        Me.Grouper3.Controls.Add(Me.txtLicenseFile)
        Me.Grouper3.Controls.Add(UltraLabel10)
        Me.Grouper3.Controls.Add(UltraLabel13)
        Me.Grouper3.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper3.GroupImage = My.Resources.Resources.document_view
        Me.Grouper3.GroupTitle = "Locate License File"
        Me.Grouper3.Location = New System.Drawing.Point(110, 30)
        Me.Grouper3.Name = "Grouper3"
        Me.Grouper3.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper3.PaintGroupBox = True
        Me.Grouper3.RoundCorners = 15
        Me.Grouper3.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper3.ShadowControl = True
        Me.Grouper3.ShadowThickness = 3
        Me.Grouper3.Size = New System.Drawing.Size(407, 313)
        Me.Grouper3.TabIndex = 0
        '
        'txtLicenseCount
        '
        Me.txtLicenseCount.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicenseCount.Location = New System.Drawing.Point(144, 268)
        Me.txtLicenseCount.Name = "txtLicenseCount"
        Me.txtLicenseCount.ReadOnly = True
        Me.txtLicenseCount.Size = New System.Drawing.Size(240, 21)
        Me.txtLicenseCount.TabIndex = 14
        '
        'txtLicensePhone
        '
        Me.txtLicensePhone.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicensePhone.Location = New System.Drawing.Point(144, 237)
        Me.txtLicensePhone.Name = "txtLicensePhone"
        Me.txtLicensePhone.ReadOnly = True
        Me.txtLicensePhone.Size = New System.Drawing.Size(240, 21)
        Me.txtLicensePhone.TabIndex = 12
        '
        'txtLicenseFirstName
        '
        Me.txtLicenseFirstName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicenseFirstName.Location = New System.Drawing.Point(144, 113)
        Me.txtLicenseFirstName.Name = "txtLicenseFirstName"
        Me.txtLicenseFirstName.ReadOnly = True
        Me.txtLicenseFirstName.Size = New System.Drawing.Size(240, 21)
        Me.txtLicenseFirstName.TabIndex = 4
        '
        'txtLicenseEmail
        '
        Me.txtLicenseEmail.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicenseEmail.Location = New System.Drawing.Point(144, 206)
        Me.txtLicenseEmail.Name = "txtLicenseEmail"
        Me.txtLicenseEmail.ReadOnly = True
        Me.txtLicenseEmail.Size = New System.Drawing.Size(240, 21)
        Me.txtLicenseEmail.TabIndex = 10
        '
        'txtLicenseLastName
        '
        Me.txtLicenseLastName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicenseLastName.Location = New System.Drawing.Point(144, 144)
        Me.txtLicenseLastName.Name = "txtLicenseLastName"
        Me.txtLicenseLastName.ReadOnly = True
        Me.txtLicenseLastName.Size = New System.Drawing.Size(240, 21)
        Me.txtLicenseLastName.TabIndex = 6
        '
        'txtLicenseCompanyName
        '
        Me.txtLicenseCompanyName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicenseCompanyName.Location = New System.Drawing.Point(144, 175)
        Me.txtLicenseCompanyName.Name = "txtLicenseCompanyName"
        Me.txtLicenseCompanyName.ReadOnly = True
        Me.txtLicenseCompanyName.Size = New System.Drawing.Size(240, 21)
        Me.txtLicenseCompanyName.TabIndex = 8
        '
        'txtLicenseFile
        '
        Appearance77.Image = My.Resources.Resources.folder_view
        EditorButton1.Appearance = Appearance77
        EditorButton1.Key = "browse"
        Me.txtLicenseFile.ButtonsRight.Add(EditorButton1)
        Me.txtLicenseFile.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtLicenseFile.Location = New System.Drawing.Point(144, 45)
        Me.txtLicenseFile.Name = "txtLicenseFile"
        Me.txtLicenseFile.Size = New System.Drawing.Size(240, 21)
        Me.txtLicenseFile.TabIndex = 1
        '
        'tabpageGenerateTransferRequest
        '
        Me.tabpageGenerateTransferRequest.Controls.Add(Me.btnGenerateTransfreRequest)
        Me.tabpageGenerateTransferRequest.Controls.Add(Me.Grouper4)
        Me.tabpageGenerateTransferRequest.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageGenerateTransferRequest.Name = "tabpageGenerateTransferRequest"
        Me.tabpageGenerateTransferRequest.Size = New System.Drawing.Size(626, 401)
        '
        'btnGenerateTransfreRequest
        '
        Appearance75.Image = CType(resources.GetObject("Appearance75.Image"), Object)
        Me.btnGenerateTransfreRequest.Appearance = Appearance75
        Me.btnGenerateTransfreRequest.AutoSize = True
        Me.btnGenerateTransfreRequest.Enabled = False
        Me.btnGenerateTransfreRequest.Location = New System.Drawing.Point(377, 363)
        Me.btnGenerateTransfreRequest.Name = "btnGenerateTransfreRequest"
        Me.btnGenerateTransfreRequest.Size = New System.Drawing.Size(144, 26)
        Me.btnGenerateTransfreRequest.TabIndex = 1
        Me.btnGenerateTransfreRequest.Text = "&Generate Request File"
        '
        'Grouper4
        '
        Me.Grouper4.BackgroundColor = System.Drawing.Color.White
        Me.Grouper4.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper4.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper4.BorderColor = System.Drawing.Color.Navy
        Me.Grouper4.BorderThickness = 1.0!
        Me.Grouper4.Controls.Add(Me.txtTransferRequestFile)
        Me.Grouper4.Controls.Add(UltraLabel20)
        Me.Grouper4.Controls.Add(UltraLabel19)
        Me.Grouper4.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper4.GroupImage = My.Resources.Resources.data_information
        Me.Grouper4.GroupTitle = "Generate a transfer request file"
        Me.Grouper4.Location = New System.Drawing.Point(110, 114)
        Me.Grouper4.Name = "Grouper4"
        Me.Grouper4.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper4.PaintGroupBox = True
        Me.Grouper4.RoundCorners = 15
        Me.Grouper4.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper4.ShadowControl = True
        Me.Grouper4.ShadowThickness = 3
        Me.Grouper4.Size = New System.Drawing.Size(407, 173)
        Me.Grouper4.TabIndex = 0
        '
        'txtTransferRequestFile
        '
        Appearance86.Image = My.Resources.Resources.folder_view
        EditorButton2.Appearance = Appearance86
        Me.txtTransferRequestFile.ButtonsRight.Add(EditorButton2)
        Me.txtTransferRequestFile.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtTransferRequestFile.Location = New System.Drawing.Point(144, 125)
        Me.txtTransferRequestFile.Name = "txtTransferRequestFile"
        Me.txtTransferRequestFile.Size = New System.Drawing.Size(240, 21)
        Me.txtTransferRequestFile.TabIndex = 2
        '
        'tabpageTransferPending
        '
        Me.tabpageTransferPending.Controls.Add(Me.lblPendingTransferMessage)
        Me.tabpageTransferPending.Controls.Add(Me.Grouper5)
        Me.tabpageTransferPending.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageTransferPending.Name = "tabpageTransferPending"
        Me.tabpageTransferPending.Size = New System.Drawing.Size(626, 401)
        '
        'lblPendingTransferMessage
        '
        Appearance88.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance88.ForeColor = System.Drawing.Color.Red
        Appearance88.TextVAlignAsString = "Middle"
        Me.lblPendingTransferMessage.Appearance = Appearance88
        Me.lblPendingTransferMessage.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance89.BorderColor = System.Drawing.Color.Blue
        Appearance89.FontData.BoldAsString = "True"
        Me.lblPendingTransferMessage.HotTrackAppearance = Appearance89
        Me.lblPendingTransferMessage.Location = New System.Drawing.Point(110, 331)
        Me.lblPendingTransferMessage.Name = "lblPendingTransferMessage"
        Me.lblPendingTransferMessage.Size = New System.Drawing.Size(407, 26)
        Me.lblPendingTransferMessage.TabIndex = 1
        Me.lblPendingTransferMessage.Visible = False
        '
        'Grouper5
        '
        Me.Grouper5.BackgroundColor = System.Drawing.Color.White
        Me.Grouper5.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper5.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper5.BorderColor = System.Drawing.Color.Navy
        Me.Grouper5.BorderThickness = 1.0!
        Me.Grouper5.Controls.Add(Me.lblCancelTransferNotice)
        Me.Grouper5.Controls.Add(Me.btnImportLicenses)
        Me.Grouper5.Controls.Add(Me.btnCancelPendingRequest)
        Me.Grouper5.Controls.Add(UltraLabel21)
        Me.Grouper5.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper5.GroupImage = My.Resources.Resources.information
        Me.Grouper5.GroupTitle = "Request Pending"
        Me.Grouper5.Location = New System.Drawing.Point(110, 75)
        Me.Grouper5.Name = "Grouper5"
        Me.Grouper5.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper5.PaintGroupBox = True
        Me.Grouper5.RoundCorners = 15
        Me.Grouper5.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper5.ShadowControl = True
        Me.Grouper5.ShadowThickness = 3
        Me.Grouper5.Size = New System.Drawing.Size(407, 250)
        Me.Grouper5.TabIndex = 0
        '
        'lblCancelTransferNotice
        '
        Appearance90.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance90.ForeColor = System.Drawing.Color.Red
        Appearance90.TextVAlignAsString = "Middle"
        Me.lblCancelTransferNotice.Appearance = Appearance90
        Me.lblCancelTransferNotice.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance91.BorderColor = System.Drawing.Color.Blue
        Appearance91.FontData.BoldAsString = "True"
        Me.lblCancelTransferNotice.HotTrackAppearance = Appearance91
        Me.lblCancelTransferNotice.Location = New System.Drawing.Point(19, 35)
        Me.lblCancelTransferNotice.Name = "lblCancelTransferNotice"
        Me.lblCancelTransferNotice.Size = New System.Drawing.Size(369, 99)
        Me.lblCancelTransferNotice.TabIndex = 0
        Me.lblCancelTransferNotice.Text = resources.GetString("lblCancelTransferNotice.Text")
        Me.lblCancelTransferNotice.Visible = False
        '
        'btnImportLicenses
        '
        Appearance92.Image = My.Resources.Resources.import1
        Me.btnImportLicenses.Appearance = Appearance92
        Me.btnImportLicenses.Location = New System.Drawing.Point(100, 146)
        Me.btnImportLicenses.Name = "btnImportLicenses"
        Me.btnImportLicenses.Size = New System.Drawing.Size(209, 39)
        Me.btnImportLicenses.TabIndex = 2
        Me.btnImportLicenses.Text = "&Import Licenses from an export file"
        '
        'btnCancelPendingRequest
        '
        Appearance93.Image = My.Resources.Resources.delete2
        Me.btnCancelPendingRequest.Appearance = Appearance93
        Me.btnCancelPendingRequest.Location = New System.Drawing.Point(99, 189)
        Me.btnCancelPendingRequest.Name = "btnCancelPendingRequest"
        Me.btnCancelPendingRequest.Size = New System.Drawing.Size(209, 39)
        Me.btnCancelPendingRequest.TabIndex = 3
        Me.btnCancelPendingRequest.Text = "&Cancel the pending transfer request"
        '
        'tabpageImportSuccess
        '
        Me.tabpageImportSuccess.Controls.Add(Me.Grouper6)
        Me.tabpageImportSuccess.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageImportSuccess.Name = "tabpageImportSuccess"
        Me.tabpageImportSuccess.Size = New System.Drawing.Size(626, 401)
        '
        'Grouper6
        '
        Me.Grouper6.BackgroundColor = System.Drawing.Color.White
        Me.Grouper6.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper6.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper6.BorderColor = System.Drawing.Color.Navy
        Me.Grouper6.BorderThickness = 1.0!
        Me.Grouper6.Controls.Add(Me.txtCurrentLicenseCount)
        Me.Grouper6.Controls.Add(UltraLabel26)
        Me.Grouper6.Controls.Add(Me.txtQuantityImported)
        Me.Grouper6.Controls.Add(UltraLabel25)
        Me.Grouper6.Controls.Add(Me.txtQuantityBefore)
        Me.Grouper6.Controls.Add(UltraLabel24)
        Me.Grouper6.Controls.Add(UltraLabel23)
        Me.Grouper6.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper6.GroupImage = My.Resources.Resources.check
        Me.Grouper6.GroupTitle = "License Import Succeeded"
        Me.Grouper6.Location = New System.Drawing.Point(110, 75)
        Me.Grouper6.Name = "Grouper6"
        Me.Grouper6.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper6.PaintGroupBox = True
        Me.Grouper6.RoundCorners = 15
        Me.Grouper6.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper6.ShadowControl = True
        Me.Grouper6.ShadowThickness = 3
        Me.Grouper6.Size = New System.Drawing.Size(407, 204)
        Me.Grouper6.TabIndex = 0
        '
        'txtCurrentLicenseCount
        '
        Me.txtCurrentLicenseCount.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtCurrentLicenseCount.Location = New System.Drawing.Point(145, 152)
        Me.txtCurrentLicenseCount.Name = "txtCurrentLicenseCount"
        Me.txtCurrentLicenseCount.ReadOnly = True
        Me.txtCurrentLicenseCount.Size = New System.Drawing.Size(240, 21)
        Me.txtCurrentLicenseCount.TabIndex = 6
        '
        'txtQuantityImported
        '
        Me.txtQuantityImported.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtQuantityImported.Location = New System.Drawing.Point(145, 121)
        Me.txtQuantityImported.Name = "txtQuantityImported"
        Me.txtQuantityImported.ReadOnly = True
        Me.txtQuantityImported.Size = New System.Drawing.Size(240, 21)
        Me.txtQuantityImported.TabIndex = 4
        '
        'txtQuantityBefore
        '
        Me.txtQuantityBefore.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtQuantityBefore.Location = New System.Drawing.Point(145, 90)
        Me.txtQuantityBefore.Name = "txtQuantityBefore"
        Me.txtQuantityBefore.ReadOnly = True
        Me.txtQuantityBefore.Size = New System.Drawing.Size(240, 21)
        Me.txtQuantityBefore.TabIndex = 2
        '
        'tabpageImportFailed
        '
        Me.tabpageImportFailed.Controls.Add(Me.grpImportFailed)
        Me.tabpageImportFailed.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageImportFailed.Name = "tabpageImportFailed"
        Me.tabpageImportFailed.Size = New System.Drawing.Size(626, 401)
        '
        'grpImportFailed
        '
        Me.grpImportFailed.BackgroundColor = System.Drawing.Color.White
        Me.grpImportFailed.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.grpImportFailed.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.grpImportFailed.BorderColor = System.Drawing.Color.Navy
        Me.grpImportFailed.BorderThickness = 1.0!
        Me.grpImportFailed.Controls.Add(Me.lblImportFailedMessage)
        Me.grpImportFailed.Controls.Add(UltraLabel27)
        Me.grpImportFailed.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.grpImportFailed.GroupImage = My.Resources.Resources.warning
        Me.grpImportFailed.GroupTitle = "Import Failed!"
        Me.grpImportFailed.Location = New System.Drawing.Point(110, 75)
        Me.grpImportFailed.Name = "grpImportFailed"
        Me.grpImportFailed.Padding = New System.Windows.Forms.Padding(20)
        Me.grpImportFailed.PaintGroupBox = True
        Me.grpImportFailed.RoundCorners = 15
        Me.grpImportFailed.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.grpImportFailed.ShadowControl = True
        Me.grpImportFailed.ShadowThickness = 3
        Me.grpImportFailed.Size = New System.Drawing.Size(407, 250)
        Me.grpImportFailed.TabIndex = 0
        '
        'lblImportFailedMessage
        '
        Appearance94.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblImportFailedMessage.Appearance = Appearance94
        Me.lblImportFailedMessage.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance95.BorderColor = System.Drawing.Color.Blue
        Appearance95.FontData.BoldAsString = "True"
        Me.lblImportFailedMessage.HotTrackAppearance = Appearance95
        Me.lblImportFailedMessage.Location = New System.Drawing.Point(19, 98)
        Me.lblImportFailedMessage.Name = "lblImportFailedMessage"
        Me.lblImportFailedMessage.Size = New System.Drawing.Size(369, 129)
        Me.lblImportFailedMessage.TabIndex = 1
        Me.lblImportFailedMessage.Text = "License Could Not Be Imported:"
        '
        'tabpageLicenseView
        '
        Me.tabpageLicenseView.Controls.Add(Me.Label9)
        Me.tabpageLicenseView.Controls.Add(Me.lblInstalledSuccessfully)
        Me.tabpageLicenseView.Controls.Add(Me.Grouper8)
        Me.tabpageLicenseView.Controls.Add(Me.btnReturn)
        Me.tabpageLicenseView.Location = New System.Drawing.Point(0, 0)
        Me.tabpageLicenseView.Name = "tabpageLicenseView"
        Me.tabpageLicenseView.Size = New System.Drawing.Size(626, 401)
        '
        'lblInstalledSuccessfully
        '
        Appearance96.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance96.FontData.BoldAsString = "True"
        Appearance96.ForeColor = System.Drawing.Color.Red
        Appearance96.TextHAlignAsString = "Center"
        Appearance96.TextVAlignAsString = "Middle"
        Me.lblInstalledSuccessfully.Appearance = Appearance96
        Me.lblInstalledSuccessfully.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance97.BorderColor = System.Drawing.Color.Blue
        Appearance97.FontData.BoldAsString = "True"
        Me.lblInstalledSuccessfully.HotTrackAppearance = Appearance97
        Me.lblInstalledSuccessfully.Location = New System.Drawing.Point(110, 36)
        Me.lblInstalledSuccessfully.Name = "lblInstalledSuccessfully"
        Me.lblInstalledSuccessfully.Size = New System.Drawing.Size(407, 28)
        Me.lblInstalledSuccessfully.TabIndex = 0
        Me.lblInstalledSuccessfully.Text = "The License Installed Successfully!"
        Me.lblInstalledSuccessfully.Visible = False
        '
        'Grouper8
        '
        Me.Grouper8.BackgroundColor = System.Drawing.Color.White
        Me.Grouper8.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper8.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper8.BorderColor = System.Drawing.Color.Navy
        Me.Grouper8.BorderThickness = 1.0!
        Me.Grouper8.Controls.Add(Me.txtViewLicenseQuantity)
        Me.Grouper8.Controls.Add(UltraLabel29)
        Me.Grouper8.Controls.Add(Me.txtViewPhone)
        Me.Grouper8.Controls.Add(Me.txtViewFirstName)
        Me.Grouper8.Controls.Add(UltraLabel30)
        Me.Grouper8.Controls.Add(UltraLabel31)
        Me.Grouper8.Controls.Add(Me.txtViewEmail)
        Me.Grouper8.Controls.Add(UltraLabel33)
        Me.Grouper8.Controls.Add(Me.txtViewLastName)
        Me.Grouper8.Controls.Add(Me.txtViewCompanyName)
        Me.Grouper8.Controls.Add(UltraLabel34)
        Me.Grouper8.Controls.Add(UltraLabel32)
        Me.Grouper8.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper8.GroupImage = My.Resources.Resources.certificate_view
        Me.Grouper8.GroupTitle = "Viewing current license information"
        Me.Grouper8.Location = New System.Drawing.Point(110, 75)
        Me.Grouper8.Name = "Grouper8"
        Me.Grouper8.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper8.PaintGroupBox = True
        Me.Grouper8.RoundCorners = 15
        Me.Grouper8.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper8.ShadowControl = True
        Me.Grouper8.ShadowThickness = 3
        Me.Grouper8.Size = New System.Drawing.Size(407, 242)
        Me.Grouper8.TabIndex = 1
        '
        'txtViewLicenseQuantity
        '
        Me.txtViewLicenseQuantity.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtViewLicenseQuantity.Location = New System.Drawing.Point(145, 197)
        Me.txtViewLicenseQuantity.Name = "txtViewLicenseQuantity"
        Me.txtViewLicenseQuantity.ReadOnly = True
        Me.txtViewLicenseQuantity.Size = New System.Drawing.Size(240, 21)
        Me.txtViewLicenseQuantity.TabIndex = 11
        '
        'txtViewPhone
        '
        Me.txtViewPhone.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtViewPhone.Location = New System.Drawing.Point(145, 166)
        Me.txtViewPhone.Name = "txtViewPhone"
        Me.txtViewPhone.ReadOnly = True
        Me.txtViewPhone.Size = New System.Drawing.Size(240, 21)
        Me.txtViewPhone.TabIndex = 9
        '
        'txtViewFirstName
        '
        Me.txtViewFirstName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtViewFirstName.Location = New System.Drawing.Point(145, 42)
        Me.txtViewFirstName.Name = "txtViewFirstName"
        Me.txtViewFirstName.ReadOnly = True
        Me.txtViewFirstName.Size = New System.Drawing.Size(240, 21)
        Me.txtViewFirstName.TabIndex = 1
        '
        'txtViewEmail
        '
        Me.txtViewEmail.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtViewEmail.Location = New System.Drawing.Point(145, 135)
        Me.txtViewEmail.Name = "txtViewEmail"
        Me.txtViewEmail.ReadOnly = True
        Me.txtViewEmail.Size = New System.Drawing.Size(240, 21)
        Me.txtViewEmail.TabIndex = 7
        '
        'txtViewLastName
        '
        Me.txtViewLastName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtViewLastName.Location = New System.Drawing.Point(145, 73)
        Me.txtViewLastName.Name = "txtViewLastName"
        Me.txtViewLastName.ReadOnly = True
        Me.txtViewLastName.Size = New System.Drawing.Size(240, 21)
        Me.txtViewLastName.TabIndex = 3
        '
        'txtViewCompanyName
        '
        Me.txtViewCompanyName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtViewCompanyName.Location = New System.Drawing.Point(145, 104)
        Me.txtViewCompanyName.Name = "txtViewCompanyName"
        Me.txtViewCompanyName.ReadOnly = True
        Me.txtViewCompanyName.Size = New System.Drawing.Size(240, 21)
        Me.txtViewCompanyName.TabIndex = 5
        '
        'tabpageExportLicenses
        '
        Me.tabpageExportLicenses.Controls.Add(Me.btnExportNow)
        Me.tabpageExportLicenses.Controls.Add(UltraLabel35)
        Me.tabpageExportLicenses.Controls.Add(Me.Grouper9)
        Me.tabpageExportLicenses.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabpageExportLicenses.Name = "tabpageExportLicenses"
        Me.tabpageExportLicenses.Size = New System.Drawing.Size(626, 401)
        '
        'btnExportNow
        '
        Appearance87.Image = CType(resources.GetObject("Appearance87.Image"), Object)
        Me.btnExportNow.Appearance = Appearance87
        Me.btnExportNow.AutoSize = True
        Me.btnExportNow.Enabled = False
        Me.btnExportNow.Location = New System.Drawing.Point(447, 363)
        Me.btnExportNow.Name = "btnExportNow"
        Me.btnExportNow.Size = New System.Drawing.Size(136, 26)
        Me.btnExportNow.TabIndex = 2
        Me.btnExportNow.Text = "&Export Licenses Now"
        '
        'Grouper9
        '
        Me.Grouper9.BackgroundColor = System.Drawing.Color.White
        Me.Grouper9.BackgroundGradientColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Grouper9.BackgroundGradientMode = CodeVendor.Controls.Grouper.GroupBoxGradientMode.Vertical
        Me.Grouper9.BorderColor = System.Drawing.Color.Navy
        Me.Grouper9.BorderThickness = 1.0!
        Me.Grouper9.Controls.Add(Me.cboComponentExport)
        Me.Grouper9.Controls.Add(Me.grpAdjustQuantity)
        Me.Grouper9.Controls.Add(Me.txtTransferRequestFileForExport)
        Me.Grouper9.Controls.Add(UltraLabel36)
        Me.Grouper9.CustomGroupBoxColor = System.Drawing.Color.WhiteSmoke
        Me.Grouper9.GroupImage = My.Resources.Resources.box_out
        Me.Grouper9.GroupTitle = "Export Licenses"
        Me.Grouper9.Location = New System.Drawing.Point(36, 128)
        Me.Grouper9.Name = "Grouper9"
        Me.Grouper9.Padding = New System.Windows.Forms.Padding(20)
        Me.Grouper9.PaintGroupBox = True
        Me.Grouper9.RoundCorners = 15
        Me.Grouper9.ShadowColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Grouper9.ShadowControl = True
        Me.Grouper9.ShadowThickness = 3
        Me.Grouper9.Size = New System.Drawing.Size(551, 213)
        Me.Grouper9.TabIndex = 1
        '
        'cboComponentExport
        '
        Me.cboComponentExport.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.cboComponentExport.DropDownButtonDisplayStyle = CType(2, Infragistics.Win.ButtonDisplayStyle)
        Me.cboComponentExport.DropDownStyle = CType(1, Infragistics.Win.DropDownStyle)
        Me.cboComponentExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ValueListItem0.DataValue = "ValueListItem0"
        ValueListItem0.DisplayText = "PFMM"
        ValueListItem1.DataValue = "ValueListItem1"
        ValueListItem1.DisplayText = "DLMM"
        ValueListItem2.DataValue = "ValueListItem2"
        ValueListItem2.DisplayText = "MMM"
        Me.cboComponentExport.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem0, ValueListItem1, ValueListItem2})
        Me.cboComponentExport.Location = New System.Drawing.Point(431, 71)
        Me.cboComponentExport.Name = "cboComponentExport"
        Me.cboComponentExport.Size = New System.Drawing.Size(48, 19)
        Me.cboComponentExport.TabIndex = 7
        Me.cboComponentExport.Visible = False
        '
        'grpAdjustQuantity
        '
        Appearance111.BackColor = System.Drawing.Color.Transparent
        Me.grpAdjustQuantity.Appearance = Appearance111
        Me.grpAdjustQuantity.BorderStyle = CType(1, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Appearance112.BackColor = System.Drawing.Color.Transparent
        Appearance112.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.grpAdjustQuantity.ContentAreaAppearance = Appearance112
        Me.grpAdjustQuantity.Controls.Add(Me.UltraExpandableGroupBoxPanel2)
        Me.grpAdjustQuantity.ExpandedSize = New System.Drawing.Size(408, 127)
        Me.grpAdjustQuantity.ExpansionIndicator = CType(3, Infragistics.Win.Misc.GroupBoxExpansionIndicator)
        Me.grpAdjustQuantity.ExpansionIndicatorCollapsed = My.Resources.Resources.bullet_ball_glass_blue
        Me.grpAdjustQuantity.ExpansionIndicatorExpanded = My.Resources.Resources.bullet_ball_glass_green
        Appearance113.BackColor = System.Drawing.Color.Gainsboro
        Appearance113.BackColor2 = System.Drawing.Color.White
        Appearance113.BackGradientStyle = CType(11, Infragistics.Win.GradientStyle)
        Me.grpAdjustQuantity.HeaderAppearance = Appearance113
        Me.grpAdjustQuantity.HeaderClickAction = CType(1, Infragistics.Win.Misc.GroupBoxHeaderClickAction)
        Me.grpAdjustQuantity.Location = New System.Drawing.Point(71, 71)
        Me.grpAdjustQuantity.Name = "grpAdjustQuantity"
        Me.grpAdjustQuantity.Size = New System.Drawing.Size(408, 127)
        Me.grpAdjustQuantity.TabIndex = 2
        Me.grpAdjustQuantity.Text = "Adjust Export Quantity"
        Me.grpAdjustQuantity.ViewStyle = CType(4, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'UltraExpandableGroupBoxPanel2
        '
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(UltraLabel40)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.scrollQuantity)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.UltraLabel39)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.txtExportQuantity)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.txtAvailableQuantity)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(UltraLabel37)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(UltraLabel38)
        Me.UltraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBoxPanel2.Location = New System.Drawing.Point(1, 20)
        Me.UltraExpandableGroupBoxPanel2.Name = "UltraExpandableGroupBoxPanel2"
        Me.UltraExpandableGroupBoxPanel2.Size = New System.Drawing.Size(406, 106)
        Me.UltraExpandableGroupBoxPanel2.TabIndex = 0
        '
        'scrollQuantity
        '
        Me.scrollQuantity.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.scrollQuantity.Location = New System.Drawing.Point(19, 68)
        Me.scrollQuantity.Name = "scrollQuantity"
        Me.scrollQuantity.NonAutoSize = New System.Drawing.Size(80, 16)
        Me.scrollQuantity.ScrollBarInfo.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.scrollQuantity.ScrollBarInfo.Enabled = True
        Me.scrollQuantity.ScrollBarInfo.LargeChange = 1
        Me.scrollQuantity.ScrollBarInfo.Maximum = 0
        Appearance114.BackColor = System.Drawing.Color.Silver
        Appearance114.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance114.BackGradientStyle = CType(11, Infragistics.Win.GradientStyle)
        Appearance114.BorderColor = System.Drawing.Color.Transparent
        Appearance114.Cursor = System.Windows.Forms.Cursors.Hand
        ScrollBarLook_ButtonLook_Metal_Light__ScrollBarLook.ButtonAppearance = Appearance114
        ScrollBarLook_ButtonLook_Metal_Light__ScrollBarLook.ShowMinMaxButtons = Infragistics.Win.DefaultableBoolean.[True]
        Appearance115.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(227, Byte), Integer))
        Appearance115.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(183, Byte), Integer))
        Appearance115.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
        Appearance115.BorderColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(183, Byte), Integer))
        Appearance115.Image = My.Resources.Resources.arrow_right_blue
        Appearance115.ThemedElementAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        ScrollBarLook_ButtonLook_Metal_Light__ScrollBarLook.ThumbAppearance = Appearance115
        Appearance116.BackColor = System.Drawing.Color.Gainsboro
        Appearance116.BackColor2 = System.Drawing.Color.White
        Appearance116.BackGradientStyle = CType(24, Infragistics.Win.GradientStyle)
        ScrollBarLook_ButtonLook_Metal_Light__ScrollBarLook.TrackAppearance = Appearance116
        Me.scrollQuantity.ScrollBarInfo.ScrollBarLook = ScrollBarLook_ButtonLook_Metal_Light__ScrollBarLook
        Me.scrollQuantity.ScrollBarInfo.SetFocusOnClick = True
        Me.scrollQuantity.ShowMinMaxButtons = Infragistics.Win.DefaultableBoolean.[True]
        Me.scrollQuantity.Size = New System.Drawing.Size(368, 21)
        Me.scrollQuantity.TabIndex = 5
        Me.scrollQuantity.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel39
        '
        Me.UltraLabel39.Anchor = System.Windows.Forms.AnchorStyles.Top
        Appearance117.ForeColor = System.Drawing.Color.MidnightBlue
        Appearance117.TextHAlignAsString = "Center"
        Appearance117.TextVAlignAsString = "Top"
        Me.UltraLabel39.Appearance = Appearance117
        Me.UltraLabel39.Font = New System.Drawing.Font("Wingdings", 28.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel39.Location = New System.Drawing.Point(181, 24)
        Me.UltraLabel39.Name = "UltraLabel39"
        Me.UltraLabel39.Size = New System.Drawing.Size(45, 36)
        Me.UltraLabel39.TabIndex = 1
        Me.UltraLabel39.Text = "Ø"
        '
        'txtExportQuantity
        '
        Me.txtExportQuantity.Anchor = System.Windows.Forms.AnchorStyles.Top
        Appearance118.FontData.SizeInPoints = 15.0!
        Appearance118.TextHAlignAsString = "Center"
        Me.txtExportQuantity.Appearance = Appearance118
        Me.txtExportQuantity.AutoSize = False
        Me.txtExportQuantity.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtExportQuantity.Location = New System.Drawing.Point(229, 39)
        Me.txtExportQuantity.Name = "txtExportQuantity"
        Me.txtExportQuantity.ReadOnly = True
        Me.txtExportQuantity.Size = New System.Drawing.Size(157, 22)
        Me.txtExportQuantity.TabIndex = 4
        Me.txtExportQuantity.Text = "0"
        '
        'txtAvailableQuantity
        '
        Me.txtAvailableQuantity.Anchor = System.Windows.Forms.AnchorStyles.Top
        Appearance119.FontData.SizeInPoints = 15.0!
        Appearance119.TextHAlignAsString = "Center"
        Me.txtAvailableQuantity.Appearance = Appearance119
        Me.txtAvailableQuantity.AutoSize = False
        Me.txtAvailableQuantity.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtAvailableQuantity.Location = New System.Drawing.Point(20, 39)
        Me.txtAvailableQuantity.Name = "txtAvailableQuantity"
        Me.txtAvailableQuantity.ReadOnly = True
        Me.txtAvailableQuantity.Size = New System.Drawing.Size(157, 22)
        Me.txtAvailableQuantity.TabIndex = 2
        Me.txtAvailableQuantity.Text = "0"
        '
        'txtTransferRequestFileForExport
        '
        Appearance123.Image = My.Resources.Resources.folder_view
        EditorButton3.Appearance = Appearance123
        Me.txtTransferRequestFileForExport.ButtonsRight.Add(EditorButton3)
        Me.txtTransferRequestFileForExport.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.txtTransferRequestFileForExport.Location = New System.Drawing.Point(145, 40)
        Me.txtTransferRequestFileForExport.Name = "txtTransferRequestFileForExport"
        Me.txtTransferRequestFileForExport.Size = New System.Drawing.Size(383, 21)
        Me.txtTransferRequestFileForExport.TabIndex = 1
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tabMain.Controls.Add(Me.tabpageTaskSelection)
        Me.tabMain.Controls.Add(Me.tabpageRequesterInformation)
        Me.tabMain.Controls.Add(Me.tabpageSendRequest)
        Me.tabMain.Controls.Add(Me.tabpageInstallLicense)
        Me.tabMain.Controls.Add(Me.tabpageGenerateTransferRequest)
        Me.tabMain.Controls.Add(Me.tabpageTransferPending)
        Me.tabMain.Controls.Add(Me.tabpageImportSuccess)
        Me.tabMain.Controls.Add(Me.tabpageImportFailed)
        Me.tabMain.Controls.Add(Me.tabpageLicenseView)
        Me.tabMain.Controls.Add(Me.tabpageExportLicenses)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.btnReturn})
        Me.tabMain.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.tabMain.Size = New System.Drawing.Size(626, 401)
        Me.tabMain.Style = CType(8, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
        Me.tabMain.TabIndex = 0
        UltraTab1.Key = "startpage"
        UltraTab1.TabPage = Me.tabpageTaskSelection
        UltraTab1.Text = "tab1"
        UltraTab2.Key = "requesterinformation"
        UltraTab2.TabPage = Me.tabpageRequesterInformation
        UltraTab2.Text = "tab2"
        UltraTab3.Key = "sendrequest"
        UltraTab3.TabPage = Me.tabpageSendRequest
        UltraTab3.Text = "tab3"
        UltraTab4.Key = "installlicense"
        UltraTab4.TabPage = Me.tabpageInstallLicense
        UltraTab4.Text = "tab4"
        UltraTab5.Key = "transferrequest"
        UltraTab5.TabPage = Me.tabpageGenerateTransferRequest
        UltraTab5.Text = "tab5"
        UltraTab6.Key = "transferpending"
        UltraTab6.TabPage = Me.tabpageTransferPending
        UltraTab6.Text = "tab6"
        UltraTab7.Key = "importsucceeded"
        UltraTab7.TabPage = Me.tabpageImportSuccess
        UltraTab7.Text = "tab7"
        UltraTab8.Key = "importfailed"
        UltraTab8.TabPage = Me.tabpageImportFailed
        UltraTab8.Text = "tab8"
        UltraTab9.Key = "viewlicense"
        UltraTab9.TabPage = Me.tabpageLicenseView
        UltraTab9.Text = "tab9"
        UltraTab10.Key = "exportlicenses"
        UltraTab10.TabPage = Me.tabpageExportLicenses
        UltraTab10.Text = "tab10"
        Me.tabMain.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab9, UltraTab10})
        Me.tabMain.ViewStyle = CType(4, Infragistics.Win.UltraWinTabControl.ViewStyle)
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.btnReturn)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(626, 401)
        '
        'UltraExpandableGroupBoxPanel1
        '
        Me.UltraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBoxPanel1.Location = New System.Drawing.Point(3, 19)
        Me.UltraExpandableGroupBoxPanel1.Name = "UltraExpandableGroupBoxPanel1"
        Me.UltraExpandableGroupBoxPanel1.Size = New System.Drawing.Size(487, 83)
        Me.UltraExpandableGroupBoxPanel1.TabIndex = 0
        '
        'UltraExpandableGroupBox1
        '
        Me.UltraExpandableGroupBox1.Controls.Add(Me.UltraExpandableGroupBoxPanel1)
        Me.UltraExpandableGroupBox1.ExpandedSize = New System.Drawing.Size(493, 105)
        Me.UltraExpandableGroupBox1.Location = New System.Drawing.Point(34, 75)
        Me.UltraExpandableGroupBox1.Name = "UltraExpandableGroupBox1"
        Me.UltraExpandableGroupBox1.Size = New System.Drawing.Size(493, 105)
        Me.UltraExpandableGroupBox1.TabIndex = 9
        Me.UltraExpandableGroupBox1.Text = "UltraExpandableGroupBox1"
        '
        'timLTRX
        '
        Me.timLTRX.Interval = 250
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(116, 320)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(401, 32)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "(Key: MMM = Mailbox Migration Licenses PFMM = Public Folder Migration Licenses DL" & _
            "MM = Data-only Lightweight Migration Manager (Express))"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(626, 401)
        Me.Controls.Add(Me.tabMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.Text = "Ellerix License Wizard - Migration Suite for Exchange"
        Me.tabpageTaskSelection.ResumeLayout(False)
        CType(Me.taskpanelLicensing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageRequesterInformation.ResumeLayout(False)
        Me.tabpageRequesterInformation.PerformLayout()
        Me.Grouper1.ResumeLayout(False)
        Me.Grouper1.PerformLayout()
        CType(Me.txtMachineID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPhoneNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmailAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLastName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFirstName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageSendRequest.ResumeLayout(False)
        Me.Grouper2.ResumeLayout(False)
        Me.Grouper2.PerformLayout()
        CType(Me.txtRequestData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageInstallLicense.ResumeLayout(False)
        Me.tabpageInstallLicense.PerformLayout()
        Me.Grouper3.ResumeLayout(False)
        Me.Grouper3.PerformLayout()
        CType(Me.txtLicenseCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicensePhone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicenseFirstName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicenseEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicenseLastName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicenseCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicenseFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageGenerateTransferRequest.ResumeLayout(False)
        Me.tabpageGenerateTransferRequest.PerformLayout()
        Me.Grouper4.ResumeLayout(False)
        Me.Grouper4.PerformLayout()
        CType(Me.txtTransferRequestFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageTransferPending.ResumeLayout(False)
        Me.Grouper5.ResumeLayout(False)
        Me.tabpageImportSuccess.ResumeLayout(False)
        Me.Grouper6.ResumeLayout(False)
        Me.Grouper6.PerformLayout()
        CType(Me.txtCurrentLicenseCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQuantityImported, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQuantityBefore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageImportFailed.ResumeLayout(False)
        Me.grpImportFailed.ResumeLayout(False)
        Me.tabpageLicenseView.ResumeLayout(False)
        Me.tabpageLicenseView.PerformLayout()
        Me.Grouper8.ResumeLayout(False)
        Me.Grouper8.PerformLayout()
        CType(Me.txtViewLicenseQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtViewPhone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtViewFirstName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtViewEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtViewLastName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtViewCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageExportLicenses.ResumeLayout(False)
        Me.tabpageExportLicenses.PerformLayout()
        Me.Grouper9.ResumeLayout(False)
        Me.Grouper9.PerformLayout()
        CType(Me.cboComponentExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpAdjustQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAdjustQuantity.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel2.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel2.PerformLayout()
        CType(Me.txtExportQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAvailableQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTransferRequestFileForExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.PerformLayout()
        CType(Me.UltraExpandableGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExpandableGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
