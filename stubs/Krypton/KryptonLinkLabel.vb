' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonLinkLabel, on the Windows Forms link label.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonLinkLabel
        Inherits LinkLabel

        Public Sub New()
            AutoSize = True
            Values = New ContentValues(Me)
        End Sub

        Public ReadOnly Property Values As ContentValues
        Public Property PaletteMode As PaletteMode
    End Class

End Namespace
