' Stand-in for PureComponents.EntrySet.Controls.TaskPanel: a titled panel listing task items as
' links (with their images and descriptions) and separators; a click on an item raises its Click
' and the panel's ItemClicked.
Namespace PureComponents.EntrySet.Controls

    Public Class TaskPanelHeaderStyle
        Public Property Font As Font
        Public Property TextIndent As Integer
    End Class

    Public Class TaskPanelPanelStyle
        Public Property Font As Font
        Public Property DescriptionFont As Font
        Public Property DescriptonColor As Color
    End Class

    Public Class TaskPanelStyle
        Public Property HeaderStyle As New TaskPanelHeaderStyle
        Public Property PanelStyle As New TaskPanelPanelStyle
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As TaskPanelItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As TaskPanelItem
    End Class

    ''' <summary>A task of the panel: a link with an image, and its description below it.</summary>
    Public Class TaskPanelItem
        Inherits Component

        Friend ReadOnly Link As New LinkLabel With {.AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(3, 6, 3, 0)}
        Friend ReadOnly DescriptionLabel As New Label With {.AutoSize = True, .ForeColor = SystemColors.GrayText, .Margin = New Padding(25, 0, 3, 3)}
        Private _image As Image

        Public Event Click As EventHandler

        Public Sub New()
            AddHandler Link.LinkClicked, Sub() PerformClick()
        End Sub

        Public Property Text As String
            Get
                Return Link.Text
            End Get
            Set(ByVal value As String)
                Link.Text = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return DescriptionLabel.Text
            End Get
            Set(ByVal value As String)
                DescriptionLabel.Text = value
            End Set
        End Property

        ''' <summary>The image is drawn by the panel in the link's left margin: a Windows Forms link
        ''' label moved off its left edge by padding cuts the start of its text.</summary>
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                Link.Margin = New Padding(3 + If(value Is Nothing, 0, value.Width + 4), 6, 3, 0)
            End Set
        End Property

        Friend ItemClicked As Action(Of TaskPanelItem)

        Friend Overridable Function Views() As Control()
            Return New Control() {Link, DescriptionLabel}
        End Function

        Private Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
            If ItemClicked IsNot Nothing Then ItemClicked(Me)
        End Sub
    End Class

    ''' <summary>A line between groups of task items.</summary>
    Public Class TaskPanelItemSeparator
        Inherits TaskPanelItem

        Friend Overrides Function Views() As Control()
            Return New Control() {New Label With {.Height = 1, .Width = 10, .Anchor = AnchorStyles.Left Or AnchorStyles.Right, .BackColor = SystemColors.ControlDark, .Margin = New Padding(3, 6, 3, 6), .AutoSize = False}}
        End Function
    End Class

    Public Class TaskPanelItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of TaskPanelItem)

        Private ReadOnly _panel As TaskPanel

        Friend Sub New(ByVal panel As TaskPanel)
            _panel = panel
        End Sub

        Public Sub AddRange(ByVal items As TaskPanelItem())
            For Each item As TaskPanelItem In items
                Add(item)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TaskPanelItem)
            MyBase.InsertItem(index, item)
            item.ItemClicked = AddressOf _panel.OnItemClicked
            _panel.List.Controls.AddRange(item.Views())
        End Sub
    End Class

    Public Class TaskPanel
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _header As New Label With {.Dock = DockStyle.Top, .Height = 28, .TextAlign = ContentAlignment.MiddleLeft, .ImageAlign = ContentAlignment.MiddleLeft,
                                                    .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold), .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText}
        Friend ReadOnly List As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Private _headerImage As Image
        Private _style As New TaskPanelStyle

        Public Event ItemClicked As EventHandler(Of ItemClickEventArgs)

        Public Sub New()
            Items = New TaskPanelItemCollection(Me)
            BorderStyle = BorderStyle.FixedSingle
            Controls.Add(List)
            Controls.Add(_header)
            AddHandler List.Paint, AddressOf PaintImages
        End Sub

        Private Sub PaintImages(ByVal sender As Object, ByVal e As PaintEventArgs)
            For Each item As TaskPanelItem In Items
                If item.Image Is Nothing OrElse item.Link.Parent Is Nothing Then Continue For
                e.Graphics.DrawImage(item.Image, item.Link.Left - item.Image.Width - 4, item.Link.Top + (item.Link.Height - item.Image.Height) \ 2, item.Image.Width, item.Image.Height)
            Next
        End Sub

        Public ReadOnly Property Items As TaskPanelItemCollection
        Public Property Collapsable As Boolean

        Public Overrides Property Text As String
            Get
                Return _header.Text
            End Get
            Set(ByVal value As String)
                _header.Text = value
            End Set
        End Property

        Public Property HeaderImage As Image
            Get
                Return _headerImage
            End Get
            Set(ByVal value As Image)
                _headerImage = value
                _header.Image = value
                _header.Padding = New Padding(If(value Is Nothing, 0, value.Width + 4), 0, 0, 0)
            End Set
        End Property

        ''' <summary>The fonts of the header and of the items.</summary>
        Public Property Style As TaskPanelStyle
            Get
                Return _style
            End Get
            Set(ByVal value As TaskPanelStyle)
                _style = value
                If value.HeaderStyle.Font IsNot Nothing Then _header.Font = value.HeaderStyle.Font
                If value.PanelStyle.Font IsNot Nothing Then List.Font = value.PanelStyle.Font
            End Set
        End Property

        Friend Sub OnItemClicked(ByVal item As TaskPanelItem)
            RaiseEvent ItemClicked(Me, New ItemClickEventArgs(item))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
