Imports ComponentFactory.Krypton.Toolkit
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmObjectTypes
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
        Dim appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmObjectTypes))
        Me.grpCustom = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.txtCustomFilter = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.chkCustom = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.panelMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.KryptonCheckBox8 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonCheckBox7 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonCheckBox6 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonCheckBox5 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonCheckBox4 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonCheckBox3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonCheckBox2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.hdr1 = New ComponentFactory.Krypton.Toolkit.KryptonHeader
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        CType(Me.grpCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCustom.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCustom.Panel.SuspendLayout()
        Me.grpCustom.SuspendLayout()
        CType(Me.txtCustomFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panelMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCustom
        '
        Me.grpCustom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpCustom.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GroupBackRibbon
        Me.grpCustom.GroupBorderStyle = ComponentFactory.Krypton.Toolkit.PaletteBorderStyle.HeaderForm
        Me.grpCustom.Location = New System.Drawing.Point(4, 128)
        Me.grpCustom.Name = "grpCustom"
        '
        'grpCustom.Panel
        '
        Me.grpCustom.Panel.Controls.Add(Me.txtCustomFilter)
        Me.grpCustom.Panel.Controls.Add(Me.chkCustom)
        Me.grpCustom.Size = New System.Drawing.Size(562, 51)
        Me.grpCustom.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top
        Me.grpCustom.StateCommon.Border.Rounding = 0
        Me.grpCustom.StateCommon.Border.Width = 1
        Me.grpCustom.TabIndex = 14
        '
        'txtCustomFilter
        '
        Me.txtCustomFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance13.BorderColor = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.txtCustomFilter.Appearance = appearance13
        Me.txtCustomFilter.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.txtCustomFilter.Enabled = False
        Me.txtCustomFilter.Location = New System.Drawing.Point(13, 23)
        Me.txtCustomFilter.Name = "txtCustomFilter"
        Me.txtCustomFilter.NullText = "<enter an LDAP search filter here>"
        appearance48.FontData.Name = "Arial"
        appearance48.FontData.SizeInPoints = 7.0!
        appearance48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(222, Byte), Integer))
        appearance48.TextHAlignAsString = "Center"
        Me.txtCustomFilter.NullTextAppearance = appearance48
        Me.txtCustomFilter.Size = New System.Drawing.Size(538, 21)
        Me.txtCustomFilter.TabIndex = 1
        Me.txtCustomFilter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkCustom
        '
        Me.chkCustom.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkCustom.Location = New System.Drawing.Point(2, 3)
        Me.chkCustom.Name = "chkCustom"
        Me.chkCustom.Size = New System.Drawing.Size(62, 16)
        Me.chkCustom.TabIndex = 0
        Me.chkCustom.Text = "Custom"
        Me.chkCustom.Values.Text = "Custom"
        '
        'panelMain
        '
        Me.panelMain.AutoScroll = True
        Me.panelMain.Controls.Add(Me.KryptonCheckBox8)
        Me.panelMain.Controls.Add(Me.KryptonCheckBox7)
        Me.panelMain.Controls.Add(Me.KryptonCheckBox6)
        Me.panelMain.Controls.Add(Me.KryptonCheckBox5)
        Me.panelMain.Controls.Add(Me.KryptonCheckBox4)
        Me.panelMain.Controls.Add(Me.KryptonCheckBox3)
        Me.panelMain.Controls.Add(Me.KryptonCheckBox2)
        Me.panelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelMain.Location = New System.Drawing.Point(4, 0)
        Me.panelMain.Name = "panelMain"
        Me.panelMain.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.FormMain
        Me.panelMain.Size = New System.Drawing.Size(562, 128)
        Me.panelMain.TabIndex = 15
        '
        'KryptonCheckBox8
        '
        Me.KryptonCheckBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox8.Location = New System.Drawing.Point(0, 96)
        Me.KryptonCheckBox8.Name = "KryptonCheckBox8"
        Me.KryptonCheckBox8.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox8.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox8.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox8.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox8.TabIndex = 6
        Me.KryptonCheckBox8.Text = "Servers"
        Me.KryptonCheckBox8.Values.ExtraText = "(objectclass=server)"
        Me.KryptonCheckBox8.Values.Text = "Servers"
        '
        'KryptonCheckBox7
        '
        Me.KryptonCheckBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox7.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox7.Location = New System.Drawing.Point(0, 80)
        Me.KryptonCheckBox7.Name = "KryptonCheckBox7"
        Me.KryptonCheckBox7.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox7.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox7.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox7.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox7.TabIndex = 5
        Me.KryptonCheckBox7.Text = "Computers"
        Me.KryptonCheckBox7.Values.ExtraText = "(objectclass=computer)"
        Me.KryptonCheckBox7.Values.Text = "Computers"
        '
        'KryptonCheckBox6
        '
        Me.KryptonCheckBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox6.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox6.Location = New System.Drawing.Point(0, 64)
        Me.KryptonCheckBox6.Name = "KryptonCheckBox6"
        Me.KryptonCheckBox6.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox6.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox6.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox6.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox6.TabIndex = 4
        Me.KryptonCheckBox6.Text = "Mailbox Users"
        Me.KryptonCheckBox6.Values.ExtraText = "(&(objectclass=user)(mailnickname=*)(homemdb=*)(legacyexchangedn=*))"
        Me.KryptonCheckBox6.Values.Text = "Mailbox Users"
        '
        'KryptonCheckBox5
        '
        Me.KryptonCheckBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox5.Location = New System.Drawing.Point(0, 48)
        Me.KryptonCheckBox5.Name = "KryptonCheckBox5"
        Me.KryptonCheckBox5.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox5.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox5.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox5.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox5.TabIndex = 3
        Me.KryptonCheckBox5.Text = "Mail Users"
        Me.KryptonCheckBox5.Values.ExtraText = "(&(objectclass=user)(targetaddress=*)(mailnickname=*)(legacyexchangedn=*))"
        Me.KryptonCheckBox5.Values.Text = "Mail Users"
        '
        'KryptonCheckBox4
        '
        Me.KryptonCheckBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox4.Location = New System.Drawing.Point(0, 32)
        Me.KryptonCheckBox4.Name = "KryptonCheckBox4"
        Me.KryptonCheckBox4.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox4.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox4.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox4.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox4.TabIndex = 2
        Me.KryptonCheckBox4.Text = "Contacts"
        Me.KryptonCheckBox4.Values.ExtraText = "(objectclass=contact)"
        Me.KryptonCheckBox4.Values.Text = "Contacts"
        '
        'KryptonCheckBox3
        '
        Me.KryptonCheckBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox3.Location = New System.Drawing.Point(0, 16)
        Me.KryptonCheckBox3.Name = "KryptonCheckBox3"
        Me.KryptonCheckBox3.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox3.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox3.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox3.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox3.TabIndex = 1
        Me.KryptonCheckBox3.Text = "Groups"
        Me.KryptonCheckBox3.Values.ExtraText = "(objectclass=group)"
        Me.KryptonCheckBox3.Values.Text = "Groups"
        '
        'KryptonCheckBox2
        '
        Me.KryptonCheckBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonCheckBox2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.KryptonCheckBox2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonCheckBox2.Name = "KryptonCheckBox2"
        Me.KryptonCheckBox2.Size = New System.Drawing.Size(562, 16)
        Me.KryptonCheckBox2.StateCommon.LongText.Color1 = System.Drawing.Color.Gray
        Me.KryptonCheckBox2.StateCommon.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonCheckBox2.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonCheckBox2.TabIndex = 0
        Me.KryptonCheckBox2.Text = "Users"
        Me.KryptonCheckBox2.Values.ExtraText = "(objectclass=user)"
        Me.KryptonCheckBox2.Values.Text = "Users"
        '
        'hdr1
        '
        Me.hdr1.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnOK, Me.btnCancel})
        Me.hdr1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.hdr1.Location = New System.Drawing.Point(4, 179)
        Me.hdr1.Name = "hdr1"
        Me.hdr1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.hdr1.Size = New System.Drawing.Size(562, 28)
        Me.hdr1.TabIndex = 16
        Me.hdr1.Values.Description = " "
        Me.hdr1.Values.Heading = ""
        Me.hdr1.Values.Image = Nothing
        '
        'btnOK
        '
        Me.btnOK.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
        Me.btnOK.Text = "&Ok"
        Me.btnOK.UniqueName = "AB3FD6586D0840CA03B89D1DF1C34007"
        '
        'btnCancel
        '
        Me.btnCancel.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UniqueName = "0C4352F632414BCF1A9CAF81676EC2A9"
        '
        'frmObjectTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(570, 211)
        Me.ControlBox = False
        Me.Controls.Add(Me.panelMain)
        Me.Controls.Add(Me.grpCustom)
        Me.Controls.Add(Me.hdr1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmObjectTypes"
        Me.Padding = New System.Windows.Forms.Padding(4, 0, 4, 4)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Object Types to Show"
        CType(Me.grpCustom.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCustom.Panel.ResumeLayout(False)
        Me.grpCustom.Panel.PerformLayout()
        CType(Me.grpCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCustom.ResumeLayout(False)
        CType(Me.txtCustomFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panelMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelMain.ResumeLayout(False)
        Me.panelMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpCustom As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents txtCustomFilter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents chkCustom As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents panelMain As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonCheckBox2 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonCheckBox7 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonCheckBox6 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonCheckBox5 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonCheckBox4 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonCheckBox3 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonCheckBox8 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents hdr1 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
End Class
