' Stand-in for Infragistics.Win.UltraWinDock.DockableWindow: a panel that holds docked controls.
Namespace Infragistics.Win.UltraWinDock

    Public Class DockableWindow
        Inherits Panel
    End Class

End Namespace
