<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionEditor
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtDC = New Ellerix.Components.TextWithLabel()
        Me.txtPassword = New Ellerix.Components.TextWithLabel()
        Me.txtAccount = New Ellerix.Components.TextWithLabel()
        Me.SuspendLayout()
        '
        'txtDC
        '
        Me.txtDC.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDC.BackColor = System.Drawing.Color.Transparent
        Me.txtDC.CaptionFixedWidth = True
        Me.txtDC.CaptionWidth = 90
        Me.txtDC.IgnoreOnValidation = False
        Me.txtDC.Label = "Server"
        Me.txtDC.Location = New System.Drawing.Point(3, 3)
        Me.txtDC.Name = "txtDC"
        Me.txtDC.NullText = ""
        Me.txtDC.NullTextColor = System.Drawing.Color.Empty
        Me.txtDC.NullTextFont = Nothing
        Me.txtDC.ReadOnly = False
        Me.txtDC.Size = New System.Drawing.Size(362, 27)
        Me.txtDC.TabIndex = 3
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.BackColor = System.Drawing.Color.Transparent
        Me.txtPassword.CaptionFixedWidth = True
        Me.txtPassword.CaptionWidth = 90
        Me.txtPassword.IgnoreOnValidation = False
        Me.txtPassword.Label = "Password"
        Me.txtPassword.Location = New System.Drawing.Point(3, 74)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.NullText = ""
        Me.txtPassword.NullTextColor = System.Drawing.Color.Empty
        Me.txtPassword.NullTextFont = Nothing
        Me.txtPassword.ReadOnly = False
        Me.txtPassword.Size = New System.Drawing.Size(362, 29)
        Me.txtPassword.TabIndex = 5
        '
        'txtAccount
        '
        Me.txtAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAccount.BackColor = System.Drawing.Color.Transparent
        Me.txtAccount.CaptionFixedWidth = True
        Me.txtAccount.CaptionWidth = 90
        Me.txtAccount.IgnoreOnValidation = False
        Me.txtAccount.Label = "Account"
        Me.txtAccount.Location = New System.Drawing.Point(3, 46)
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.NullText = "  Enter DOMAIN\username or user@domain.tld"
        Me.txtAccount.NullTextColor = System.Drawing.Color.Empty
        Me.txtAccount.NullTextFont = Nothing
        Me.txtAccount.ReadOnly = False
        Me.txtAccount.Size = New System.Drawing.Size(362, 29)
        Me.txtAccount.TabIndex = 4
        '
        'ConnectionEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.txtDC)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtAccount)
        Me.Name = "ConnectionEditor"
        Me.Size = New System.Drawing.Size(368, 106)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDC As Ellerix.Components.TextWithLabel
    Friend WithEvents txtPassword As Ellerix.Components.TextWithLabel
    Friend WithEvents txtAccount As Ellerix.Components.TextWithLabel

End Class
