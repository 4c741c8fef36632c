' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonSplitContainer: a Windows Forms split
' container whose two sides each hold a Krypton panel.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonSplitContainer
        Inherits SplitContainer

        Public Sub New()
            Panel1 = New KryptonPanel With {.Dock = DockStyle.Fill}
            Panel2 = New KryptonPanel With {.Dock = DockStyle.Fill}
            MyBase.Panel1.Controls.Add(Panel1)
            MyBase.Panel2.Controls.Add(Panel2)
        End Sub

        Public Shadows ReadOnly Property Panel1 As KryptonPanel
        Public Shadows ReadOnly Property Panel2 As KryptonPanel
        Public Property PaletteMode As PaletteMode
    End Class

End Namespace
