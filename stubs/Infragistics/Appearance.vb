' Stand-in for Infragistics.Win.Appearance (NetAdvantage WinForms): the look of an element as the
' program's forms set it. The values are held; colours, font, image and alignment are applied to
' the Windows Forms control that receives the appearance.
Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum Alpha
        [Default] = 0
        Opaque
        Transparent
        UseAlphaLevel
        OverrideAlphaFade
    End Enum

    Public Enum GradientStyle
        [Default] = 0
        None
        Vertical
        Horizontal
        BackwardDiagonal
        DiagonalLeft
        Horizontal3DBar
        RadialBox
    End Enum

    Public Enum HAlign
        [Default] = 0
        Left
        Center
        Right
    End Enum

    Public Enum VAlign
        [Default] = 0
        Top
        Middle
        Bottom
    End Enum

    Public Enum ImageBackgroundStyle
        [Default] = 0
        Centered
        Stretched
        Tiled
    End Enum

    Public Enum TextTrimming
        [Default] = 0
        None
        EllipsisCharacter
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        None
        Solid
        Dotted
        Etched
        InsetSoft
    End Enum

    Public Enum UIElementButtonStyle
        [Default] = 0
        Office2007RibbonButton
        OfficeXPButton
        VisualStudio2005Button
        WindowsXPButton
    End Enum

    Public Enum EmbeddableElementDisplayStyle
        [Default] = 0
        Office2007
        VisualStudio2005
    End Enum

    Public Enum ButtonDisplayStyle
        [Default] = 0
        Always
        Never
    End Enum

    Public Enum DropDownStyle
        [Default] = 0
        DropDown
        DropDownList
    End Enum

    Public Enum TextRenderingMode
        [Default] = 0
        GDI
        GDIPlus
    End Enum

    Public Enum ToolTipImage
        [Default] = 0
        None
    End Enum

    ''' <summary>Margins of a stretched background image (left, top, right, bottom).</summary>
    Public Class ImageBackgroundStretchMargins
        Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

    ''' <summary>Font settings of an appearance.</summary>
    Public Class FontData
        Public Property Name As String
        Public Property SizeInPoints As Single
        Public Property Bold As DefaultableBoolean
        Public Property Italic As DefaultableBoolean
        Public Property Underline As DefaultableBoolean
        Public Property Strikeout As DefaultableBoolean

        Public Property BoldAsString As String
            Get
                Return Bold.ToString
            End Get
            Set(ByVal value As String)
                Bold = CType([Enum].Parse(GetType(DefaultableBoolean), value, True), DefaultableBoolean)
            End Set
        End Property

        Public Property UnderlineAsString As String
            Get
                Return Underline.ToString
            End Get
            Set(ByVal value As String)
                Underline = CType([Enum].Parse(GetType(DefaultableBoolean), value, True), DefaultableBoolean)
            End Set
        End Property

        ''' <summary>The font these settings make from a base font, or the base font when none is set.</summary>
        Friend Function ToFont(ByVal baseFont As Font) As Font
            If String.IsNullOrEmpty(Name) AndAlso SizeInPoints = 0 AndAlso Bold = DefaultableBoolean.Default AndAlso
               Italic = DefaultableBoolean.Default AndAlso Underline = DefaultableBoolean.Default AndAlso
               Strikeout = DefaultableBoolean.Default Then Return baseFont
            Dim style As FontStyle = baseFont.Style
            style = Apply(style, FontStyle.Bold, Bold)
            style = Apply(style, FontStyle.Italic, Italic)
            style = Apply(style, FontStyle.Underline, Underline)
            style = Apply(style, FontStyle.Strikeout, Strikeout)
            Return New Font(If(String.IsNullOrEmpty(Name), baseFont.FontFamily.Name, Name),
                            If(SizeInPoints > 0, SizeInPoints, baseFont.SizeInPoints), style)
        End Function

        Private Shared Function Apply(ByVal style As FontStyle, ByVal flag As FontStyle, ByVal value As DefaultableBoolean) As FontStyle
            If value = DefaultableBoolean.True Then Return style Or flag
            If value = DefaultableBoolean.False Then Return style And Not flag
            Return style
        End Function
    End Class

    Public Class Appearance
        Public Property AlphaLevel As Short
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackColorAlpha As Alpha
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderAlpha As Alpha
        Public Property BorderColor As Color
        Public Property BorderColor2 As Color
        Public Property BorderColor3DBase As Color
        Public Property Cursor As Cursor
        Public ReadOnly Property FontData As New FontData
        Public Property ForeColor As Color
        Public Property ForegroundAlpha As Alpha
        Public Property Image As Object
        Public Property ImageAlpha As Alpha
        Public Property ImageBackground As Image
        Public Property ImageBackgroundAlpha As Alpha
        Public Property ImageBackgroundStretchMargins As ImageBackgroundStretchMargins
        Public Property ImageBackgroundStyle As ImageBackgroundStyle
        Public Property ImageHAlign As HAlign
        Public Property ImageVAlign As VAlign
        Public Property TextHAlign As HAlign
        Public Property TextVAlign As VAlign
        Public Property TextTrimming As TextTrimming
        Public Property ThemedElementAlpha As Alpha

        Public Property TextHAlignAsString As String
            Get
                Return TextHAlign.ToString
            End Get
            Set(ByVal value As String)
                TextHAlign = CType([Enum].Parse(GetType(HAlign), value, True), HAlign)
            End Set
        End Property

        Public Property TextVAlignAsString As String
            Get
                Return TextVAlign.ToString
            End Get
            Set(ByVal value As String)
                TextVAlign = CType([Enum].Parse(GetType(VAlign), value, True), VAlign)
            End Set
        End Property

        ''' <summary>Drops every setting, back to the defaults.</summary>
        Public Sub Reset()
            Dim blank As New Appearance
            For Each p In GetType(Appearance).GetProperties()
                If p.CanWrite Then p.SetValue(Me, p.GetValue(blank, Nothing), Nothing)
            Next
            _FontData = New FontData
        End Sub

        ''' <summary>Gives the control the colours, font and image that are set.</summary>
        Friend Sub ApplyTo(ByVal target As Control)
            If target Is Nothing Then Return
            If Not BackColor.IsEmpty Then
                Try
                    target.BackColor = BackColor
                Catch ex As ArgumentException ' a control that takes no transparent colour keeps its own
                End Try
            End If
            If Not ForeColor.IsEmpty Then target.ForeColor = ForeColor
            If Cursor IsNot Nothing Then target.Cursor = Cursor
            Dim f As Font = FontData.ToFont(target.Font)
            If f IsNot target.Font Then target.Font = f
            Dim img As Image = TryCast(Image, Image)
            If TypeOf target Is Label Then
                If img IsNot Nothing Then CType(target, Label).Image = img
                CType(target, Label).TextAlign = ContentAlignment(CType(target, Label).TextAlign)
            ElseIf TypeOf target Is ButtonBase Then
                If img IsNot Nothing Then CType(target, ButtonBase).Image = img : CType(target, ButtonBase).ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
                CType(target, ButtonBase).TextAlign = ContentAlignment(CType(target, ButtonBase).TextAlign)
            End If
        End Sub

        ''' <summary>The text alignment set here, over the one given where a direction is left at its default.</summary>
        Friend Function ContentAlignment(ByVal current As System.Drawing.ContentAlignment) As System.Drawing.ContentAlignment
            If TextHAlign = HAlign.Default AndAlso TextVAlign = VAlign.Default Then Return current
            Dim col As Integer = Math.Log(CInt(current), 2) Mod 4   ' 0 left, 1 centre, 2 right
            Dim row As Integer = Math.Log(CInt(current), 2) \ 4     ' 0 top, 1 middle, 2 bottom
            If TextHAlign <> HAlign.Default Then col = CInt(TextHAlign) - 1
            If TextVAlign <> VAlign.Default Then row = CInt(TextVAlign) - 1
            Return CType(1 << (row * 4 + col), System.Drawing.ContentAlignment)
        End Function
    End Class

End Namespace
