' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonBorderEdge: a thin line between controls.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonBorderEdge
        Inherits Control

        Public Sub New()
            ' The forms give the edge a transparent colour.
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            BackColor = SystemColors.ControlDark
            StateCommon = New PaletteState(Me)
            Size = New Size(50, 1)
        End Sub

        Public ReadOnly Property StateCommon As PaletteState
        Public Property PaletteMode As PaletteMode
    End Class

End Namespace
