<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ADTree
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
        Dim appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ADTree))
        Dim Root As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Me.tree = New Infragistics.Win.UltraWinTree.UltraTree
        CType(Me.tree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tree
        '
        appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        Me.tree.Appearance = appearance1
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.HideSelection = False
        Me.tree.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.tree.Location = New System.Drawing.Point(0, 0)
        Me.tree.Name = "tree"
        Me.tree.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Root.Text = "Root"
        Me.tree.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {Root})
        Me.tree.PathSeparator = "///"
        Me.tree.Size = New System.Drawing.Size(161, 154)
        Me.tree.TabIndex = 0
        '
        'ADTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Controls.Add(Me.tree)
        Me.Name = "ADTree"
        Me.Size = New System.Drawing.Size(161, 154)
        CType(Me.tree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tree As Infragistics.Win.UltraWinTree.UltraTree

End Class
