' Stand-in for the ComponentFactory Krypton Toolkit palette: the palette enums and the state
' objects (StateCommon, StateNormal, ...) that the program's forms set on Krypton controls. The
' values are held; fonts and colours are given to the Windows Forms control that owns the state.
Namespace ComponentFactory.Krypton.Toolkit

    Public Enum PaletteMode
        [Global] = 0
        ProfessionalSystem
        ProfessionalOffice2003
        Office2007Blue
        Office2007Silver
        Office2010Blue
        Office2010Silver
        SparkleBlue
        Custom
    End Enum

    Public Enum PaletteModeManager
        ProfessionalSystem = 0
        Office2007Blue
        Custom
    End Enum

    Public Enum RendererMode
        Inherit = 0
        Office2010
    End Enum

    <Flags()>
    Public Enum PaletteDrawBorders
        Inherit = -1
        None = 0
        Top = 1
        Bottom = 2
        Left = 4
        Right = 8
        All = 15
    End Enum

    Public Enum PaletteRelativeAlign
        Inherit = -1
        Near = 0
        Center
        Far
    End Enum

    Public Enum PaletteRelativeEdgeAlign
        Inherit = -1
        Near = 0
        Far
    End Enum

    Public Enum PaletteBackStyle
        PanelClient = 0
        PanelAlternate
        FormMain
        GridBackgroundList
        GridBackgroundSheet
        GroupBackRibbon
    End Enum

    Public Enum PaletteBorderStyle
        ControlClient = 0
        HeaderForm
    End Enum

    Public Enum PaletteButtonStyle
        Standalone = 0
        Custom1
    End Enum

    Public Enum PaletteColorStyle
        Inherit = -1
        Solid = 0
        SolidRaised
        LinearVertical
        OneNote
    End Enum

    Public Enum PaletteImageStyle
        Inherit = -1
        Scale = 0
    End Enum

    Public Enum InheritBool
        Inherit = -1
        [False] = 0
        [True] = 1
    End Enum

    ''' <summary>A text's look: its font and colour go to the owning control.</summary>
    Public Class PaletteText
        Private ReadOnly _owner As Control
        Private _font As Font
        Private _color1 As Color

        Friend Sub New(ByVal owner As Control)
            _owner = owner
        End Sub

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
                If _owner IsNot Nothing AndAlso value IsNot Nothing Then _owner.Font = value
            End Set
        End Property

        Public Property Color1 As Color
            Get
                Return _color1
            End Get
            Set(ByVal value As Color)
                _color1 = value
                If _owner IsNot Nothing Then _owner.ForeColor = value
            End Set
        End Property

        Public Property TextH As PaletteRelativeAlign = PaletteRelativeAlign.Inherit
        Public Property MultiLine As InheritBool = InheritBool.Inherit
    End Class

    ''' <summary>A background's look: its first colour goes to the owning control.</summary>
    Public Class PaletteBack
        Private ReadOnly _owner As Control
        Private _color1 As Color

        Friend Sub New(ByVal owner As Control)
            _owner = owner
        End Sub

        Public Property Color1 As Color
            Get
                Return _color1
            End Get
            Set(ByVal value As Color)
                _color1 = value
                If _owner IsNot Nothing Then _owner.BackColor = value
            End Set
        End Property

        Public Property Color2 As Color
        Public Property ColorStyle As PaletteColorStyle = PaletteColorStyle.Inherit
        Public Property ColorAngle As Single
        Public Property Draw As InheritBool = InheritBool.Inherit
        Public Property ImageStyle As PaletteImageStyle = PaletteImageStyle.Inherit
    End Class

    Public Class PaletteBorder
        Public Property Color1 As Color
        Public Property Draw As InheritBool = InheritBool.Inherit
        Public Property DrawBorders As PaletteDrawBorders = PaletteDrawBorders.Inherit
        Public Property Rounding As Integer
        Public Property Width As Integer
    End Class

    ''' <summary>The content of a control: its short and long texts, padding and focus marking.</summary>
    Public Class PaletteContent
        Private ReadOnly _owner As Control

        Friend Sub New(ByVal owner As Control)
            _owner = owner
            ShortText = New PaletteText(owner)
            LongText = New PaletteText(Nothing)
        End Sub

        Public ReadOnly Property ShortText As PaletteText
        Public ReadOnly Property LongText As PaletteText
        Public Property DrawFocus As InheritBool = InheritBool.Inherit

        Public Property Font As Font
            Get
                Return ShortText.Font
            End Get
            Set(ByVal value As Font)
                ShortText.Font = value
            End Set
        End Property

        Public Property Padding As Padding
            Get
                Return If(_owner Is Nothing, Padding.Empty, _owner.Padding)
            End Get
            Set(ByVal value As Padding)
                If _owner IsNot Nothing Then _owner.Padding = value
            End Set
        End Property
    End Class

    ''' <summary>One state (common, normal, ...) of a Krypton control, as the forms set it.</summary>
    Public Class PaletteState
        Private ReadOnly _owner As Control
        Private _header, _headerPrimary, _headerSecondary As PaletteState

        Friend Sub New(ByVal owner As Control)
            _owner = owner
            Back = New PaletteBack(owner)
            Border = New PaletteBorder
            Content = New PaletteContent(owner)
        End Sub

        Public ReadOnly Property Back As PaletteBack
        Public ReadOnly Property Border As PaletteBorder
        Public ReadOnly Property Content As PaletteContent

        Public ReadOnly Property ShortText As PaletteText
            Get
                Return Content.ShortText
            End Get
        End Property

        Public ReadOnly Property LongText As PaletteText
            Get
                Return Content.LongText
            End Get
        End Property

        Public Property Padding As Padding
            Get
                Return Content.Padding
            End Get
            Set(ByVal value As Padding)
                Content.Padding = value
            End Set
        End Property

        Public Property Color1 As Color
            Get
                Return Back.Color1
            End Get
            Set(ByVal value As Color)
                Back.Color1 = value
            End Set
        End Property

        Public Property Color2 As Color
            Get
                Return Back.Color2
            End Get
            Set(ByVal value As Color)
                Back.Color2 = value
            End Set
        End Property

        Public Property ColorStyle As PaletteColorStyle
            Get
                Return Back.ColorStyle
            End Get
            Set(ByVal value As PaletteColorStyle)
                Back.ColorStyle = value
            End Set
        End Property

        Public Property ColorAngle As Single
            Get
                Return Back.ColorAngle
            End Get
            Set(ByVal value As Single)
                Back.ColorAngle = value
            End Set
        End Property

        Public Property OverlayHeaders As InheritBool = InheritBool.Inherit

        ''' <summary>The header state of a header group; its header controls are handed in by the group.</summary>
        Public ReadOnly Property Header As PaletteState
            Get
                If _header Is Nothing Then _header = New PaletteState(Nothing)
                Return _header
            End Get
        End Property

        Public ReadOnly Property HeaderPrimary As PaletteState
            Get
                If _headerPrimary Is Nothing Then _headerPrimary = New PaletteState(HeaderOwner(0))
                Return _headerPrimary
            End Get
        End Property

        Public ReadOnly Property HeaderSecondary As PaletteState
            Get
                If _headerSecondary Is Nothing Then _headerSecondary = New PaletteState(HeaderOwner(1))
                Return _headerSecondary
            End Get
        End Property

        Private Function HeaderOwner(ByVal index As Integer) As Control
            Dim group As KryptonHeaderGroup = TryCast(_owner, KryptonHeaderGroup)
            If group Is Nothing Then Return Nothing
            Return If(index = 0, CType(group.PrimaryHeader, Control), group.SecondaryHeader)
        End Function
    End Class

End Namespace
