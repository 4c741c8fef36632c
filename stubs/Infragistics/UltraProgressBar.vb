' Stand-in for Infragistics.Win.UltraWinProgressBar.UltraProgressBar, on the Windows Forms
' progress bar.
Namespace Infragistics.Win.UltraWinProgressBar

    Public Class UltraProgressBar
        Inherits ProgressBar

        Public Property Appearance As Appearance
        Public Property FillAppearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property SegmentWidth As Integer
        Public Property TextVisible As Boolean
        Public Property UseOsThemes As DefaultableBoolean

        ''' <summary>Moves the bar on by an amount, no further than its maximum.</summary>
        Public Sub IncrementValue(ByVal amount As Integer)
            Value = Math.Max(Minimum, Math.Min(Maximum, Value + amount))
        End Sub
    End Class

End Namespace
