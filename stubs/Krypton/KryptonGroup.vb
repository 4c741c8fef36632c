' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonGroup: a bordered group whose panel holds
' its controls.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonGroup
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            Panel = New KryptonPanel With {.Dock = DockStyle.Fill}
            StateCommon = New PaletteState(Panel)
            StateNormal = New PaletteState(Panel)
            BorderStyle = BorderStyle.FixedSingle
            Controls.Add(Panel)
        End Sub

        Public ReadOnly Property Panel As KryptonPanel
        Public ReadOnly Property StateCommon As PaletteState
        Public ReadOnly Property StateNormal As PaletteState
        Public Property PaletteMode As PaletteMode
        Public Property GroupBackStyle As PaletteBackStyle
        Public Property GroupBorderStyle As PaletteBorderStyle

        ''' <summary>The panel takes the group's inside at once, also while layout is suspended, as the
        ''' controls the designer anchors in it are placed against that size.</summary>
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            If Panel IsNot Nothing Then LayoutEngine.Layout(Me, New LayoutEventArgs(Panel, "Bounds"))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
