<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGroupStatusReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGroupStatusReport))
        Me.KryptonDataGridView1 = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.SourceDisplayNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDNDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetDNDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceGUIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetGUIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TotalMembersDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalIncompleteMembersDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalCompletedMembersDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataCollectedTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TSGroupResultsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TsExportToFile = New System.Windows.Forms.ToolStripButton()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowIncompleteMembersReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowMembersReportAllMembersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TSGroupResultsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonDataGridView1
        '
        Me.KryptonDataGridView1.AllowUserToAddRows = False
        Me.KryptonDataGridView1.AllowUserToDeleteRows = False
        Me.KryptonDataGridView1.AutoGenerateColumns = False
        Me.KryptonDataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.KryptonDataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.KryptonDataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourceDisplayNameDataGridViewTextBoxColumn, Me.SourceDNDataGridViewTextBoxColumn, Me.TargetDNDataGridViewTextBoxColumn, Me.SourceGUIDDataGridViewTextBoxColumn, Me.TargetGUIDDataGridViewTextBoxColumn, Me.HasIncompleteMembersDataGridViewCheckBoxColumn, Me.TotalMembersDataGridViewTextBoxColumn, Me.TotalIncompleteMembersDataGridViewTextBoxColumn, Me.TotalCompletedMembersDataGridViewTextBoxColumn, Me.DataCollectedTime})
        Me.KryptonDataGridView1.DataSource = Me.TSGroupResultsBindingSource
        Me.KryptonDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonDataGridView1.Location = New System.Drawing.Point(0, 25)
        Me.KryptonDataGridView1.MultiSelect = False
        Me.KryptonDataGridView1.Name = "KryptonDataGridView1"
        Me.KryptonDataGridView1.ReadOnly = True
        Me.KryptonDataGridView1.RowHeadersVisible = False
        Me.KryptonDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.KryptonDataGridView1.ShowEditingIcon = False
        Me.KryptonDataGridView1.Size = New System.Drawing.Size(944, 383)
        Me.KryptonDataGridView1.TabIndex = 0
        '
        'SourceDisplayNameDataGridViewTextBoxColumn
        '
        Me.SourceDisplayNameDataGridViewTextBoxColumn.DataPropertyName = "SourceDisplayName"
        Me.SourceDisplayNameDataGridViewTextBoxColumn.HeaderText = "Source Display Name"
        Me.SourceDisplayNameDataGridViewTextBoxColumn.Name = "SourceDisplayNameDataGridViewTextBoxColumn"
        Me.SourceDisplayNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.SourceDisplayNameDataGridViewTextBoxColumn.Width = 148
        '
        'SourceDNDataGridViewTextBoxColumn
        '
        Me.SourceDNDataGridViewTextBoxColumn.DataPropertyName = "SourceDN"
        Me.SourceDNDataGridViewTextBoxColumn.HeaderText = "Source DN"
        Me.SourceDNDataGridViewTextBoxColumn.Name = "SourceDNDataGridViewTextBoxColumn"
        Me.SourceDNDataGridViewTextBoxColumn.ReadOnly = True
        Me.SourceDNDataGridViewTextBoxColumn.Width = 92
        '
        'TargetDNDataGridViewTextBoxColumn
        '
        Me.TargetDNDataGridViewTextBoxColumn.DataPropertyName = "TargetDN"
        Me.TargetDNDataGridViewTextBoxColumn.HeaderText = "Target DN"
        Me.TargetDNDataGridViewTextBoxColumn.Name = "TargetDNDataGridViewTextBoxColumn"
        Me.TargetDNDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetDNDataGridViewTextBoxColumn.Width = 90
        '
        'SourceGUIDDataGridViewTextBoxColumn
        '
        Me.SourceGUIDDataGridViewTextBoxColumn.DataPropertyName = "SourceGUID"
        Me.SourceGUIDDataGridViewTextBoxColumn.HeaderText = "SourceGUID"
        Me.SourceGUIDDataGridViewTextBoxColumn.Name = "SourceGUIDDataGridViewTextBoxColumn"
        Me.SourceGUIDDataGridViewTextBoxColumn.ReadOnly = True
        Me.SourceGUIDDataGridViewTextBoxColumn.Visible = False
        Me.SourceGUIDDataGridViewTextBoxColumn.Width = 99
        '
        'TargetGUIDDataGridViewTextBoxColumn
        '
        Me.TargetGUIDDataGridViewTextBoxColumn.DataPropertyName = "TargetGUID"
        Me.TargetGUIDDataGridViewTextBoxColumn.HeaderText = "TargetGUID"
        Me.TargetGUIDDataGridViewTextBoxColumn.Name = "TargetGUIDDataGridViewTextBoxColumn"
        Me.TargetGUIDDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetGUIDDataGridViewTextBoxColumn.Visible = False
        Me.TargetGUIDDataGridViewTextBoxColumn.Width = 97
        '
        'HasIncompleteMembersDataGridViewCheckBoxColumn
        '
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn.DataPropertyName = "HasIncompleteMembers"
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn.HeaderText = "Has Incomplete Members"
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn.Name = "HasIncompleteMembersDataGridViewCheckBoxColumn"
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn.ReadOnly = True
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.HasIncompleteMembersDataGridViewCheckBoxColumn.Width = 172
        '
        'TotalMembersDataGridViewTextBoxColumn
        '
        Me.TotalMembersDataGridViewTextBoxColumn.DataPropertyName = "TotalMembers"
        Me.TotalMembersDataGridViewTextBoxColumn.HeaderText = "Total Members"
        Me.TotalMembersDataGridViewTextBoxColumn.Name = "TotalMembersDataGridViewTextBoxColumn"
        Me.TotalMembersDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalMembersDataGridViewTextBoxColumn.Width = 116
        '
        'TotalIncompleteMembersDataGridViewTextBoxColumn
        '
        Me.TotalIncompleteMembersDataGridViewTextBoxColumn.DataPropertyName = "TotalIncompleteMembers"
        Me.TotalIncompleteMembersDataGridViewTextBoxColumn.HeaderText = "Total Incomplete Members"
        Me.TotalIncompleteMembersDataGridViewTextBoxColumn.Name = "TotalIncompleteMembersDataGridViewTextBoxColumn"
        Me.TotalIncompleteMembersDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalIncompleteMembersDataGridViewTextBoxColumn.Width = 179
        '
        'TotalCompletedMembersDataGridViewTextBoxColumn
        '
        Me.TotalCompletedMembersDataGridViewTextBoxColumn.DataPropertyName = "TotalCompletedMembers"
        Me.TotalCompletedMembersDataGridViewTextBoxColumn.HeaderText = "Total Completed Members"
        Me.TotalCompletedMembersDataGridViewTextBoxColumn.Name = "TotalCompletedMembersDataGridViewTextBoxColumn"
        Me.TotalCompletedMembersDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalCompletedMembersDataGridViewTextBoxColumn.Width = 178
        '
        'DataCollectedTime
        '
        Me.DataCollectedTime.DataPropertyName = "DataCollectedTime"
        Me.DataCollectedTime.HeaderText = "Data Collected  Time"
        Me.DataCollectedTime.Name = "DataCollectedTime"
        Me.DataCollectedTime.ReadOnly = True
        Me.DataCollectedTime.Width = 146
        '
        'TSGroupResultsBindingSource
        '
        Me.TSGroupResultsBindingSource.DataMember = "TS_GroupResults"
        Me.TSGroupResultsBindingSource.DataSource = New Ellerix.Migration.Staging.DS_JobResults
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.KryptonDataGridView1)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.ToolStrip1)
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(946, 461)
        Me.KryptonHeaderGroup1.TabIndex = 1
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = My.Resources.Resources.all_reports_16
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsExportToFile})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(944, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TsExportToFile
        '
        Me.TsExportToFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsExportToFile.Image = My.Resources.Resources.exportlisticon
        Me.TsExportToFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsExportToFile.Name = "TsExportToFile"
        Me.TsExportToFile.Size = New System.Drawing.Size(23, 22)
        Me.TsExportToFile.Text = "Export view to file"
        '
        'SFD
        '
        Me.SFD.DefaultExt = "tab"
        Me.SFD.Filter = "Tab files|*.tab"
        Me.SFD.SupportMultiDottedExtensions = True
        Me.SFD.Title = "Select location and file name to export the current view"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowIncompleteMembersReportToolStripMenuItem, Me.ShowMembersReportAllMembersToolStripMenuItem, Me.ViewLogsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(347, 70)
        '
        'ShowIncompleteMembersReportToolStripMenuItem
        '
        Me.ShowIncompleteMembersReportToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.ShowIncompleteMembersReportToolStripMenuItem.Name = "ShowIncompleteMembersReportToolStripMenuItem"
        Me.ShowIncompleteMembersReportToolStripMenuItem.Size = New System.Drawing.Size(346, 22)
        Me.ShowIncompleteMembersReportToolStripMenuItem.Text = "Show Members Report (Only Incomplete Members)"
        '
        'ShowMembersReportAllMembersToolStripMenuItem
        '
        Me.ShowMembersReportAllMembersToolStripMenuItem.Image = My.Resources.Resources.all_reports_16
        Me.ShowMembersReportAllMembersToolStripMenuItem.Name = "ShowMembersReportAllMembersToolStripMenuItem"
        Me.ShowMembersReportAllMembersToolStripMenuItem.Size = New System.Drawing.Size(346, 22)
        Me.ShowMembersReportAllMembersToolStripMenuItem.Text = "Show Members Report (All members)"
        '
        'ViewLogsToolStripMenuItem
        '
        Me.ViewLogsToolStripMenuItem.Image = My.Resources.Resources.options
        Me.ViewLogsToolStripMenuItem.Name = "ViewLogsToolStripMenuItem"
        Me.ViewLogsToolStripMenuItem.Size = New System.Drawing.Size(346, 22)
        Me.ViewLogsToolStripMenuItem.Text = "View Logs"
        '
        'FrmGroupStatusReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(946, 461)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmGroupStatusReport"
        Me.Text = "Report view"
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TSGroupResultsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonDataGridView1 As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents TSGroupResultsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TsExportToFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowIncompleteMembersReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowMembersReportAllMembersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceDisplayNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceDNDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetDNDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceGUIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetGUIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HasIncompleteMembersDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TotalMembersDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalIncompleteMembersDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalCompletedMembersDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataCollectedTime As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
