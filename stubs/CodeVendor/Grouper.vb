' Stand-in for CodeVendor.Controls.Grouper: a Windows Forms group box with its title and background
' colour; the border, gradient, image and shadow settings are held.
Namespace CodeVendor.Controls

    Public Class Grouper
        Inherits GroupBox

        Public Enum GroupBoxGradientMode
            None = 0
            Horizontal
            Vertical
            ForwardDiagonal
            BackwardDiagonal
        End Enum

        Private _backgroundColor As Color = SystemColors.Control

        Public Property BackgroundGradientColor As Color
        Public Property BackgroundGradientMode As GroupBoxGradientMode
        Public Property BorderColor As Color = Color.Black
        Public Property BorderThickness As Single = 1
        Public Property CustomGroupBoxColor As Color
        Public Property GroupImage As Image
        Public Property PaintGroupBox As Boolean
        Public Property RoundCorners As Integer
        Public Property ShadowColor As Color
        Public Property ShadowControl As Boolean
        Public Property ShadowThickness As Integer

        Public Property GroupTitle As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Public Property BackgroundColor As Color
            Get
                Return _backgroundColor
            End Get
            Set(ByVal value As Color)
                _backgroundColor = value
                BackColor = value
            End Set
        End Property
    End Class

End Namespace
