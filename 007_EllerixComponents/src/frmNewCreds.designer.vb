<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewCreds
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.footer = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnSave = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnOk = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.ConnectionEditor1 = New Ellerix.Components.ConnectionEditor()
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.btnURL = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnStartWeb = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnCopyURL = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.ConnectionEditor1)
        Me.KryptonPanel.Controls.Add(Me.footer)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(426, 171)
        Me.KryptonPanel.StateCommon.Color1 = System.Drawing.Color.White
        Me.KryptonPanel.TabIndex = 0
        '
        'footer
        '
        Me.footer.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnCancel, Me.btnSave, Me.btnOk, Me.btnURL, Me.btnCopyURL, Me.btnStartWeb})
        Me.footer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footer.Location = New System.Drawing.Point(0, 143)
        Me.footer.Name = "footer"
        Me.footer.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.footer.Size = New System.Drawing.Size(426, 28)
        Me.footer.TabIndex = 1
        Me.footer.Values.Description = ""
        Me.footer.Values.Heading = ""
        Me.footer.Values.Image = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UniqueName = "D9C1D8174DC44D8ED9C1D8174DC44D8E"
        '
        'btnSave
        '
        Me.btnSave.Text = "&Save and Use"
        Me.btnSave.UniqueName = "8915A6946C0D49AC8915A6946C0D49AC"
        '
        'btnOk
        '
        Me.btnOk.Text = "&Use"
        Me.btnOk.UniqueName = "F73DDA2C550940D2E78EB8D98ED2197C"
        '
        'KryptonManager
        '
        Me.KryptonManager.GlobalPalette = Me.KryptonPalette
        Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
        '
        'ConnectionEditor1
        '
        Me.ConnectionEditor1.BackColor = System.Drawing.Color.Transparent
        Me.ConnectionEditor1.Location = New System.Drawing.Point(29, 20)
        Me.ConnectionEditor1.Name = "ConnectionEditor1"
        Me.ConnectionEditor1.Password = ""
        Me.ConnectionEditor1.Server = ""
        Me.ConnectionEditor1.Size = New System.Drawing.Size(368, 106)
        Me.ConnectionEditor1.TabIndex = 2
        Me.ConnectionEditor1.Username = ""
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
        'btnURL
        '
        Me.btnURL.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnURL.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnURL.Text = "http://{0}:{1}"
        Me.btnURL.UniqueName = "E749D2B35F8F431DB8B9538E57C762DB"
        Me.btnURL.Visible = False
        '
        'btnStartWeb
        '
        Me.btnStartWeb.Checked = ComponentFactory.Krypton.Toolkit.ButtonCheckState.Checked
        Me.btnStartWeb.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnStartWeb.Image = My.Resources.Resources.network
        Me.btnStartWeb.ToolTipBody = "This will start/stop a dynamic web service to which an external user may connect" & _
    " to securely transfer a credential to this host."
        Me.btnStartWeb.ToolTipTitle = "Start Web Request Service"
        Me.btnStartWeb.UniqueName = "E9DE2218BC0B4B4B6282FF9D6631979A"
        '
        'btnCopyURL
        '
        Me.btnCopyURL.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnCopyURL.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnCopyURL.Image = My.Resources.Resources.document
        Me.btnCopyURL.ToolTipBody = "Copy URL to Clipboard"
        Me.btnCopyURL.UniqueName = "3DD996CA0C5E42CCE3B7CA061CBE0772"
        '
        'frmNewCreds
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 171)
        Me.ControlBox = False
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmNewCreds"
        Me.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Credentials"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents footer As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents btnSave As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents ConnectionEditor1 As ConnectionEditor
    Friend WithEvents btnOk As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnURL As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnStartWeb As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnCopyURL As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents KryptonPalette As ComponentFactory.Krypton.Toolkit.KryptonPalette
End Class
