' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonTextBox, on the Windows Forms text box.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonTextBox
        Inherits TextBox

        Public Sub New()
            StateCommon = New PaletteState(Me)
        End Sub

        Public ReadOnly Property StateCommon As PaletteState
        Public Property PaletteMode As PaletteMode
    End Class

End Namespace
