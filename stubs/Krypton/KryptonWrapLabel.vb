' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonWrapLabel: a Windows Forms label whose text
' wraps within its width.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonWrapLabel
        Inherits Label
    End Class

End Namespace
