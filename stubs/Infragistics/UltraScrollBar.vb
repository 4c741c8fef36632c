' Stand-in for Infragistics.Win.UltraWinScrollBar.UltraScrollBar, on the Windows Forms horizontal
' scroll bar, and the scroll bar look that grids and list views hold.
Namespace Infragistics.Win.UltraWinScrollBar

    Public Enum ScrollBarViewStyle
        [Default] = 0
        Standard
        Office2007
    End Enum

    Public Class ScrollBarLook
        Public Property Appearance As Appearance
        Public Property AppearanceHorizontal As Appearance
        Public Property AppearanceVertical As Appearance
        Public Property ButtonAppearance As Appearance
        Public Property ThumbAppearance As Appearance
        Public Property TrackAppearance As Appearance
        Public Property TrackAppearanceHorizontal As Appearance
        Public Property TrackAppearanceVertical As Appearance
        Public Property ShowMinMaxButtons As DefaultableBoolean
        Public Property ViewStyle As ScrollBarViewStyle
    End Class

    ''' <summary>The scroll bar's settings as one object; they act on the scroll bar itself.</summary>
    Public Class ScrollBarInfo
        Private ReadOnly _bar As UltraScrollBar

        Friend Sub New(ByVal bar As UltraScrollBar)
            _bar = bar
        End Sub

        Public Property ScrollBarLook As New ScrollBarLook
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property SetFocusOnClick As DefaultableBoolean

        Public Property Enabled As Boolean
            Get
                Return _bar.Enabled
            End Get
            Set(ByVal value As Boolean)
                _bar.Enabled = value
            End Set
        End Property

        Public Property LargeChange As Integer
            Get
                Return _bar.LargeChange
            End Get
            Set(ByVal value As Integer)
                _bar.LargeChange = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _bar.Maximum
            End Get
            Set(ByVal value As Integer)
                _bar.Maximum = value
            End Set
        End Property
    End Class

    Public Class UltraScrollBar
        Inherits HScrollBar

        Public Sub New()
            ScrollBarInfo = New ScrollBarInfo(Me)
        End Sub

        Public ReadOnly Property ScrollBarInfo As ScrollBarInfo
        Public Property NonAutoSize As Size
        Public Property ShowMinMaxButtons As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean

        ''' <summary>The highest value the thumb reaches by dragging.</summary>
        Public ReadOnly Property MaximumDragValue As Integer
            Get
                Return Maximum - LargeChange + 1
            End Get
        End Property
    End Class

End Namespace
