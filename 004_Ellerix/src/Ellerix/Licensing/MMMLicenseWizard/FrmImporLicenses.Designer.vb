Namespace Ellerix.Licensing.MMMLicenseWizard

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class FrmImporLicenses
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.txtEmail = New System.Windows.Forms.TextBox()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.btnCheck = New System.Windows.Forms.Button()
            Me.lstTransfers = New System.Windows.Forms.ListBox()
            Me.btnImport = New System.Windows.Forms.Button()
            Dim lblEmail As New System.Windows.Forms.Label()
            Dim lblPassword As New System.Windows.Forms.Label()
            Me.SuspendLayout()
            lblEmail.Text = "E-mail address:"
            lblEmail.Location = New System.Drawing.Point(12, 14)
            lblEmail.Size = New System.Drawing.Size(120, 20)
            Me.txtEmail.Location = New System.Drawing.Point(140, 12)
            Me.txtEmail.Size = New System.Drawing.Size(232, 20)
            lblPassword.Text = "Password:"
            lblPassword.Location = New System.Drawing.Point(12, 44)
            lblPassword.Size = New System.Drawing.Size(120, 20)
            Me.txtPassword.Location = New System.Drawing.Point(140, 42)
            Me.txtPassword.Size = New System.Drawing.Size(232, 20)
            Me.txtPassword.UseSystemPasswordChar = True
            Me.btnCheck.Text = "&Look for license transfers"
            Me.btnCheck.Location = New System.Drawing.Point(212, 72)
            Me.btnCheck.Size = New System.Drawing.Size(160, 26)
            Me.lstTransfers.Location = New System.Drawing.Point(12, 108)
            Me.lstTransfers.Size = New System.Drawing.Size(360, 95)
            Me.btnImport.Text = "&Import the selected transfer"
            Me.btnImport.Location = New System.Drawing.Point(212, 212)
            Me.btnImport.Size = New System.Drawing.Size(160, 26)
            Me.ClientSize = New System.Drawing.Size(384, 250)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {lblEmail, Me.txtEmail, lblPassword, Me.txtPassword, Me.btnCheck, Me.lstTransfers, Me.btnImport})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Import licenses from cloud"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents txtEmail As System.Windows.Forms.TextBox
        Friend WithEvents txtPassword As System.Windows.Forms.TextBox
        Friend WithEvents btnCheck As System.Windows.Forms.Button
        Friend WithEvents lstTransfers As System.Windows.Forms.ListBox
        Friend WithEvents btnImport As System.Windows.Forms.Button

        Public Sub New()
            InitializeComponent()
        End Sub

    End Class

End Namespace
