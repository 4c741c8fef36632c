' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonPalette: a custom palette whose settings
' are held.
Namespace ComponentFactory.Krypton.Toolkit

    ''' <summary>One style of a palette, with its common state.</summary>
    Public Class PaletteStyle
        Public ReadOnly Property StateCommon As New PaletteState(Nothing)
    End Class

    Public Class PaletteButtonStyles
        Public ReadOnly Property ButtonCommon As New PaletteStyle
    End Class

    Public Class PaletteHeaderStyles
        Public ReadOnly Property HeaderCommon As New PaletteStyle
    End Class

    Public Class KryptonPalette
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property BasePaletteMode As PaletteMode
        Public Property BaseRenderMode As RendererMode
        Public ReadOnly Property ButtonStyles As New PaletteButtonStyles
        Public ReadOnly Property Common As New PaletteStyle
        Public ReadOnly Property HeaderStyles As New PaletteHeaderStyles
    End Class

End Namespace
