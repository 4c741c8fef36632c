' Stand-in for the ComponentFactory Krypton Toolkit button specs (ButtonSpecAny,
' ButtonSpecHeaderGroup): buttons shown in a Krypton header, each one a Windows Forms button.
Namespace ComponentFactory.Krypton.Toolkit

    Public Enum ButtonEnabled
        Container = 0
        [True]
        [False]
    End Enum

    Public Enum ButtonCheckState
        NotCheckButton = 0
        Unchecked
        Checked
    End Enum

    Public Enum PaletteButtonSpecStyle
        Generic = 0
        Close
        DropDown
    End Enum

    ''' <summary>A button in a header: the properties drive the Windows Forms button that is shown.</summary>
    Public MustInherit Class ButtonSpec
        Inherits Component

        Friend ReadOnly Button As New Button With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .FlatStyle = FlatStyle.Flat, .Dock = DockStyle.Right}
        Friend Placed As Action(Of ButtonSpec)
        Private _enabled As ButtonEnabled = ButtonEnabled.Container
        Private _checked As ButtonCheckState = ButtonCheckState.NotCheckButton
        Private _type As PaletteButtonSpecStyle
        Private _edge As PaletteRelativeEdgeAlign = PaletteRelativeEdgeAlign.Inherit
        Private _toolTipTitle, _toolTipBody As String
        Private ReadOnly _tip As New ToolTip

        Public Event Click As EventHandler

        Protected Sub New()
            Button.FlatAppearance.BorderSize = 0
            AddHandler Button.Click, Sub() PerformClick()
        End Sub

        Public Property Text As String
            Get
                Return Button.Text
            End Get
            Set(ByVal value As String)
                Button.Text = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return Button.Image
            End Get
            Set(ByVal value As Image)
                Button.Image = value
                Button.TextImageRelation = TextImageRelation.ImageBeforeText
            End Set
        End Property

        Public Property Enabled As ButtonEnabled
            Get
                Return _enabled
            End Get
            Set(ByVal value As ButtonEnabled)
                _enabled = value
                Button.Enabled = value <> ButtonEnabled.False
            End Set
        End Property

        Public Property Checked As ButtonCheckState
            Get
                Return _checked
            End Get
            Set(ByVal value As ButtonCheckState)
                _checked = value
                Button.FlatAppearance.BorderSize = If(value = ButtonCheckState.Checked, 1, 0)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Button.Visible
            End Get
            Set(ByVal value As Boolean)
                Button.Visible = value
            End Set
        End Property

        ''' <summary>A close or drop-down button without text shows a sign for it.</summary>
        Public Property Type As PaletteButtonSpecStyle
            Get
                Return _type
            End Get
            Set(ByVal value As PaletteButtonSpecStyle)
                _type = value
                If String.IsNullOrEmpty(Text) Then Text = If(value = PaletteButtonSpecStyle.Close, "X", If(value = PaletteButtonSpecStyle.DropDown, "v", ""))
            End Set
        End Property

        Public Property Edge As PaletteRelativeEdgeAlign
            Get
                Return _edge
            End Get
            Set(ByVal value As PaletteRelativeEdgeAlign)
                _edge = value
                Button.Dock = If(value = PaletteRelativeEdgeAlign.Near, DockStyle.Left, DockStyle.Right)
            End Set
        End Property

        Public Property ToolTipTitle As String
            Get
                Return _toolTipTitle
            End Get
            Set(ByVal value As String)
                _toolTipTitle = value
                _tip.ToolTipTitle = value
            End Set
        End Property

        Public Property ToolTipBody As String
            Get
                Return _toolTipBody
            End Get
            Set(ByVal value As String)
                _toolTipBody = value
                _tip.SetToolTip(Button, value)
            End Set
        End Property

        Public Property Style As PaletteButtonStyle
        Public Property UniqueName As String

        ''' <summary>Clicks the button: a check button turns over first, then Click is raised.</summary>
        Public Sub PerformClick()
            If _checked <> ButtonCheckState.NotCheckButton Then
                Checked = If(_checked = ButtonCheckState.Checked, ButtonCheckState.Unchecked, ButtonCheckState.Checked)
            End If
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ButtonSpecAny
        Inherits ButtonSpec
    End Class

    Public Class ButtonSpecHeaderGroup
        Inherits ButtonSpec

        Private _headerLocation As HeaderLocation = HeaderLocation.Primary

        ''' <summary>Which header of the group shows the button.</summary>
        Public Property HeaderLocation As HeaderLocation
            Get
                Return _headerLocation
            End Get
            Set(ByVal value As HeaderLocation)
                _headerLocation = value
                If Placed IsNot Nothing Then Placed(Me)
            End Set
        End Property
    End Class

    ''' <summary>The buttons of a header; each one added is placed by the header that owns the list.</summary>
    Public Class ButtonSpecCollection(Of T As ButtonSpec)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Private ReadOnly _place As Action(Of ButtonSpec)

        Friend Sub New(ByVal place As Action(Of ButtonSpec))
            _place = place
        End Sub

        Public Sub AddRange(ByVal specs As T())
            For Each spec As T In specs
                Add(spec)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            item.Placed = _place
            _place(item)
        End Sub
    End Class

End Namespace
