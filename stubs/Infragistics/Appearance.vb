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
        Private _bold, _italic, _underline, _strikeout As DefaultableBoolean

        Friend Event Changed As EventHandler

        Public Property Name As String
        Public Property SizeInPoints As Single

        Public Property Bold As DefaultableBoolean
            Get
                Return _bold
            End Get
            Set(ByVal value As DefaultableBoolean)
                _bold = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Italic As DefaultableBoolean
            Get
                Return _italic
            End Get
            Set(ByVal value As DefaultableBoolean)
                _italic = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Underline As DefaultableBoolean
            Get
                Return _underline
            End Get
            Set(ByVal value As DefaultableBoolean)
                _underline = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Strikeout As DefaultableBoolean
            Get
                Return _strikeout
            End Get
            Set(ByVal value As DefaultableBoolean)
                _strikeout = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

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
        Private _backColor, _foreColor, _borderColor As Color
        Private _image As Object
        Private WithEvents _fontData As New FontData

        ''' <summary>Raised when a setting that a control shows changes.</summary>
        Friend Event Changed As EventHandler

        Public Property AlphaLevel As Short
        Public Property BackColor2 As Color
        Public Property BackColorAlpha As Alpha
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderAlpha As Alpha
        Public Property BorderColor2 As Color
        Public Property BorderColor3DBase As Color
        Public Property Cursor As Cursor
        Public Property ForegroundAlpha As Alpha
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

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(ByVal value As Color)
                _backColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The colour of the frame that an editor draws around itself.</summary>
        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Object
            Get
                Return _image
            End Get
            Set(ByVal value As Object)
                _image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property FontData As FontData
            Get
                Return _fontData
            End Get
        End Property

        Private Sub FontDataChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _fontData.Changed
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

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
            _fontData = New FontData
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Shows the appearance on the control now, and again whenever it changes.</summary>
        Friend Sub Attach(ByVal target As Control)
            ApplyTo(target, False)
            AddHandler Changed, Sub() ApplyTo(target, True)
        End Sub

        ''' <summary>Gives the control the colours, font and image that are set. Empty colours are
        ''' given too when includeEmpty is set, which brings back the control's own. A see-through
        ''' back colour that the control cannot take is laid over the control's own colour; the
        ''' control is drawn again, with its border colour where it draws one.</summary>
        Friend Sub ApplyTo(ByVal target As Control, ByVal includeEmpty As Boolean)
            If target Is Nothing Then Return
            If includeEmpty OrElse Not BackColor.IsEmpty Then
                Try
                    target.BackColor = BackColor
                Catch ex As ArgumentException ' a control that takes no transparent colour
                    target.ResetBackColor()
                    Dim under As Color = target.BackColor
                    Dim a As Double = BackColor.A / 255
                    target.BackColor = Color.FromArgb(CInt(BackColor.R * a + under.R * (1 - a)), CInt(BackColor.G * a + under.G * (1 - a)), CInt(BackColor.B * a + under.B * (1 - a)))
                End Try
            End If
            If includeEmpty OrElse Not ForeColor.IsEmpty Then target.ForeColor = ForeColor
            If Cursor IsNot Nothing Then target.Cursor = Cursor
            Dim f As Font = FontData.ToFont(target.Font)
            If f IsNot target.Font Then target.Font = f
            Dim img As Image = TryCast(Image, Image)
            If TypeOf target Is Label Then
                If img IsNot Nothing Then CType(target, Label).Image = img
                CType(target, Label).TextAlign = ContentAlignment(CType(target, Label).TextAlign)
            ElseIf TypeOf target Is ButtonBase Then
                If img IsNot Nothing Then
                    CType(target, ButtonBase).Image = img
                    CType(target, ButtonBase).TextImageRelation = TextImageRelation.ImageBeforeText
                End If
                CType(target, ButtonBase).TextAlign = ContentAlignment(CType(target, ButtonBase).TextAlign)
            End If
            target.Invalidate()
        End Sub

        ''' <summary>The text alignment set here, over the given one in a direction left at its default.</summary>
        Friend Function ContentAlignment(ByVal current As System.Drawing.ContentAlignment) As System.Drawing.ContentAlignment
            If TextHAlign = HAlign.Default AndAlso TextVAlign = VAlign.Default Then Return current
            Dim bit As Integer = CInt(Math.Log(CInt(current), 2))
            Dim col As Integer = bit Mod 4   ' 0 left, 1 centre, 2 right
            Dim row As Integer = bit \ 4     ' 0 top, 1 middle, 2 bottom
            If TextHAlign <> HAlign.Default Then col = CInt(TextHAlign) - 1
            If TextVAlign <> VAlign.Default Then row = CInt(TextVAlign) - 1
            Return CType(1 << (row * 4 + col), System.Drawing.ContentAlignment)
        End Function
    End Class

End Namespace
