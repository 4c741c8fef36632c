Partial Class FrmWiz
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkDeleteAndRecreate As System.Windows.Forms.CheckBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtAgreementName As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label

    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtTargetSMTPNamesapce As System.Windows.Forms.TextBox
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents chkUpdateSourceWithX500 As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCoexistance As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl8 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents ChkExecuteNow As System.Windows.Forms.CheckBox


    Friend WithEvents rdomergetarget As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDontCreateOnCollision As System.Windows.Forms.RadioButton
    Friend WithEvents chkExcludeDisabledWindows As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcludeHiddenFromAB As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyDisabledUsers As System.Windows.Forms.CheckBox
    Friend WithEvents chkonlyHiddenfromAddressbook As System.Windows.Forms.CheckBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkPreserveSourceContainerNames As System.Windows.Forms.CheckBox
    Friend WithEvents lblLinkDisabled As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents RdoGroups As System.Windows.Forms.RadioButton
    Friend WithEvents RdoUsers As System.Windows.Forms.RadioButton
    Friend WithEvents UltraTabControl2 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage2 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl9 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl10 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl11 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CmdBack  As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents Panel2  As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents txtsuffix  As System.Windows.Forms.TextBox
    Friend WithEvents txtprefix  As System.Windows.Forms.TextBox
    Friend WithEvents ChkPreserveLimits  As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPreserveRestrictions  As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPreserveManager  As System.Windows.Forms.CheckBox
    Friend WithEvents ChkRenameSuffix  As System.Windows.Forms.CheckBox
    Friend WithEvents chkRenamePrefix  As System.Windows.Forms.CheckBox
    Friend WithEvents UltraTabPageControl12 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtsuffix_User As System.Windows.Forms.TextBox
    Friend WithEvents txtprefix_user As System.Windows.Forms.TextBox
    Friend WithEvents chkrenamewithsuffix_user As System.Windows.Forms.CheckBox
    Friend WithEvents chkrenamewithprefix_user As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrePostSamAccountName As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrePostSamAccountName_User As System.Windows.Forms.CheckBox
    Friend WithEvents ChkRunInWhatIfMode As System.Windows.Forms.CheckBox
    Friend WithEvents UltraTabPageControl13 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents cmdShowPreParameters As Button
    Friend WithEvents cmdBrowseforPreScript As Button
End Class
