<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ADCredentialSelector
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
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.grpMain = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.lblURL = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.btnCopyURL = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnStartURL = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSelectCreds = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSaveCreds = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnOtherDCs = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.picWaiting = New System.Windows.Forms.PictureBox()
        Me.txtDC = New Ellerix.Components.ComboWithLabel()
        Me.txtPassword = New Ellerix.Components.TextWithLabel()
        Me.txtAccount = New Ellerix.Components.TextWithLabel()
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMain.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMain.Panel.SuspendLayout()
        Me.grpMain.SuspendLayout()
        CType(Me.picWaiting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDC.ComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Me.grpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMain.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Form
        Me.grpMain.HeaderVisibleSecondary = False
        Me.grpMain.Location = New System.Drawing.Point(0, 0)
        Me.grpMain.Name = "grpMain"
        '
        'grpMain.Panel
        '
        Me.grpMain.Panel.Controls.Add(Me.txtDC)
        Me.grpMain.Panel.Controls.Add(Me.lblURL)
        Me.grpMain.Panel.Controls.Add(Me.btnCopyURL)
        Me.grpMain.Panel.Controls.Add(Me.btnStartURL)
        Me.grpMain.Panel.Controls.Add(Me.btnSelectCreds)
        Me.grpMain.Panel.Controls.Add(Me.btnSaveCreds)
        Me.grpMain.Panel.Controls.Add(Me.txtPassword)
        Me.grpMain.Panel.Controls.Add(Me.txtAccount)
        Me.grpMain.Size = New System.Drawing.Size(398, 197)
        Me.grpMain.StateCommon.Back.Color1 = System.Drawing.Color.White
        Me.grpMain.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpMain.StateCommon.Border.Rounding = 6
        Me.grpMain.StateCommon.OverlayHeaders = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.grpMain.TabIndex = 0
        Me.grpMain.ValuesPrimary.Heading = "Credentials Selector"
        Me.grpMain.ValuesPrimary.Image = Nothing
        '
        'lblURL
        '
        Me.lblURL.AutoSize = False
        Me.lblURL.Location = New System.Drawing.Point(146, 151)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(233, 19)
        Me.lblURL.TabIndex = 7
        Me.lblURL.TabStop = False
        Me.lblURL.Values.Text = "lblWebRequestURL"
        Me.lblURL.Visible = False
        '
        'btnCopyURL
        '
        Me.btnCopyURL.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnCopyURL.Enabled = False
        Me.btnCopyURL.Location = New System.Drawing.Point(121, 149)
        Me.btnCopyURL.Name = "btnCopyURL"
        Me.btnCopyURL.Size = New System.Drawing.Size(19, 19)
        Me.btnCopyURL.StateCommon.Content.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnCopyURL.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnCopyURL.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopyURL.TabIndex = 6
        Me.btnCopyURL.Values.Image = My.Resources.Resources.document
        Me.btnCopyURL.Values.Text = ""
        '
        'btnStartURL
        '
        Me.btnStartURL.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnStartURL.Location = New System.Drawing.Point(13, 149)
        Me.btnStartURL.Name = "btnStartURL"
        Me.btnStartURL.Size = New System.Drawing.Size(102, 19)
        Me.btnStartURL.StateCommon.Content.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnStartURL.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartURL.TabIndex = 5
        Me.btnStartURL.Values.Text = "Enable Web Request"
        '
        'btnSelectCreds
        '
        Me.btnSelectCreds.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnSelectCreds.Location = New System.Drawing.Point(109, 124)
        Me.btnSelectCreds.Name = "btnSelectCreds"
        Me.btnSelectCreds.Size = New System.Drawing.Size(90, 19)
        Me.btnSelectCreds.StateCommon.Content.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnSelectCreds.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectCreds.TabIndex = 4
        Me.btnSelectCreds.Values.Text = "Select &Credentials"
        '
        'btnSaveCreds
        '
        Me.btnSaveCreds.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnSaveCreds.Location = New System.Drawing.Point(13, 124)
        Me.btnSaveCreds.Name = "btnSaveCreds"
        Me.btnSaveCreds.Size = New System.Drawing.Size(90, 19)
        Me.btnSaveCreds.StateCommon.Content.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.btnSaveCreds.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveCreds.TabIndex = 3
        Me.btnSaveCreds.Values.Text = "&Save Credentials"
        '
        'btnOtherDCs
        '
        Me.btnOtherDCs.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.DropDown
        Me.btnOtherDCs.UniqueName = "B7D188A2B7AB455FB7D188A2B7AB455F"
        Me.btnOtherDCs.Visible = False
        '
        'picWaiting
        '
        Me.picWaiting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picWaiting.BackColor = System.Drawing.Color.Transparent
        Me.picWaiting.Image = My.Resources.Resources.pageloading
        Me.picWaiting.Location = New System.Drawing.Point(272, 142)
        Me.picWaiting.Name = "picWaiting"
        Me.picWaiting.Size = New System.Drawing.Size(110, 19)
        Me.picWaiting.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picWaiting.TabIndex = 6
        Me.picWaiting.TabStop = False
        Me.picWaiting.Visible = False
        '
        'txtDC
        '
        Me.txtDC.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDC.BackColor = System.Drawing.Color.Transparent
        Me.txtDC.Caption.AutoSize = False
        Me.txtDC.Caption.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtDC.Caption.Location = New System.Drawing.Point(2, 2)
        Me.txtDC.Caption.Name = "Caption"
        Me.txtDC.Caption.Size = New System.Drawing.Size(90, 23)
        Me.txtDC.Caption.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDC.Caption.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.txtDC.Caption.TabIndex = 0
        Me.txtDC.Caption.Values.Text = "Server"
        Me.txtDC.CaptionFixedWidth = True
        Me.txtDC.CaptionWidth = 90
        Me.txtDC.CausesValidation = False
        '
        'txtDC.ComboBox
        '
        Me.txtDC.ComboBox.AlwaysInEditMode = True
        Appearance13.FontData.Name = "Segoe UI"
        Appearance13.FontData.SizeInPoints = 8.0!
        Me.txtDC.ComboBox.Appearance = Appearance13
        Me.txtDC.ComboBox.AutoSize = False
        Me.txtDC.ComboBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.txtDC.ComboBox.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005Button
        Me.txtDC.ComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDC.ComboBox.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Never
        Me.txtDC.ComboBox.Location = New System.Drawing.Point(0, 0)
        Me.txtDC.ComboBox.Name = "ComboBox"
        Me.txtDC.ComboBox.Size = New System.Drawing.Size(268, 21)
        Me.txtDC.ComboBox.TabIndex = 0
        Me.txtDC.ComboBox.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.txtDC.ComboBox.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.txtDC.DropDownWidth = 0
        Me.txtDC.Editable = True
        Me.txtDC.IgnoreOnValidation = False
        Me.txtDC.Label = "Server"
        Me.txtDC.Location = New System.Drawing.Point(13, 13)
        Me.txtDC.Name = "txtDC"
        Me.txtDC.ReadOnly = False
        Me.txtDC.Size = New System.Drawing.Size(366, 29)
        Me.txtDC.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.BackColor = System.Drawing.Color.Transparent
        Me.txtPassword.Caption.AutoSize = False
        Me.txtPassword.Caption.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtPassword.Caption.Location = New System.Drawing.Point(2, 2)
        Me.txtPassword.Caption.Name = "Caption"
        Me.txtPassword.Caption.Size = New System.Drawing.Size(90, 23)
        Me.txtPassword.Caption.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Caption.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.txtPassword.Caption.TabIndex = 0
        Me.txtPassword.Caption.Values.Text = "Password"
        Me.txtPassword.CaptionFixedWidth = True
        Me.txtPassword.CaptionWidth = 90
        Me.txtPassword.CausesValidation = False
        Me.txtPassword.IgnoreOnValidation = False
        Me.txtPassword.Label = "Password"
        Me.txtPassword.Location = New System.Drawing.Point(13, 87)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.NullText = ""
        Me.txtPassword.NullTextColor = System.Drawing.SystemColors.ControlText
        Me.txtPassword.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ReadOnly = False
        Me.txtPassword.Size = New System.Drawing.Size(366, 29)
        Me.txtPassword.TabIndex = 2
        '
        'txtPassword.TextBox
        '
        Me.txtPassword.TextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPassword.TextBox.Location = New System.Drawing.Point(0, 0)
        Me.txtPassword.TextBox.Name = "TextBox"
        Me.txtPassword.TextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
        Me.txtPassword.TextBox.Size = New System.Drawing.Size(268, 22)
        Me.txtPassword.TextBox.StateCommon.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.txtPassword.TextBox.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtPassword.TextBox.StateCommon.Content.Font = New System.Drawing.Font("Wingdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.txtPassword.TextBox.TabIndex = 0
        '
        'txtAccount
        '
        Me.txtAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAccount.BackColor = System.Drawing.Color.Transparent
        Me.txtAccount.Caption.AutoSize = False
        Me.txtAccount.Caption.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAccount.Caption.Location = New System.Drawing.Point(2, 2)
        Me.txtAccount.Caption.Name = "Caption"
        Me.txtAccount.Caption.Size = New System.Drawing.Size(90, 23)
        Me.txtAccount.Caption.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAccount.Caption.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.txtAccount.Caption.TabIndex = 0
        Me.txtAccount.Caption.Values.Text = "Account"
        Me.txtAccount.CaptionFixedWidth = True
        Me.txtAccount.CaptionWidth = 90
        Me.txtAccount.CausesValidation = False
        Me.txtAccount.IgnoreOnValidation = False
        Me.txtAccount.Label = "Account"
        Me.txtAccount.Location = New System.Drawing.Point(13, 59)
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.NullText = "   enter DOM\user or user@domain.com"
        Me.txtAccount.NullTextColor = System.Drawing.Color.Gray
        Me.txtAccount.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAccount.ReadOnly = False
        Me.txtAccount.Size = New System.Drawing.Size(366, 29)
        Me.txtAccount.TabIndex = 1
        '
        'txtAccount.TextBox
        '
        Me.txtAccount.TextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtAccount.TextBox.Location = New System.Drawing.Point(0, 2)
        Me.txtAccount.TextBox.Name = "TextBox"
        Me.txtAccount.TextBox.Size = New System.Drawing.Size(268, 19)
        Me.txtAccount.TextBox.StateCommon.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.txtAccount.TextBox.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtAccount.TextBox.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAccount.TextBox.TabIndex = 0
        Me.txtAccount.TextBox.Text = ""
        '
        'ADCredentialSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.picWaiting)
        Me.Controls.Add(Me.grpMain)
        Me.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ADCredentialSelector"
        Me.Size = New System.Drawing.Size(398, 197)
        CType(Me.grpMain.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.Panel.ResumeLayout(False)
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.ResumeLayout(False)
        CType(Me.picWaiting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDC.ComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPassword As Ellerix.Components.TextWithLabel
    Friend WithEvents txtAccount As Ellerix.Components.TextWithLabel
    Friend WithEvents btnSelectCreds As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSaveCreds As ComponentFactory.Krypton.Toolkit.KryptonButton
    Public WithEvents grpMain As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnOtherDCs As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents picWaiting As System.Windows.Forms.PictureBox
    Private WithEvents lblURL As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Friend WithEvents btnCopyURL As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnStartURL As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents txtDC As Ellerix.Components.ComboWithLabel
End Class
