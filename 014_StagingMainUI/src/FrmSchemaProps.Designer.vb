<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSchemaProps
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.GridProps = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.SourcePropColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetPropColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsEnabledColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ClearPropColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.RenameWithPrefixColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PrefixColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RenameWithSuffixColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SuffixColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PnlButtons = New System.Windows.Forms.Panel()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        CType(Me.GridProps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.GridProps)
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Schema Property Editor"
        Me.KryptonHeaderGroup1.ValuesPrimary.Description = "Choose the schema attributes this agreement replicates"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = My.Resources.Resources.activedirectory
        Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
        '
        'GridProps
        '
        Me.GridProps.AllowUserToAddRows = False
        Me.GridProps.AllowUserToDeleteRows = False
        Me.GridProps.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourcePropColumn, Me.TargetPropColumn, Me.IsEnabledColumn, Me.ClearPropColumn, Me.RenameWithPrefixColumn, Me.PrefixColumn, Me.RenameWithSuffixColumn, Me.SuffixColumn})
        Me.GridProps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridProps.Name = "GridProps"
        Me.SourcePropColumn.HeaderText = "Source attribute"
        Me.SourcePropColumn.Name = "SourcePropColumn"
        Me.SourcePropColumn.ReadOnly = True
        Me.TargetPropColumn.HeaderText = "Target attribute"
        Me.TargetPropColumn.Name = "TargetPropColumn"
        Me.TargetPropColumn.ReadOnly = True
        Me.IsEnabledColumn.HeaderText = "Replicate"
        Me.IsEnabledColumn.Name = "IsEnabledColumn"
        Me.ClearPropColumn.HeaderText = "Clear on target if empty"
        Me.ClearPropColumn.Name = "ClearPropColumn"
        Me.RenameWithPrefixColumn.HeaderText = "Add prefix"
        Me.RenameWithPrefixColumn.Name = "RenameWithPrefixColumn"
        Me.PrefixColumn.HeaderText = "Prefix"
        Me.PrefixColumn.Name = "PrefixColumn"
        Me.RenameWithSuffixColumn.HeaderText = "Add suffix"
        Me.RenameWithSuffixColumn.Name = "RenameWithSuffixColumn"
        Me.SuffixColumn.HeaderText = "Suffix"
        Me.SuffixColumn.Name = "SuffixColumn"
        '
        'PnlButtons
        '
        Me.PnlButtons.Controls.Add(Me.BtnOK)
        Me.PnlButtons.Controls.Add(Me.BtnCancel)
        Me.PnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlButtons.Name = "PnlButtons"
        Me.PnlButtons.Size = New System.Drawing.Size(700, 40)
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(532, 8)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 25)
        Me.BtnOK.Text = "&OK"
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(613, 8)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancel.Text = "&Cancel"
        '
        'FrmSchemaProps
        '
        Me.AcceptButton = Me.BtnOK
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(700, 480)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Controls.Add(Me.PnlButtons)
        Me.Name = "FrmSchemaProps"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schema Property Editor"
        CType(Me.GridProps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlButtons.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents GridProps As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents SourcePropColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetPropColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsEnabledColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ClearPropColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents RenameWithPrefixColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PrefixColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RenameWithSuffixColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SuffixColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PnlButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
