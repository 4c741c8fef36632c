Namespace Ellerix.Licensing.MMMLicenseWizard
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblImportFailedMessage As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents tabpageLicenseView As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper8 As CodeVendor.Controls.Grouper
    Friend WithEvents txtViewLicenseQuantity As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtViewPhone As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtViewFirstName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtViewEmail As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtViewLastName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtViewCompanyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnReturn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tabpageExportLicenses As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper9 As CodeVendor.Controls.Grouper
    Friend WithEvents txtTransferRequestFileForExport As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtExportQuantity As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtAvailableQuantity As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents scrollQuantity As Infragistics.Win.UltraWinScrollBar.UltraScrollBar
    Friend WithEvents UltraLabel39 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents btnExportNow As Infragistics.Win.Misc.UltraButton
    Friend WithEvents grpAdjustQuantity As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel2 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents UltraExpandableGroupBoxPanel1 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents UltraExpandableGroupBox1 As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents lblInstalledSuccessfully As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblPendingTransferMessage As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblCancelTransferNotice As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents timLTRX As System.Windows.Forms.Timer
    Friend WithEvents UltraLabel9 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cboComponentExport As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents SendViaClound As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblCloudStatus As System.Windows.Forms.Label
    Friend WithEvents TaskExportToCloud As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents TaskImportFromCloud As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents TaskPanelItem3 As PureComponents.EntrySet.Controls.TaskPanelItemSeparator
    Friend WithEvents TaskPanelItem4 As PureComponents.EntrySet.Controls.TaskPanelItemSeparator
    Friend WithEvents Label9 As System.Windows.Forms.Label

    Private Enum LicenseDataElements As Integer
        requestid = 0
        productid = 1
        key = 2
        licensequantity = 3
        expiredate = 4
        companyname = 5
        firstname = 6
        lastname = 7
        email = 8
        phone = 9
        machinename = 10
        domainname = 11
        componentName = 12
        componentQuantity = 13
        componentIsUnlimited = 14
        componentIsEvaluation = 15
    End Enum
End Class
End Namespace
