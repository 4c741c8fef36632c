' Stand-in for Infragistics.Win.Misc.UltraButton, on the Windows Forms button.
Namespace Infragistics.Win.Misc

    Public Class UltraButton
        Inherits Button

        Private _appearance As Appearance

        Public Property ButtonStyle As UIElementButtonStyle
        Public Property ShowFocusRect As Boolean = True
        Public Property ShowOutline As Boolean = True
        Public Property UseHotTracking As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean

        Public Property Appearance As Appearance
            Get
                If _appearance Is Nothing Then Me.Appearance = New Appearance
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                value.Attach(Me)
            End Set
        End Property
    End Class

End Namespace
