Namespace Ellerix.Licensing.MMMLicenseWizard

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class FrmExportToCloud
        Inherits System.Windows.Forms.Form

        Private Sub InitializeComponent()
            Me.lblAvailable = New System.Windows.Forms.Label()
            Me.numQuantity = New System.Windows.Forms.NumericUpDown()
            Me.txtEmail = New System.Windows.Forms.TextBox()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.txtDescription = New System.Windows.Forms.TextBox()
            Me.btnExport = New System.Windows.Forms.Button()
            Dim lblQuantity As New System.Windows.Forms.Label()
            Dim lblEmail As New System.Windows.Forms.Label()
            Dim lblPassword As New System.Windows.Forms.Label()
            Dim lblDescription As New System.Windows.Forms.Label()
            CType(Me.numQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            Me.lblAvailable.Location = New System.Drawing.Point(12, 12)
            Me.lblAvailable.Size = New System.Drawing.Size(360, 20)
            lblQuantity.Text = "Quantity to export:"
            lblQuantity.Location = New System.Drawing.Point(12, 42)
            lblQuantity.Size = New System.Drawing.Size(120, 20)
            Me.numQuantity.Location = New System.Drawing.Point(140, 40)
            lblEmail.Text = "E-mail address:"
            lblEmail.Location = New System.Drawing.Point(12, 72)
            lblEmail.Size = New System.Drawing.Size(120, 20)
            Me.txtEmail.Location = New System.Drawing.Point(140, 70)
            Me.txtEmail.Size = New System.Drawing.Size(232, 20)
            lblPassword.Text = "Password:"
            lblPassword.Location = New System.Drawing.Point(12, 102)
            lblPassword.Size = New System.Drawing.Size(120, 20)
            Me.txtPassword.Location = New System.Drawing.Point(140, 100)
            Me.txtPassword.Size = New System.Drawing.Size(232, 20)
            Me.txtPassword.UseSystemPasswordChar = True
            lblDescription.Text = "Description:"
            lblDescription.Location = New System.Drawing.Point(12, 132)
            lblDescription.Size = New System.Drawing.Size(120, 20)
            Me.txtDescription.Location = New System.Drawing.Point(140, 130)
            Me.txtDescription.Size = New System.Drawing.Size(232, 20)
            Me.btnExport.Text = "&Export to cloud"
            Me.btnExport.Location = New System.Drawing.Point(252, 166)
            Me.btnExport.Size = New System.Drawing.Size(120, 26)
            Me.ClientSize = New System.Drawing.Size(384, 204)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblAvailable, lblQuantity, Me.numQuantity, lblEmail, Me.txtEmail, lblPassword, Me.txtPassword, lblDescription, Me.txtDescription, Me.btnExport})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Export Licenses to cloud"
            CType(Me.numQuantity, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents lblAvailable As System.Windows.Forms.Label
        Friend WithEvents numQuantity As System.Windows.Forms.NumericUpDown
        Friend WithEvents txtEmail As System.Windows.Forms.TextBox
        Friend WithEvents txtPassword As System.Windows.Forms.TextBox
        Friend WithEvents txtDescription As System.Windows.Forms.TextBox
        Friend WithEvents btnExport As System.Windows.Forms.Button

        Public Sub New()
            InitializeComponent()
        End Sub

    End Class

End Namespace
