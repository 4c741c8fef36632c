' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonCheckButton: a Windows Forms check box
' drawn as a button that stays pressed.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonCheckButton
        Inherits CheckBox

        Public Sub New()
            Appearance = Appearance.Button
            Values = New ContentValues(Me)
        End Sub

        Public ReadOnly Property Values As ContentValues
        Public Property ButtonStyle As ButtonStyle

        Public Shadows Property AutoSizeMode As AutoSizeMode
            Get
                Return GetAutoSizeMode()
            End Get
            Set(ByVal value As AutoSizeMode)
                SetAutoSizeMode(value)
            End Set
        End Property
    End Class

End Namespace
