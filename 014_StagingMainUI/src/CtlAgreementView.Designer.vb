<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlAgreementView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.LvDetails = New System.Windows.Forms.ListView()
        Me.ColProperty = New System.Windows.Forms.ColumnHeader()
        Me.ColValue = New System.Windows.Forms.ColumnHeader()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TsRun = New System.Windows.Forms.ToolStripButton()
        Me.TsRunMerge = New System.Windows.Forms.ToolStripButton()
        Me.TsRunWhatIf = New System.Windows.Forms.ToolStripButton()
        Me.TsEdit = New System.Windows.Forms.ToolStripButton()
        Me.TsLogs = New System.Windows.Forms.ToolStripButton()
        Me.TsRemove = New System.Windows.Forms.ToolStripButton()
        Me.TsRefresh = New System.Windows.Forms.ToolStripButton()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.LvDetails)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.ToolStrip1)
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = My.Resources.Resources.chardevice
        '
        'LvDetails
        '
        Me.LvDetails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColProperty, Me.ColValue})
        Me.LvDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvDetails.FullRowSelect = True
        Me.LvDetails.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LvDetails.Name = "LvDetails"
        Me.LvDetails.View = System.Windows.Forms.View.Details
        Me.ColProperty.Text = "Property"
        Me.ColProperty.Width = 160
        Me.ColValue.Text = "Value"
        Me.ColValue.Width = 260
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsRun, Me.TsRunMerge, Me.TsRunWhatIf, Me.TsEdit, Me.TsLogs, Me.TsRemove, Me.TsRefresh})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.TsRun.Name = "TsRun"
        Me.TsRun.Image = My.Resources.Resources.Arrow_forward
        Me.TsRun.Text = "Run"
        Me.TsRunMerge.Name = "TsRunMerge"
        Me.TsRunMerge.Image = My.Resources.Resources.environsummary16
        Me.TsRunMerge.Text = "Run w/ Merge"
        Me.TsRunWhatIf.Name = "TsRunWhatIf"
        Me.TsRunWhatIf.Image = My.Resources.Resources.DryRun
        Me.TsRunWhatIf.Text = "What If"
        Me.TsEdit.Name = "TsEdit"
        Me.TsEdit.Image = My.Resources.Resources.chardevice
        Me.TsEdit.Text = "Edit"
        Me.TsLogs.Name = "TsLogs"
        Me.TsLogs.Image = My.Resources.Resources.options
        Me.TsLogs.Text = "Logs"
        Me.TsRemove.Name = "TsRemove"
        Me.TsRemove.Image = My.Resources.Resources.remove_16
        Me.TsRemove.Text = "Remove"
        Me.TsRefresh.Name = "TsRefresh"
        Me.TsRefresh.Image = My.Resources.Resources.copy_16
        Me.TsRefresh.Text = "Refresh"
        '
        'CtlAgreementView
        '
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Name = "CtlAgreementView"
        Me.Size = New System.Drawing.Size(436, 559)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents LvDetails As System.Windows.Forms.ListView
    Friend WithEvents ColProperty As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TsRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsRunMerge As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsRunWhatIf As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsLogs As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsRefresh As System.Windows.Forms.ToolStripButton
End Class
