' Stand-in for Infragistics.Win.UltraWinStatusBar.UltraStatusBar, on the Windows Forms status
' strip: its panels are status labels; without panels it shows its own text.
Namespace Infragistics.Win.UltraWinStatusBar

    Public Enum PanelSizingMode
        [Default] = 0
        Automatic
        Spring
        Fixed
    End Enum

    Public Enum PanelStyle
        [Default] = 0
        Text
        Button
    End Enum

    Public Enum ViewStyle
        [Default] = 0
        Standard
        Office2007
    End Enum

    Public Class UltraStatusPanel
        Friend ReadOnly Label As New ToolStripStatusLabel

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Key As String
        Public Property Style As PanelStyle
        Public Property Appearance As Appearance

        Public Property Text As String
            Get
                Return Label.Text
            End Get
            Set(ByVal value As String)
                Label.Text = value
            End Set
        End Property

        Public Property ToolTipText As String
            Get
                Return Label.ToolTipText
            End Get
            Set(ByVal value As String)
                Label.ToolTipText = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Label.Available
            End Get
            Set(ByVal value As Boolean)
                Label.Available = value
            End Set
        End Property

        Public Property SizingMode As PanelSizingMode
            Get
                Return If(Label.Spring, PanelSizingMode.Spring, PanelSizingMode.Automatic)
            End Get
            Set(ByVal value As PanelSizingMode)
                Label.Spring = value = PanelSizingMode.Spring
            End Set
        End Property
    End Class

    Public Class UltraStatusPanelsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraStatusPanel)

        Private ReadOnly _owner As UltraStatusBar

        Friend Sub New(ByVal owner As UltraStatusBar)
            _owner = owner
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal key As String) As UltraStatusPanel
            Get
                For Each panel As UltraStatusPanel In Me
                    If String.Equals(panel.Key, key, StringComparison.OrdinalIgnoreCase) Then Return panel
                Next
                Return Nothing
            End Get
        End Property

        Public Sub AddRange(ByVal panels As UltraStatusPanel())
            For Each panel As UltraStatusPanel In panels
                Add(panel)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraStatusPanel)
            MyBase.InsertItem(index, item)
            _owner.Items.Remove(_owner.TextLabel)
            _owner.Items.Insert(index, item.Label)
        End Sub
    End Class

    Public Class UltraStatusBar
        Inherits StatusStrip

        Friend ReadOnly TextLabel As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Private _appearance As Appearance

        Public Sub New()
            Panels = New UltraStatusPanelsCollection(Me)
            SizingGrip = False
            Items.Add(TextLabel)
        End Sub

        Public ReadOnly Property Panels As UltraStatusPanelsCollection
        Public Shadows Property BorderStyle As UIElementBorderStyle
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property UseOsThemes As DefaultableBoolean
        Public Property ViewStyle As ViewStyle

        ''' <summary>The text shown by a status bar without panels.</summary>
        Public Overrides Property Text As String
            Get
                Return TextLabel.Text
            End Get
            Set(ByVal value As String)
                TextLabel.Text = value
            End Set
        End Property

        Public Property Appearance As Appearance
            Get
                If _appearance Is Nothing Then Me.Appearance = New Appearance
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                value.Attach(Me)
            End Set
        End Property
    End Class

End Namespace
