<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStaleAccounts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStaleAccounts))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.KryptonDataGridView1 = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.TsSynchDatabaseBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        Me.SourceGUIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetGUIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DisplayNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastUpdatedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsStaleDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.StaleCountDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PurgeTargetSelectedStaleObjects = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TsSynchDatabaseBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.PurgeTargetSelectedStaleObjects})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(778, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = Global.StagingMainUI.My.Resources.Resources.exportlisticon
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "&Export"
        Me.ToolStripButton1.ToolTipText = "Export to file"
        '
        'KryptonDataGridView1
        '
        Me.KryptonDataGridView1.AllowUserToAddRows = False
        Me.KryptonDataGridView1.AllowUserToDeleteRows = False
        Me.KryptonDataGridView1.AllowUserToOrderColumns = True
        Me.KryptonDataGridView1.AllowUserToResizeRows = False
        Me.KryptonDataGridView1.AutoGenerateColumns = False
        Me.KryptonDataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.KryptonDataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourceGUIDDataGridViewTextBoxColumn, Me.TargetGUIDDataGridViewTextBoxColumn, Me.DisplayNameDataGridViewTextBoxColumn, Me.SourceDistinguishedNameDataGridViewTextBoxColumn, Me.TargetDistinguishedNameDataGridViewTextBoxColumn, Me.LastUpdatedDataGridViewTextBoxColumn, Me.IsStaleDataGridViewCheckBoxColumn, Me.StaleCountDataGridViewTextBoxColumn})
        Me.KryptonDataGridView1.DataSource = Me.TsSynchDatabaseBindingSource
        Me.KryptonDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonDataGridView1.Location = New System.Drawing.Point(0, 25)
        Me.KryptonDataGridView1.Name = "KryptonDataGridView1"
        Me.KryptonDataGridView1.ReadOnly = True
        Me.KryptonDataGridView1.RowHeadersVisible = False
        Me.KryptonDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.KryptonDataGridView1.Size = New System.Drawing.Size(778, 472)
        Me.KryptonDataGridView1.TabIndex = 1
        '
        'TsSynchDatabaseBindingSource
        '
        Me.TsSynchDatabaseBindingSource.DataMember = "Ts_SynchDatabase"
        Me.TsSynchDatabaseBindingSource.DataSource = New DS_SynchObjectDataBase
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
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(780, 532)
        Me.KryptonHeaderGroup1.TabIndex = 2
        Me.KryptonHeaderGroup1.ValuesPrimary.Description = "(Shows objects that have dropped out of scope or were deleted from the source)"
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Stale object report"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = Global.StagingMainUI.My.Resources.Resources.all_reports_16
        Me.KryptonHeaderGroup1.ValuesSecondary.Heading = ""
        '
        'SFD
        '
        Me.SFD.DefaultExt = "tab"
        Me.SFD.Filter = "Tab files|*.tab"
        Me.SFD.SupportMultiDottedExtensions = True
        Me.SFD.Title = "Select location and file name to export the current view"
        '
        'SourceGUIDDataGridViewTextBoxColumn
        '
        Me.SourceGUIDDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.SourceGUIDDataGridViewTextBoxColumn.DataPropertyName = "SourceGUID"
        Me.SourceGUIDDataGridViewTextBoxColumn.HeaderText = "Source AD GUID"
        Me.SourceGUIDDataGridViewTextBoxColumn.Name = "SourceGUIDDataGridViewTextBoxColumn"
        Me.SourceGUIDDataGridViewTextBoxColumn.ReadOnly = True
        Me.SourceGUIDDataGridViewTextBoxColumn.Width = 121
        '
        'TargetGUIDDataGridViewTextBoxColumn
        '
        Me.TargetGUIDDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.TargetGUIDDataGridViewTextBoxColumn.DataPropertyName = "TargetGUID"
        Me.TargetGUIDDataGridViewTextBoxColumn.HeaderText = "Target AD GUID"
        Me.TargetGUIDDataGridViewTextBoxColumn.Name = "TargetGUIDDataGridViewTextBoxColumn"
        Me.TargetGUIDDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetGUIDDataGridViewTextBoxColumn.Width = 119
        '
        'DisplayNameDataGridViewTextBoxColumn
        '
        Me.DisplayNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DisplayNameDataGridViewTextBoxColumn.DataPropertyName = "DisplayName"
        Me.DisplayNameDataGridViewTextBoxColumn.HeaderText = "Display Name"
        Me.DisplayNameDataGridViewTextBoxColumn.Name = "DisplayNameDataGridViewTextBoxColumn"
        Me.DisplayNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.DisplayNameDataGridViewTextBoxColumn.Width = 109
        '
        'SourceDistinguishedNameDataGridViewTextBoxColumn
        '
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn.DataPropertyName = "SourceDistinguishedName"
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn.HeaderText = "Source DistinguishedName"
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn.Name = "SourceDistinguishedNameDataGridViewTextBoxColumn"
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.SourceDistinguishedNameDataGridViewTextBoxColumn.Width = 179
        '
        'TargetDistinguishedNameDataGridViewTextBoxColumn
        '
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn.DataPropertyName = "TargetDistinguishedName"
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn.HeaderText = "Target DistinguishedName"
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn.Name = "TargetDistinguishedNameDataGridViewTextBoxColumn"
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetDistinguishedNameDataGridViewTextBoxColumn.Width = 177
        '
        'LastUpdatedDataGridViewTextBoxColumn
        '
        Me.LastUpdatedDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.LastUpdatedDataGridViewTextBoxColumn.DataPropertyName = "LastUpdated"
        Me.LastUpdatedDataGridViewTextBoxColumn.HeaderText = "Last Updated"
        Me.LastUpdatedDataGridViewTextBoxColumn.Name = "LastUpdatedDataGridViewTextBoxColumn"
        Me.LastUpdatedDataGridViewTextBoxColumn.ReadOnly = True
        Me.LastUpdatedDataGridViewTextBoxColumn.Width = 105
        '
        'IsStaleDataGridViewCheckBoxColumn
        '
        Me.IsStaleDataGridViewCheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.IsStaleDataGridViewCheckBoxColumn.DataPropertyName = "IsStale"
        Me.IsStaleDataGridViewCheckBoxColumn.HeaderText = "Is Stale"
        Me.IsStaleDataGridViewCheckBoxColumn.Name = "IsStaleDataGridViewCheckBoxColumn"
        Me.IsStaleDataGridViewCheckBoxColumn.ReadOnly = True
        Me.IsStaleDataGridViewCheckBoxColumn.ToolTipText = "If this object is stale (missing from the scope)"
        Me.IsStaleDataGridViewCheckBoxColumn.Visible = False
        Me.IsStaleDataGridViewCheckBoxColumn.Width = 53
        '
        'StaleCountDataGridViewTextBoxColumn
        '
        Me.StaleCountDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.StaleCountDataGridViewTextBoxColumn.DataPropertyName = "StaleCount"
        Me.StaleCountDataGridViewTextBoxColumn.HeaderText = "Stale Count (Number of times object has been missing)"
        Me.StaleCountDataGridViewTextBoxColumn.Name = "StaleCountDataGridViewTextBoxColumn"
        Me.StaleCountDataGridViewTextBoxColumn.ReadOnly = True
        Me.StaleCountDataGridViewTextBoxColumn.ToolTipText = "This shows the number of times the agreement has run and this object has been mis" & _
            "sing from the agreements scope"
        Me.StaleCountDataGridViewTextBoxColumn.Width = 328
        '
        'PurgeTargetSelectedStaleObjects
        '
        Me.PurgeTargetSelectedStaleObjects.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PurgeTargetSelectedStaleObjects.Image = Global.StagingMainUI.My.Resources.Resources.Aqua_Glass_Folders_Icon_07
        Me.PurgeTargetSelectedStaleObjects.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PurgeTargetSelectedStaleObjects.Name = "PurgeTargetSelectedStaleObjects"
        Me.PurgeTargetSelectedStaleObjects.Size = New System.Drawing.Size(23, 22)
        Me.PurgeTargetSelectedStaleObjects.Text = "Purge target selected objects"
        Me.PurgeTargetSelectedStaleObjects.ToolTipText = "This option will purge (delete) the selected objects from the target directory."
        Me.PurgeTargetSelectedStaleObjects.Visible = False
        '
        'FrmStaleAccounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 532)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmStaleAccounts"
        Me.Text = "Report view"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TsSynchDatabaseBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents KryptonDataGridView1 As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents TsSynchDatabaseBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SourceGUIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetGUIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DisplayNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceDistinguishedNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetDistinguishedNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LastUpdatedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsStaleDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents StaleCountDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PurgeTargetSelectedStaleObjects As System.Windows.Forms.ToolStripButton
End Class
