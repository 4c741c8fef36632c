' Stand-in for Infragistics.Win.Misc.UltraPopupControlContainer: shows its control in a drop-down
' below another control, and raises Closed when it goes away.
Namespace Infragistics.Win.Misc

    Public Class UltraPopupControlContainer
        Inherits Component

        Private _dropDown As ToolStripDropDown

        Public Event Closed As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property PopupControl As Control

        Public Sub Show(ByVal owner As Control, ByVal location As Point)
            Close()
            _dropDown = New ToolStripDropDown With {.Padding = Padding.Empty}
            _dropDown.Items.Add(New ToolStripControlHost(PopupControl) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .Size = PopupControl.Size})
            AddHandler _dropDown.Closed, Sub() RaiseEvent Closed(Me, EventArgs.Empty)
            _dropDown.Show(location)
        End Sub

        Public Sub Close()
            If _dropDown IsNot Nothing AndAlso _dropDown.Visible Then _dropDown.Close()
        End Sub
    End Class

End Namespace
