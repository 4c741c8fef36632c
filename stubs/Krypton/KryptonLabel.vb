' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonLabel, on the Windows Forms label, with its
' extra text drawn after its text.
Namespace ComponentFactory.Krypton.Toolkit

    Public Enum LabelStyle
        NormalControl = 0
        NormalPanel
        TitleControl
    End Enum

    Public Class KryptonLabel
        Inherits Label

        Public Sub New()
            AutoSize = True
            Values = New ContentValues(Me)
            StateCommon = New PaletteState(Me)
            StateNormal = New PaletteState(Me)
        End Sub

        Public ReadOnly Property Values As ContentValues
        Public ReadOnly Property StateCommon As PaletteState
        Public ReadOnly Property StateNormal As PaletteState
        Public Property PaletteMode As PaletteMode
        Public Property LabelStyle As LabelStyle

        ''' <summary>Room above and below the text, so that a line of the default font is 20 pixels
        ''' high, as the forms are designed.</summary>
        Protected Overrides ReadOnly Property DefaultPadding As Padding
            Get
                Return New Padding(0, 2, 0, 2)
            End Get
        End Property

        ''' <summary>The extra text follows the text on the same line.</summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If String.IsNullOrEmpty(Values.ExtraText) Then Return
            Dim after As Integer = Padding.Left + TextRenderer.MeasureText(e.Graphics, Text, Font).Width
            Dim room As New Rectangle(after, Padding.Top, Math.Max(0, ClientSize.Width - after), ClientSize.Height - Padding.Vertical)
            Dim row As TextFormatFlags = If(TextAlign >= ContentAlignment.BottomLeft, TextFormatFlags.Bottom, If(TextAlign >= ContentAlignment.MiddleLeft, TextFormatFlags.VerticalCenter, TextFormatFlags.Top))
            TextRenderer.DrawText(e.Graphics, Values.ExtraText, Font, room, If(Enabled, ForeColor, SystemColors.GrayText), row Or TextFormatFlags.Left)
        End Sub

        Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
            Dim size As Size = MyBase.GetPreferredSize(proposedSize)
            If Values IsNot Nothing AndAlso Not String.IsNullOrEmpty(Values.ExtraText) Then size.Width += TextRenderer.MeasureText(Values.ExtraText, Font).Width
            Return size
        End Function
    End Class

End Namespace
