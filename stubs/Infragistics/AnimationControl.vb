' Stand-in for Infragistics.Win.Misc.CommonControls.AnimationControl. It does not play the AVI file
' it is given: while it plays it shows a moving busy bar instead.
Namespace Infragistics.Win.Misc.CommonControls

    Public Class AnimationControl
        Inherits Panel

        Private ReadOnly _bar As New ProgressBar With {.Dock = DockStyle.Fill, .Style = ProgressBarStyle.Marquee, .MarqueeAnimationSpeed = 0}

        Public Sub New()
            Controls.Add(_bar)
        End Sub

        Public Property FileName As String
        Public Property AutoCenter As Boolean
        Public Property UseTimer As Boolean

        Public Sub Play()
            _bar.MarqueeAnimationSpeed = 50
        End Sub

        Public Sub [Stop]()
            _bar.MarqueeAnimationSpeed = 0
        End Sub
    End Class

End Namespace
