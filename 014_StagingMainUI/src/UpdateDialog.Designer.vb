<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateDialog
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
        Me.LblVersions = New System.Windows.Forms.Label()
        Me.TxtDetails = New System.Windows.Forms.TextBox()
        Me.BtnDownload = New System.Windows.Forms.Button()
        Me.BtnLater = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblVersions
        '
        Me.LblVersions.Location = New System.Drawing.Point(12, 9)
        Me.LblVersions.Name = "LblVersions"
        Me.LblVersions.Size = New System.Drawing.Size(420, 40)
        '
        'TxtDetails
        '
        Me.TxtDetails.Location = New System.Drawing.Point(12, 52)
        Me.TxtDetails.Multiline = True
        Me.TxtDetails.Name = "TxtDetails"
        Me.TxtDetails.ReadOnly = True
        Me.TxtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDetails.Size = New System.Drawing.Size(420, 150)
        '
        'BtnDownload
        '
        Me.BtnDownload.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.BtnDownload.Location = New System.Drawing.Point(226, 212)
        Me.BtnDownload.Name = "BtnDownload"
        Me.BtnDownload.Size = New System.Drawing.Size(100, 25)
        Me.BtnDownload.Text = "&Download now"
        '
        'BtnLater
        '
        Me.BtnLater.DialogResult = System.Windows.Forms.DialogResult.No
        Me.BtnLater.Location = New System.Drawing.Point(332, 212)
        Me.BtnLater.Name = "BtnLater"
        Me.BtnLater.Size = New System.Drawing.Size(100, 25)
        Me.BtnLater.Text = "&Not now"
        '
        'UpdateDialog
        '
        Me.AcceptButton = Me.BtnDownload
        Me.CancelButton = Me.BtnLater
        Me.ClientSize = New System.Drawing.Size(444, 249)
        Me.Controls.Add(Me.LblVersions)
        Me.Controls.Add(Me.TxtDetails)
        Me.Controls.Add(Me.BtnDownload)
        Me.Controls.Add(Me.BtnLater)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Update available"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblVersions As System.Windows.Forms.Label
    Friend WithEvents TxtDetails As System.Windows.Forms.TextBox
    Friend WithEvents BtnDownload As System.Windows.Forms.Button
    Friend WithEvents BtnLater As System.Windows.Forms.Button
End Class
