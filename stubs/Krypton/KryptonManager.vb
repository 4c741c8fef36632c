' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonManager: holds the global palette choice.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonManager
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property GlobalPaletteMode As PaletteModeManager
        Public Property GlobalPalette As KryptonPalette
    End Class

End Namespace
