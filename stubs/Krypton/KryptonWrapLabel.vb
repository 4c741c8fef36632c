' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonWrapLabel: a Windows Forms label whose text
' wraps within its width.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonWrapLabel
        Inherits Label

        Public Overrides Property AutoSize As Boolean
            Get
                Return MyBase.AutoSize
            End Get
            Set(ByVal value As Boolean)
                MyBase.AutoSize = value
                If value Then MaximumSize = New Size(Width, 0)
            End Set
        End Property
    End Class

End Namespace
