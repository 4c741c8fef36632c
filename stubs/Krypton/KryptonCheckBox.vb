' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonCheckBox, on the Windows Forms check box.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonCheckBox
        Inherits CheckBox

        Public Sub New()
            Values = New ContentValues(Me)
            StateCommon = New PaletteState(Me)
        End Sub

        Public ReadOnly Property Values As ContentValues
        Public ReadOnly Property StateCommon As PaletteState
        Public Property PaletteMode As PaletteMode
        Public Property LabelStyle As LabelStyle
    End Class

End Namespace
