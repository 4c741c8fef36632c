<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGroupMembersReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGroupMembersReport))
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonDataGridView1 = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.TSGroupMemberStatusBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TsExportToFile = New System.Windows.Forms.ToolStripButton()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ViewLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MemberDNDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MemberStatusDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MemberTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MailDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SamAccountNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FailedReasonDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupGUIDBLDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TSGroupMemberStatusBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(750, 511)
        Me.KryptonHeaderGroup1.TabIndex = 0
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = My.Resources.Resources.all_reports_16
        '
        'KryptonDataGridView1
        '
        Me.KryptonDataGridView1.AllowUserToAddRows = False
        Me.KryptonDataGridView1.AllowUserToDeleteRows = False
        Me.KryptonDataGridView1.AllowUserToOrderColumns = True
        Me.KryptonDataGridView1.AutoGenerateColumns = False
        Me.KryptonDataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.KryptonDataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DisplayNameDataGridViewTextBoxColumn, Me.MemberDNDataGridViewTextBoxColumn, Me.MemberStatusDataGridViewTextBoxColumn, Me.MemberTypeDataGridViewTextBoxColumn, Me.MailDataGridViewTextBoxColumn, Me.SamAccountNameDataGridViewTextBoxColumn, Me.FailedReasonDataGridViewTextBoxColumn, Me.IdDataGridViewTextBoxColumn, Me.GroupGUIDBLDataGridViewTextBoxColumn})
        Me.KryptonDataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.KryptonDataGridView1.DataSource = Me.TSGroupMemberStatusBindingSource
        Me.KryptonDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonDataGridView1.Location = New System.Drawing.Point(0, 25)
        Me.KryptonDataGridView1.MultiSelect = False
        Me.KryptonDataGridView1.Name = "KryptonDataGridView1"
        Me.KryptonDataGridView1.ReadOnly = True
        Me.KryptonDataGridView1.RowHeadersVisible = False
        Me.KryptonDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.KryptonDataGridView1.Size = New System.Drawing.Size(748, 433)
        Me.KryptonDataGridView1.TabIndex = 1
        '
        'TSGroupMemberStatusBindingSource
        '
        Me.TSGroupMemberStatusBindingSource.DataMember = "TS_GroupMemberStatus"
        Me.TSGroupMemberStatusBindingSource.DataSource = New Ellerix.Migration.Staging.DS_JobResults
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsExportToFile})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(748, 25)
        Me.ToolStrip1.TabIndex = 0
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
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewLogsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(128, 26)
        '
        'ViewLogsToolStripMenuItem
        '
        Me.ViewLogsToolStripMenuItem.Image = My.Resources.Resources.options
        Me.ViewLogsToolStripMenuItem.Name = "ViewLogsToolStripMenuItem"
        Me.ViewLogsToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.ViewLogsToolStripMenuItem.Text = "View Logs"
        '
        'DisplayNameDataGridViewTextBoxColumn
        '
        Me.DisplayNameDataGridViewTextBoxColumn.DataPropertyName = "DisplayName"
        Me.DisplayNameDataGridViewTextBoxColumn.HeaderText = "Display Name"
        Me.DisplayNameDataGridViewTextBoxColumn.Name = "DisplayNameDataGridViewTextBoxColumn"
        Me.DisplayNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.DisplayNameDataGridViewTextBoxColumn.Width = 109
        '
        'MemberDNDataGridViewTextBoxColumn
        '
        Me.MemberDNDataGridViewTextBoxColumn.DataPropertyName = "MemberDN"
        Me.MemberDNDataGridViewTextBoxColumn.HeaderText = "Member DN"
        Me.MemberDNDataGridViewTextBoxColumn.Name = "MemberDNDataGridViewTextBoxColumn"
        Me.MemberDNDataGridViewTextBoxColumn.ReadOnly = True
        Me.MemberDNDataGridViewTextBoxColumn.Width = 101
        '
        'MemberStatusDataGridViewTextBoxColumn
        '
        Me.MemberStatusDataGridViewTextBoxColumn.DataPropertyName = "MemberStatus"
        Me.MemberStatusDataGridViewTextBoxColumn.HeaderText = "Member Status"
        Me.MemberStatusDataGridViewTextBoxColumn.Name = "MemberStatusDataGridViewTextBoxColumn"
        Me.MemberStatusDataGridViewTextBoxColumn.ReadOnly = True
        Me.MemberStatusDataGridViewTextBoxColumn.Width = 116
        '
        'MemberTypeDataGridViewTextBoxColumn
        '
        Me.MemberTypeDataGridViewTextBoxColumn.DataPropertyName = "MemberType"
        Me.MemberTypeDataGridViewTextBoxColumn.HeaderText = "Member Type"
        Me.MemberTypeDataGridViewTextBoxColumn.Name = "MemberTypeDataGridViewTextBoxColumn"
        Me.MemberTypeDataGridViewTextBoxColumn.ReadOnly = True
        Me.MemberTypeDataGridViewTextBoxColumn.Width = 110
        '
        'MailDataGridViewTextBoxColumn
        '
        Me.MailDataGridViewTextBoxColumn.DataPropertyName = "Mail"
        Me.MailDataGridViewTextBoxColumn.HeaderText = "Email Address"
        Me.MailDataGridViewTextBoxColumn.Name = "MailDataGridViewTextBoxColumn"
        Me.MailDataGridViewTextBoxColumn.ReadOnly = True
        Me.MailDataGridViewTextBoxColumn.Width = 110
        '
        'SamAccountNameDataGridViewTextBoxColumn
        '
        Me.SamAccountNameDataGridViewTextBoxColumn.DataPropertyName = "SamAccountName"
        Me.SamAccountNameDataGridViewTextBoxColumn.HeaderText = "Sam Account Name"
        Me.SamAccountNameDataGridViewTextBoxColumn.Name = "SamAccountNameDataGridViewTextBoxColumn"
        Me.SamAccountNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.SamAccountNameDataGridViewTextBoxColumn.Width = 142
        '
        'FailedReasonDataGridViewTextBoxColumn
        '
        Me.FailedReasonDataGridViewTextBoxColumn.DataPropertyName = "FailedReason"
        Me.FailedReasonDataGridViewTextBoxColumn.HeaderText = "Failed Reason (if any)"
        Me.FailedReasonDataGridViewTextBoxColumn.Name = "FailedReasonDataGridViewTextBoxColumn"
        Me.FailedReasonDataGridViewTextBoxColumn.ReadOnly = True
        Me.FailedReasonDataGridViewTextBoxColumn.Width = 148
        '
        'IdDataGridViewTextBoxColumn
        '
        Me.IdDataGridViewTextBoxColumn.DataPropertyName = "Id"
        Me.IdDataGridViewTextBoxColumn.HeaderText = "Id"
        Me.IdDataGridViewTextBoxColumn.Name = "IdDataGridViewTextBoxColumn"
        Me.IdDataGridViewTextBoxColumn.ReadOnly = True
        Me.IdDataGridViewTextBoxColumn.Visible = False
        Me.IdDataGridViewTextBoxColumn.Width = 46
        '
        'GroupGUIDBLDataGridViewTextBoxColumn
        '
        Me.GroupGUIDBLDataGridViewTextBoxColumn.DataPropertyName = "GroupGUIDBL"
        Me.GroupGUIDBLDataGridViewTextBoxColumn.HeaderText = "GroupGUIDBL"
        Me.GroupGUIDBLDataGridViewTextBoxColumn.Name = "GroupGUIDBLDataGridViewTextBoxColumn"
        Me.GroupGUIDBLDataGridViewTextBoxColumn.ReadOnly = True
        Me.GroupGUIDBLDataGridViewTextBoxColumn.Visible = False
        Me.GroupGUIDBLDataGridViewTextBoxColumn.Width = 109
        '
        'FrmGroupMembersReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(750, 511)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmGroupMembersReport"
        Me.Text = "Report view"
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TSGroupMemberStatusBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents KryptonDataGridView1 As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents TSGroupMemberStatusBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TsExportToFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ViewLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MemberDNDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MemberStatusDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MemberTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MailDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SamAccountNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FailedReasonDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupGUIDBLDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
