Partial Class frmAccountPicker
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Friend WithEvents pnlMain As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents KryptonPanel2 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents gridMain As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents dsMain As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents grpTasks As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnLoadFromFile As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnExport As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents grpHeader As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblConnectedTo As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents btnSelectAll As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents grpFilter As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSelectNone As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnInvertSelection As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtFilter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents popTree As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents txtTypes As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents btnShowTypes As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblTypes As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tipsMain As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents grpCurLocation As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents btnShowTree As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblCurLocation As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkSubcontainers As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents statMain As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents chkGroupingPanel As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents progressImport As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents chkGroupsAsContainers As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents lblConnectedAs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
