' Stand-in for Infragistics.Win.Misc.UltraPopupControlContainer: shows its control (hidden or not,
' wherever the designer put it) filling a drop-down below another control, and raises Closed when
' it goes away, also when the control hides itself.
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
            PopupControl.Visible = True
            PopupControl.Location = Point.Empty
            _dropDown = New ToolStripDropDown With {.Padding = Padding.Empty, .Font = owner.Font}
            _dropDown.Items.Add(New ToolStripControlHost(PopupControl) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .Size = PopupControl.Size})
            AddHandler _dropDown.Closed, Sub() RaiseEvent Closed(Me, EventArgs.Empty)
            RemoveHandler PopupControl.VisibleChanged, AddressOf ControlHidden
            AddHandler PopupControl.VisibleChanged, AddressOf ControlHidden
            _dropDown.Show(location)
        End Sub

        ''' <summary>The control hides itself to end the popup.</summary>
        Private Sub ControlHidden(ByVal sender As Object, ByVal e As EventArgs)
            If Not PopupControl.Visible Then Close()
        End Sub

        Public Sub Close()
            If _dropDown IsNot Nothing AndAlso _dropDown.Visible Then _dropDown.Close()
        End Sub
    End Class

End Namespace
