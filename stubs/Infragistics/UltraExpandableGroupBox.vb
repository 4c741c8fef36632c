' Stand-in for Infragistics.Win.Misc.UltraExpandableGroupBox: a Windows Forms group box that
' folds to its header and opens again to its expanded size, by a click on the header or from code.
Namespace Infragistics.Win.Misc

    Public Enum GroupBoxExpansionIndicator
        [Default] = 0
        None
        Near
        Far
    End Enum

    Public Enum GroupBoxHeaderClickAction
        [Default] = 0
        ToggleExpansion
        None
    End Enum

    ''' <summary>The panel that holds the controls of an expandable group box.</summary>
    Public Class UltraExpandableGroupBoxPanel
        Inherits Panel

        Public Sub New()
            Dock = DockStyle.Fill
        End Sub
    End Class

    Public Class UltraExpandableGroupBox
        Inherits UltraGroupBox

        Private Const HeaderHeight As Integer = 20
        Private _expanded As Boolean = True
        Private _initializing As Boolean

        ''' <summary>Raised before the box folds or opens; a handler may cancel it. Not raised while the form is built.</summary>
        Public Event ExpandedStateChanging As CancelEventHandler

        Public Property ExpandedSize As Size
        Public Property ExpansionIndicator As GroupBoxExpansionIndicator
        Public Property ExpansionIndicatorCollapsed As Image
        Public Property ExpansionIndicatorExpanded As Image
        Public Property HeaderClickAction As GroupBoxHeaderClickAction

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(ByVal value As Boolean)
                If value = _expanded Then Return
                If Not _initializing Then
                    Dim e As New CancelEventArgs
                    RaiseEvent ExpandedStateChanging(Me, e)
                    If e.Cancel Then Return
                End If
                If Not value AndAlso ExpandedSize.IsEmpty Then ExpandedSize = Size
                _expanded = value
                For Each c As Control In Controls
                    c.Visible = value
                Next
                If value Then Size = ExpandedSize Else Height = HeaderHeight
            End Set
        End Property

        ''' <summary>A folded box keeps the height of its header.</summary>
        Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
            If Not _expanded Then height = HeaderHeight
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Y < HeaderHeight AndAlso HeaderClickAction <> GroupBoxHeaderClickAction.None Then Expanded = Not Expanded
        End Sub

        Public Overrides Sub BeginInit()
            _initializing = True
        End Sub

        Public Overrides Sub EndInit()
            _initializing = False
        End Sub
    End Class

End Namespace
