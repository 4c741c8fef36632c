<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGridviewInventory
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGridviewInventory))
        Me.KryptonDataGridView1 = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.IDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AgreementTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetObjectType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDCNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetDCNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasRunDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TotalProcessedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalCompletedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalFailedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalSkippedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HostDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LogsPathDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastRunDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TblAgreementsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DSAgreementsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DS_Agreements = New StagingMainUI.DS_Agreements()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.FilterAllAgreementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterByTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlyMailenabledAgreementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlyGroupAgreementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlyContactAgreementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlyMailboxenabledAgreementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterByRunStateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterByIssueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButton_ExporttoFIle = New System.Windows.Forms.ToolStripButton()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ViewLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblAgreementsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSAgreementsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DS_Agreements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonDataGridView1
        '
        Me.KryptonDataGridView1.AllowUserToAddRows = False
        Me.KryptonDataGridView1.AllowUserToDeleteRows = False
        Me.KryptonDataGridView1.AllowUserToOrderColumns = True
        Me.KryptonDataGridView1.AutoGenerateColumns = False
        Me.KryptonDataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.KryptonDataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IDDataGridViewTextBoxColumn, Me.NameDataGridViewTextBoxColumn, Me.AgreementTypeDataGridViewTextBoxColumn, Me.TargetObjectType, Me.SourceDCNameDataGridViewTextBoxColumn, Me.TargetDCNameDataGridViewTextBoxColumn, Me.HasRunDataGridViewCheckBoxColumn, Me.TotalProcessedDataGridViewTextBoxColumn, Me.TotalCompletedDataGridViewTextBoxColumn, Me.TotalFailedDataGridViewTextBoxColumn, Me.TotalSkippedDataGridViewTextBoxColumn, Me.DescriptionDataGridViewTextBoxColumn, Me.HostDataGridViewTextBoxColumn, Me.LogsPathDataGridViewTextBoxColumn, Me.LastRunDataGridViewTextBoxColumn})
        Me.KryptonDataGridView1.DataSource = Me.TblAgreementsBindingSource
        Me.KryptonDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonDataGridView1.Location = New System.Drawing.Point(0, 25)
        Me.KryptonDataGridView1.MultiSelect = False
        Me.KryptonDataGridView1.Name = "KryptonDataGridView1"
        Me.KryptonDataGridView1.ReadOnly = True
        Me.KryptonDataGridView1.RowHeadersVisible = False
        Me.KryptonDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.KryptonDataGridView1.ShowEditingIcon = False
        Me.KryptonDataGridView1.Size = New System.Drawing.Size(941, 438)
        Me.KryptonDataGridView1.TabIndex = 0
        '
        'IDDataGridViewTextBoxColumn
        '
        Me.IDDataGridViewTextBoxColumn.DataPropertyName = "ID"
        Me.IDDataGridViewTextBoxColumn.HeaderText = "ID"
        Me.IDDataGridViewTextBoxColumn.Name = "IDDataGridViewTextBoxColumn"
        Me.IDDataGridViewTextBoxColumn.ReadOnly = True
        Me.IDDataGridViewTextBoxColumn.Visible = False
        Me.IDDataGridViewTextBoxColumn.Width = 47
        '
        'NameDataGridViewTextBoxColumn
        '
        Me.NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.NameDataGridViewTextBoxColumn.HeaderText = "Agreement Name"
        Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
        Me.NameDataGridViewTextBoxColumn.ReadOnly = True
        Me.NameDataGridViewTextBoxColumn.Width = 130
        '
        'AgreementTypeDataGridViewTextBoxColumn
        '
        Me.AgreementTypeDataGridViewTextBoxColumn.DataPropertyName = "AgreementType"
        Me.AgreementTypeDataGridViewTextBoxColumn.HeaderText = "Agreement Type"
        Me.AgreementTypeDataGridViewTextBoxColumn.Name = "AgreementTypeDataGridViewTextBoxColumn"
        Me.AgreementTypeDataGridViewTextBoxColumn.ReadOnly = True
        Me.AgreementTypeDataGridViewTextBoxColumn.Width = 124
        '
        'TargetObjectType
        '
        Me.TargetObjectType.DataPropertyName = "TargetObjectType"
        Me.TargetObjectType.HeaderText = "Target Object Type"
        Me.TargetObjectType.Name = "TargetObjectType"
        Me.TargetObjectType.ReadOnly = True
        Me.TargetObjectType.Width = 137
        '
        'SourceDCNameDataGridViewTextBoxColumn
        '
        Me.SourceDCNameDataGridViewTextBoxColumn.DataPropertyName = "SourceDCName"
        Me.SourceDCNameDataGridViewTextBoxColumn.HeaderText = "Source DC"
        Me.SourceDCNameDataGridViewTextBoxColumn.Name = "SourceDCNameDataGridViewTextBoxColumn"
        Me.SourceDCNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.SourceDCNameDataGridViewTextBoxColumn.Width = 91
        '
        'TargetDCNameDataGridViewTextBoxColumn
        '
        Me.TargetDCNameDataGridViewTextBoxColumn.DataPropertyName = "TargetDCName"
        Me.TargetDCNameDataGridViewTextBoxColumn.HeaderText = "Target DC"
        Me.TargetDCNameDataGridViewTextBoxColumn.Name = "TargetDCNameDataGridViewTextBoxColumn"
        Me.TargetDCNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetDCNameDataGridViewTextBoxColumn.Width = 89
        '
        'HasRunDataGridViewCheckBoxColumn
        '
        Me.HasRunDataGridViewCheckBoxColumn.DataPropertyName = "HasRun"
        Me.HasRunDataGridViewCheckBoxColumn.HeaderText = "Has Run"
        Me.HasRunDataGridViewCheckBoxColumn.Name = "HasRunDataGridViewCheckBoxColumn"
        Me.HasRunDataGridViewCheckBoxColumn.ReadOnly = True
        Me.HasRunDataGridViewCheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.HasRunDataGridViewCheckBoxColumn.Width = 80
        '
        'TotalProcessedDataGridViewTextBoxColumn
        '
        Me.TotalProcessedDataGridViewTextBoxColumn.DataPropertyName = "TotalProcessed"
        Me.TotalProcessedDataGridViewTextBoxColumn.HeaderText = "Total Processed"
        Me.TotalProcessedDataGridViewTextBoxColumn.Name = "TotalProcessedDataGridViewTextBoxColumn"
        Me.TotalProcessedDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalProcessedDataGridViewTextBoxColumn.Width = 119
        '
        'TotalCompletedDataGridViewTextBoxColumn
        '
        Me.TotalCompletedDataGridViewTextBoxColumn.DataPropertyName = "TotalCompleted"
        Me.TotalCompletedDataGridViewTextBoxColumn.HeaderText = "Total Completed"
        Me.TotalCompletedDataGridViewTextBoxColumn.Name = "TotalCompletedDataGridViewTextBoxColumn"
        Me.TotalCompletedDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalCompletedDataGridViewTextBoxColumn.Width = 125
        '
        'TotalFailedDataGridViewTextBoxColumn
        '
        Me.TotalFailedDataGridViewTextBoxColumn.DataPropertyName = "TotalFailed"
        Me.TotalFailedDataGridViewTextBoxColumn.HeaderText = "Total Failed"
        Me.TotalFailedDataGridViewTextBoxColumn.Name = "TotalFailedDataGridViewTextBoxColumn"
        Me.TotalFailedDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalFailedDataGridViewTextBoxColumn.Width = 97
        '
        'TotalSkippedDataGridViewTextBoxColumn
        '
        Me.TotalSkippedDataGridViewTextBoxColumn.DataPropertyName = "TotalSkipped"
        Me.TotalSkippedDataGridViewTextBoxColumn.HeaderText = "Total Skipped"
        Me.TotalSkippedDataGridViewTextBoxColumn.Name = "TotalSkippedDataGridViewTextBoxColumn"
        Me.TotalSkippedDataGridViewTextBoxColumn.ReadOnly = True
        Me.TotalSkippedDataGridViewTextBoxColumn.Width = 108
        '
        'DescriptionDataGridViewTextBoxColumn
        '
        Me.DescriptionDataGridViewTextBoxColumn.DataPropertyName = "Description"
        Me.DescriptionDataGridViewTextBoxColumn.HeaderText = "Description"
        Me.DescriptionDataGridViewTextBoxColumn.Name = "DescriptionDataGridViewTextBoxColumn"
        Me.DescriptionDataGridViewTextBoxColumn.ReadOnly = True
        Me.DescriptionDataGridViewTextBoxColumn.Width = 96
        '
        'HostDataGridViewTextBoxColumn
        '
        Me.HostDataGridViewTextBoxColumn.DataPropertyName = "Host"
        Me.HostDataGridViewTextBoxColumn.HeaderText = "Host"
        Me.HostDataGridViewTextBoxColumn.Name = "HostDataGridViewTextBoxColumn"
        Me.HostDataGridViewTextBoxColumn.ReadOnly = True
        Me.HostDataGridViewTextBoxColumn.Width = 61
        '
        'LogsPathDataGridViewTextBoxColumn
        '
        Me.LogsPathDataGridViewTextBoxColumn.DataPropertyName = "LogsPath"
        Me.LogsPathDataGridViewTextBoxColumn.HeaderText = "LogsDirectory Path"
        Me.LogsPathDataGridViewTextBoxColumn.Name = "LogsPathDataGridViewTextBoxColumn"
        Me.LogsPathDataGridViewTextBoxColumn.ReadOnly = True
        Me.LogsPathDataGridViewTextBoxColumn.Width = 136
        '
        'LastRunDataGridViewTextBoxColumn
        '
        Me.LastRunDataGridViewTextBoxColumn.DataPropertyName = "LastRun"
        Me.LastRunDataGridViewTextBoxColumn.HeaderText = "Last Run"
        Me.LastRunDataGridViewTextBoxColumn.Name = "LastRunDataGridViewTextBoxColumn"
        Me.LastRunDataGridViewTextBoxColumn.ReadOnly = True
        Me.LastRunDataGridViewTextBoxColumn.Width = 81
        '
        'TblAgreementsBindingSource
        '
        Me.TblAgreementsBindingSource.DataSource = Me.DSAgreementsBindingSource
        Me.TblAgreementsBindingSource.DataMember = "Tbl_Agreements"
        '
        'DSAgreementsBindingSource
        '
        Me.DSAgreementsBindingSource.DataSource = Me.DS_Agreements
        Me.DSAgreementsBindingSource.Position = 0
        '
        'DS_Agreements
        '
        Me.DS_Agreements.DataSetName = "DS_Agreements"
        Me.DS_Agreements.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "LastRun"
        Me.DataGridViewTextBoxColumn1.HeaderText = "LastRun"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "LastRun"
        Me.DataGridViewTextBoxColumn2.HeaderText = "LastRun"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        Me.KryptonHeaderGroup1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.KryptonDataGridView1)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.StatusStrip1)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.ToolStrip1)
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(943, 517)
        Me.KryptonHeaderGroup1.TabIndex = 1
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Agreements Inventory Report"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = My.Resources.Resources.all_reports_16
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 463)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(941, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.ToolStripLabel1, Me.ToolStripButton_ExporttoFIle})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(941, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilterAllAgreementsToolStripMenuItem, Me.FilterByTypeToolStripMenuItem, Me.FilterByRunStateToolStripMenuItem, Me.FilterByIssueToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.copy_16
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(97, 22)
        Me.ToolStripDropDownButton1.Text = "Filter report"
        '
        'FilterAllAgreementsToolStripMenuItem
        '
        Me.FilterAllAgreementsToolStripMenuItem.Name = "FilterAllAgreementsToolStripMenuItem"
        Me.FilterAllAgreementsToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.FilterAllAgreementsToolStripMenuItem.Text = "Show all (no filter)"
        '
        'FilterByTypeToolStripMenuItem
        '
        Me.FilterByTypeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnlyMailenabledAgreementsToolStripMenuItem, Me.OnlyGroupAgreementsToolStripMenuItem, Me.OnlyContactAgreementsToolStripMenuItem, Me.OnlyMailboxenabledAgreementsToolStripMenuItem})
        Me.FilterByTypeToolStripMenuItem.Name = "FilterByTypeToolStripMenuItem"
        Me.FilterByTypeToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.FilterByTypeToolStripMenuItem.Text = "Filter by agreement source object type"
        '
        'OnlyMailenabledAgreementsToolStripMenuItem
        '
        Me.OnlyMailenabledAgreementsToolStripMenuItem.Name = "OnlyMailenabledAgreementsToolStripMenuItem"
        Me.OnlyMailenabledAgreementsToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.OnlyMailenabledAgreementsToolStripMenuItem.Text = "Only Mail-enabled user Agreements"
        '
        'OnlyGroupAgreementsToolStripMenuItem
        '
        Me.OnlyGroupAgreementsToolStripMenuItem.Name = "OnlyGroupAgreementsToolStripMenuItem"
        Me.OnlyGroupAgreementsToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.OnlyGroupAgreementsToolStripMenuItem.Text = "Only Group Agreements"
        '
        'OnlyContactAgreementsToolStripMenuItem
        '
        Me.OnlyContactAgreementsToolStripMenuItem.Name = "OnlyContactAgreementsToolStripMenuItem"
        Me.OnlyContactAgreementsToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.OnlyContactAgreementsToolStripMenuItem.Text = "Only Contact Agreements"
        '
        'OnlyMailboxenabledAgreementsToolStripMenuItem
        '
        Me.OnlyMailboxenabledAgreementsToolStripMenuItem.Name = "OnlyMailboxenabledAgreementsToolStripMenuItem"
        Me.OnlyMailboxenabledAgreementsToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.OnlyMailboxenabledAgreementsToolStripMenuItem.Text = "Only Mailbox-enabled user Agreements"
        '
        'FilterByRunStateToolStripMenuItem
        '
        Me.FilterByRunStateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem, Me.OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem})
        Me.FilterByRunStateToolStripMenuItem.Name = "FilterByRunStateToolStripMenuItem"
        Me.FilterByRunStateToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.FilterByRunStateToolStripMenuItem.Text = "Filter by run state"
        '
        'OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem
        '
        Me.OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem.Name = "OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem"
        Me.OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem.Size = New System.Drawing.Size(316, 22)
        Me.OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem.Text = "Only agreements that have been run once"
        '
        'OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem
        '
        Me.OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem.Name = "OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem"
        Me.OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem.Size = New System.Drawing.Size(316, 22)
        Me.OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem.Text = "Only agreements that have not been run once"
        '
        'FilterByIssueToolStripMenuItem
        '
        Me.FilterByIssueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem, Me.ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem})
        Me.FilterByIssueToolStripMenuItem.Name = "FilterByIssueToolStripMenuItem"
        Me.FilterByIssueToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.FilterByIssueToolStripMenuItem.Text = "Filter by issue"
        '
        'ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem
        '
        Me.ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem.Name = "ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem"
        Me.ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem.Size = New System.Drawing.Size(319, 22)
        Me.ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem.Text = "Show only agreements with failed objects"
        '
        'ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem
        '
        Me.ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem.Name = "ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem"
        Me.ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem.Size = New System.Drawing.Size(319, 22)
        Me.ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem.Text = "Show only agreements with non-failed objects"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(13, 22)
        Me.ToolStripLabel1.Text = "0"
        '
        'ToolStripButton_ExporttoFIle
        '
        Me.ToolStripButton_ExporttoFIle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_ExporttoFIle.Image = My.Resources.Resources.exportlisticon
        Me.ToolStripButton_ExporttoFIle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_ExporttoFIle.Name = "ToolStripButton_ExporttoFIle"
        Me.ToolStripButton_ExporttoFIle.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton_ExporttoFIle.Text = "Export view to file"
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
        Me.ViewLogsToolStripMenuItem.Text = "&View Logs"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "LastRun"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Last Run"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 81
        '
        'SFD
        '
        Me.SFD.DefaultExt = "tab"
        Me.SFD.Filter = "Tab files|*.tab"
        Me.SFD.SupportMultiDottedExtensions = True
        Me.SFD.Title = "Select location and file name to export the current view"
        '
        'FrmGridviewInventory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(943, 517)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmGridviewInventory"
        Me.Text = "Report view"
        CType(Me.KryptonDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblAgreementsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSAgreementsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DS_Agreements, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonDataGridView1 As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents TblAgreementsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents DSAgreementsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents DS_Agreements As StagingMainUI.DS_Agreements
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ViewLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents FilterAllAgreementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterByTypeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlyGroupAgreementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlyContactAgreementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlyMailenabledAgreementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlyMailboxenabledAgreementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterByRunStateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AgreementTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetObjectType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceDCNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetDCNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HasRunDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LastRunDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalProcessedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalCompletedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalFailedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalSkippedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HostDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LogsPathDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FilterByIssueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripButton_ExporttoFIle As System.Windows.Forms.ToolStripButton
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
End Class
