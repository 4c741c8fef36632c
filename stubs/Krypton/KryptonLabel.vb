' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonLabel, on the Windows Forms label.
Namespace ComponentFactory.Krypton.Toolkit

    Public Enum LabelStyle
        NormalControl = 0
        NormalPanel
        TitleControl
    End Enum

    Public Class KryptonLabel
        Inherits Label

        Public Sub New()
            AutoSize = True
            Values = New ContentValues(Me)
            StateCommon = New PaletteState(Me)
            StateNormal = New PaletteState(Me)
        End Sub

        Public ReadOnly Property Values As ContentValues
        Public ReadOnly Property StateCommon As PaletteState
        Public ReadOnly Property StateNormal As PaletteState
        Public Property PaletteMode As PaletteMode
        Public Property LabelStyle As LabelStyle
    End Class

End Namespace
