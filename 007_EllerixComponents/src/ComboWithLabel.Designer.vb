<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboWithLabel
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
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grpBorder = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.grpTextBorder = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.cboComboBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblCaption = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.grpBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBorder.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBorder.Panel.SuspendLayout()
        Me.grpBorder.SuspendLayout()
        CType(Me.grpTextBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpTextBorder.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTextBorder.Panel.SuspendLayout()
        Me.grpTextBorder.SuspendLayout()
        CType(Me.cboComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpBorder
        '
        Me.grpBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBorder.GroupBackStyle = CType(0, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.grpBorder.Location = New System.Drawing.Point(0, 0)
        Me.grpBorder.Name = "Border"
        Me.grpBorder.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        '
        'grpBorder.Panel
        '
        Me.grpBorder.Panel.Controls.Add(Me.grpTextBorder)
        Me.grpBorder.Panel.Controls.Add(Me.lblCaption)
        Me.grpBorder.Panel.Padding = New System.Windows.Forms.Padding(2)
        Me.grpBorder.Size = New System.Drawing.Size(384, 25)
        Me.grpBorder.TabIndex = 0
        '
        'grpTextBorder
        '
        Me.grpTextBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTextBorder.Location = New System.Drawing.Point(44, 2)
        Me.grpTextBorder.Name = "TextBorder"
        Me.grpTextBorder.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        '
        'grpTextBorder.Panel
        '
        Me.grpTextBorder.Panel.Controls.Add(Me.cboComboBox)
        Me.grpTextBorder.Size = New System.Drawing.Size(336, 19)
        Me.grpTextBorder.TabIndex = 1
        '
        'cboComboBox
        '
        Appearance29.FontData.SizeInPoints = 7.0!
        Me.cboComboBox.Appearance = Appearance29
        Me.cboComboBox.AutoSize = False
        Me.cboComboBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.cboComboBox.ButtonStyle = CType(17, Infragistics.Win.UIElementButtonStyle)
        Me.cboComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboComboBox.Location = New System.Drawing.Point(0, 0)
        Me.cboComboBox.Name = "ComboBox"
        Me.cboComboBox.Size = New System.Drawing.Size(334, 17)
        Me.cboComboBox.TabIndex = 0
        Me.cboComboBox.UseFlatMode = Infragistics.Win.DefaultableBoolean.True
        Me.cboComboBox.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
        '
        'lblCaption
        '
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCaption.Location = New System.Drawing.Point(2, 2)
        Me.lblCaption.Name = "Caption"
        Me.lblCaption.Size = New System.Drawing.Size(42, 19)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Caption"
        Me.lblCaption.Values.ExtraText = ""
        Me.lblCaption.Values.Image = Nothing
        Me.lblCaption.Values.Text = "Caption"
        '
        'ComboWithLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.grpBorder)
        Me.Name = "ComboWithLabel"
        Me.Size = New System.Drawing.Size(384, 25)
        CType(Me.grpBorder.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBorder.Panel.ResumeLayout(False)
        Me.grpBorder.Panel.PerformLayout()
        CType(Me.grpBorder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBorder.ResumeLayout(False)
        CType(Me.grpTextBorder.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTextBorder.Panel.ResumeLayout(False)
        CType(Me.grpTextBorder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTextBorder.ResumeLayout(False)
        CType(Me.cboComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpBorder As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents lblCaption As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents grpTextBorder As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents cboComboBox As Infragistics.Win.UltraWinEditors.UltraComboEditor

End Class
