' Stand-in for PureComponents.EntrySet.Controls.Header: a title bar with text and an image.
Namespace PureComponents.EntrySet.Controls

    Public Class HeaderBorderStyle
        Public Property LineColor As Color
        Public Property FadeColor As Color
        Public Property Width As Integer
    End Class

    Public Class HeaderStyle
        Public Property Font As Font
        Public Property BorderTop As New HeaderBorderStyle
        Public Property BorderBottom As New HeaderBorderStyle
        Public Property BorderLeft As New HeaderBorderStyle
        Public Property BorderRight As New HeaderBorderStyle
    End Class

    Public Class Header
        Inherits Label

        Private _style As New HeaderStyle

        ''' <summary>The header's font and borders; the font is shown.</summary>
        Public Property Style As HeaderStyle
            Get
                Return _style
            End Get
            Set(ByVal value As HeaderStyle)
                _style = value
                If value.Font IsNot Nothing Then Font = value.Font
            End Set
        End Property
    End Class

End Namespace
