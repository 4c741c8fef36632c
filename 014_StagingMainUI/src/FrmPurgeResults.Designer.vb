<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPurgeResults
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
        Me.LvResults = New System.Windows.Forms.ListView()
        Me.ColDisplayName = New System.Windows.Forms.ColumnHeader()
        Me.ColStatus = New System.Windows.Forms.ColumnHeader()
        Me.ColSourceGuid = New System.Windows.Forms.ColumnHeader()
        Me.ColTargetGuid = New System.Windows.Forms.ColumnHeader()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LvResults
        '
        Me.LvResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LvResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColDisplayName, Me.ColStatus, Me.ColSourceGuid, Me.ColTargetGuid})
        Me.LvResults.FullRowSelect = True
        Me.LvResults.Location = New System.Drawing.Point(12, 12)
        Me.LvResults.Name = "LvResults"
        Me.LvResults.Size = New System.Drawing.Size(660, 300)
        Me.LvResults.View = System.Windows.Forms.View.Details
        Me.ColDisplayName.Text = "Display name"
        Me.ColDisplayName.Width = 160
        Me.ColStatus.Text = "Status"
        Me.ColStatus.Width = 220
        Me.ColSourceGuid.Text = "Source GUID"
        Me.ColSourceGuid.Width = 130
        Me.ColTargetGuid.Text = "Target GUID"
        Me.ColTargetGuid.Width = 130
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnClose.Location = New System.Drawing.Point(597, 320)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 25)
        Me.BtnClose.Text = "&Close"
        '
        'FrmPurgeResults
        '
        Me.AcceptButton = Me.BtnClose
        Me.CancelButton = Me.BtnClose
        Me.ClientSize = New System.Drawing.Size(684, 357)
        Me.Controls.Add(Me.LvResults)
        Me.Controls.Add(Me.BtnClose)
        Me.Name = "FrmPurgeResults"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Purge results"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LvResults As System.Windows.Forms.ListView
    Friend WithEvents ColDisplayName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColSourceGuid As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColTargetGuid As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnClose As System.Windows.Forms.Button
End Class
