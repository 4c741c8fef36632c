' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonForm, on the Windows Forms form.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonForm
        Inherits Form

        Public Sub New()
            StateCommon = New PaletteState(Me)
        End Sub

        Public ReadOnly Property StateCommon As PaletteState
        Public Property PaletteMode As PaletteMode
        Public Property TextExtra As String
    End Class

End Namespace
