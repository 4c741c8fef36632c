' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonDataGridView, on the Windows Forms grid.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonDataGridView
        Inherits DataGridView

        Public Property PaletteMode As PaletteMode
    End Class

End Namespace
