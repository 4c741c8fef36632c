<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCredentials
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCredentials))
        Dim UltraListViewSubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("username")
        Dim UltraListViewSubItemColumn2 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("created")
        Dim UltraListViewSubItemColumn3 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("password")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.grpMain = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnSelect = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnSpacer1 = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnNew = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnRemove = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnEdit = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.lvCredentials = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMain.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMain.Panel.SuspendLayout()
        Me.grpMain.SuspendLayout()
        CType(Me.lvCredentials, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.grpMain)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(608, 263)
        Me.KryptonPanel.TabIndex = 0
        '
        'grpMain
        '
        Me.grpMain.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnSelect, Me.btnSpacer1, Me.btnNew, Me.btnRemove, Me.btnEdit, Me.btnCancel})
        Me.grpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMain.HeaderStyleSecondary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Primary
        Me.grpMain.HeaderVisiblePrimary = False
        Me.grpMain.Location = New System.Drawing.Point(0, 0)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        '
        'grpMain.Panel
        '
        Me.grpMain.Panel.Controls.Add(Me.lvCredentials)
        Me.grpMain.Size = New System.Drawing.Size(608, 263)
        Me.grpMain.StateCommon.HeaderSecondary.Content.LongText.Color1 = System.Drawing.Color.Transparent
        Me.grpMain.TabIndex = 0
        Me.grpMain.ValuesPrimary.Image = CType(resources.GetObject("grpMain.ValuesPrimary.Image"), System.Drawing.Image)
        Me.grpMain.ValuesSecondary.Description = " "
        Me.grpMain.ValuesSecondary.Heading = " "
        '
        'btnSelect
        '
        Me.btnSelect.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnSelect.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.Secondary
        Me.btnSelect.Image = My.Resources.Resources.check2
        Me.btnSelect.Text = "Use Selected"
        Me.btnSelect.UniqueName = "D37E8B036C4D4B80D37E8B036C4D4B80"
        '
        'btnSpacer1
        '
        Me.btnSpacer1.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnSpacer1.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.Secondary
        Me.btnSpacer1.Text = "||"
        Me.btnSpacer1.UniqueName = "5793BEC768AA4C0A5793BEC768AA4C0A"
        '
        'btnNew
        '
        Me.btnNew.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.Secondary
        Me.btnNew.Image = My.Resources.Resources.add2
        Me.btnNew.Text = "New"
        Me.btnNew.UniqueName = "481BCAA352CC4ABD481BCAA352CC4ABD"
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnRemove.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.Secondary
        Me.btnRemove.Image = My.Resources.Resources.delete2
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UniqueName = "33377A20F2C648C233377A20F2C648C2"
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnEdit.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.Secondary
        Me.btnEdit.Image = My.Resources.Resources.edit
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UniqueName = "73BE567852E84CE973BE567852E84CE9"
        '
        'btnCancel
        '
        Me.btnCancel.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Inherit
        Me.btnCancel.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.Secondary
        Me.btnCancel.Image = My.Resources.Resources.redo
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UniqueName = "EE2F26A38B444EE5EE2F26A38B444EE5"
        '
        'lvCredentials
        '
        Me.lvCredentials.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvCredentials.ItemSettings.DefaultImage = My.Resources.Resources.key1
        Me.lvCredentials.ItemSettings.HotTracking = True
        Me.lvCredentials.Location = New System.Drawing.Point(0, 0)
        Me.lvCredentials.MainColumn.DataType = GetType(String)
        Me.lvCredentials.MainColumn.Key = "server"
        Me.lvCredentials.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lvCredentials.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lvCredentials.MainColumn.Text = "Server / Credential Name"
        Me.lvCredentials.Name = "lvCredentials"
        Me.lvCredentials.ScrollBarLook.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.Office2007
        Me.lvCredentials.Size = New System.Drawing.Size(606, 231)
        UltraListViewSubItemColumn1.DataType = GetType(String)
        UltraListViewSubItemColumn1.Key = "username"
        UltraListViewSubItemColumn1.Text = "User Name"
        UltraListViewSubItemColumn2.DataType = GetType(Date)
        UltraListViewSubItemColumn2.Key = "created"
        UltraListViewSubItemColumn2.Text = "Created"
        UltraListViewSubItemColumn3.DataType = GetType(Boolean)
        UltraListViewSubItemColumn3.Key = "password"
        UltraListViewSubItemColumn3.Text = "Password Saved?"
        Me.lvCredentials.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn1, UltraListViewSubItemColumn2, UltraListViewSubItemColumn3})
        Me.lvCredentials.TabIndex = 0
        Me.lvCredentials.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance1.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
        Appearance1.BorderColor = System.Drawing.Color.LightBlue
        Appearance1.BorderColor2 = System.Drawing.Color.White
        Me.lvCredentials.ViewSettingsDetails.ColumnHeaderAppearance = Appearance1
        Me.lvCredentials.ViewSettingsDetails.ColumnHeaderBorderStyle = CType(14, Infragistics.Win.UIElementBorderStyle)
        Me.lvCredentials.ViewSettingsDetails.FullRowSelect = True
        Me.lvCredentials.ViewSettingsTiles.ItemSize = New System.Drawing.Size(440, 0)
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lvCredentials.ViewSettingsTiles.SubItemAppearance = Appearance2
        Me.lvCredentials.ViewSettingsTiles.SubItemsVisibleByDefault = True
        Me.lvCredentials.ViewSettingsTiles.TextAreaAlignment = Infragistics.Win.UltraWinListView.TextAreaAlignment.Centered
        '
        'KryptonPalette
        '
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'frmCredentials
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 263)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCredentials"
        Me.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.StateCommon.Header.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.StateCommon.Header.Content.ShortText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text = " Credentials Selector"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        CType(Me.grpMain.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.Panel.ResumeLayout(False)
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.ResumeLayout(False)
        CType(Me.lvCredentials, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents grpMain As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents lvCredentials As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents btnNew As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnSelect As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnRemove As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnEdit As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnSpacer1 As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents KryptonPalette As ComponentFactory.Krypton.Toolkit.KryptonPalette
End Class
