Namespace Ellerix.Licensing.MMMLicenseWizard
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents tabMain As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents tabpageTaskSelection As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents taskpanelLicensing As PureComponents.EntrySet.Controls.TaskPanel
    Friend WithEvents taskRequest As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents taskInstallLicense As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents taskSpliter1 As PureComponents.EntrySet.Controls.TaskPanelItemSeparator
    Friend WithEvents taskExport As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents taskImport As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents taskSpliter2 As PureComponents.EntrySet.Controls.TaskPanelItemSeparator
    Friend WithEvents taskView As PureComponents.EntrySet.Controls.TaskPanelItem
    Friend WithEvents tabpageRequesterInformation As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Header1 As PureComponents.EntrySet.Controls.Header
    Friend WithEvents btnGenerateRequest As Infragistics.Win.Misc.UltraButton
    Friend WithEvents tabpageSendRequest As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper1 As CodeVendor.Controls.Grouper
    Friend WithEvents txtMachineID As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtPhoneNumber As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtEmailAddress As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtCompanyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLastName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtFirstName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Grouper2 As CodeVendor.Controls.Grouper
    Friend WithEvents txtRequestData As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents linkCopyRequest As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents linkCreateRequestFile As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents tabpageInstallLicense As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper3 As CodeVendor.Controls.Grouper
    Friend WithEvents txtLicenseFile As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicenseCount As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicensePhone As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicenseFirstName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicenseEmail As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicenseLastName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicenseCompanyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnInstallLicense As Infragistics.Win.Misc.UltraButton
    Friend WithEvents tabpageGenerateTransferRequest As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper4 As CodeVendor.Controls.Grouper
    Friend WithEvents btnGenerateTransfreRequest As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtTransferRequestFile As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents tabpageTransferPending As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper5 As CodeVendor.Controls.Grouper
    Friend WithEvents btnImportLicenses As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancelPendingRequest As Infragistics.Win.Misc.UltraButton
    Friend WithEvents tabpageImportSuccess As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Grouper6 As CodeVendor.Controls.Grouper
    Friend WithEvents txtCurrentLicenseCount As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtQuantityImported As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtQuantityBefore As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents tabpageImportFailed As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents grpImportFailed As CodeVendor.Controls.Grouper

End Class
End Namespace
