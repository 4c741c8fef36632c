' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonButton, on the Windows Forms button.
Namespace ComponentFactory.Krypton.Toolkit

    Public Enum ButtonStyle
        Standalone = 0
        LowProfile
    End Enum

    Public Class KryptonButton
        Inherits Button

        Public Sub New()
            Values = New ContentValues(Me)
            StateCommon = New PaletteState(Me)
            StateNormal = New PaletteState(Me)
        End Sub

        Public ReadOnly Property Values As ContentValues
        Public ReadOnly Property StateCommon As PaletteState
        Public ReadOnly Property StateNormal As PaletteState
        Public Property PaletteMode As PaletteMode
        Public Property ToolTipBody As String
        Public Property UniqueName As String
        Public Property Edge As PaletteRelativeEdgeAlign

        Private _buttonStyle As ButtonStyle

        Public Property ButtonStyle As ButtonStyle
            Get
                Return _buttonStyle
            End Get
            Set(ByVal value As ButtonStyle)
                _buttonStyle = value
                FlatStyle = If(value = ButtonStyle.LowProfile, FlatStyle.Flat, FlatStyle.Standard)
                If value = ButtonStyle.LowProfile Then FlatAppearance.BorderSize = 0
            End Set
        End Property
    End Class

End Namespace
