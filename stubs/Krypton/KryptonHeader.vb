' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonHeader: a header bar that shows a heading,
' a description, an image and its button specs.
Namespace ComponentFactory.Krypton.Toolkit

    Public Enum HeaderStyle
        Primary = 0
        Secondary
        Form
    End Enum

    Public Enum HeaderLocation
        Primary = 0
        Secondary
    End Enum

    ''' <summary>Heading, description and image of a header; a change is shown at once.</summary>
    Public Class HeaderValues
        Private ReadOnly _changed As Action
        Private _heading, _description As String
        Private _image As Image

        Friend Sub New(ByVal changed As Action)
            _changed = changed
        End Sub

        Public Property Heading As String
            Get
                Return _heading
            End Get
            Set(ByVal value As String)
                _heading = value
                _changed()
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
                _changed()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                _changed()
            End Set
        End Property
    End Class

    Public Class KryptonHeader
        Inherits Panel

        Private ReadOnly _label As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .AutoEllipsis = True}
        Private ReadOnly _picture As New PictureBox With {.Dock = DockStyle.Left, .SizeMode = PictureBoxSizeMode.CenterImage, .Width = 0}
        Private _headerStyle As HeaderStyle

        Public Sub New()
            Values = New HeaderValues(AddressOf ShowValues)
            ButtonSpecs = New ButtonSpecCollection(Of ButtonSpecAny)(AddressOf Place)
            StateCommon = New PaletteState(_label)
            Height = 28
            Controls.Add(_picture)
            Controls.Add(_label)
            _label.BringToFront()
        End Sub

        Public ReadOnly Property Values As HeaderValues
        Public ReadOnly Property ButtonSpecs As ButtonSpecCollection(Of ButtonSpecAny)
        Public ReadOnly Property StateCommon As PaletteState
        Public Property PaletteMode As PaletteMode

        ''' <summary>A primary header is the tall one; a secondary or form header is one line of text high.</summary>
        Public Property HeaderStyle As HeaderStyle
            Get
                Return _headerStyle
            End Get
            Set(ByVal value As HeaderStyle)
                _headerStyle = value
                Height = If(value = HeaderStyle.Primary, 28, 20)
            End Set
        End Property

        Friend Sub Place(ByVal spec As ButtonSpec)
            Controls.Add(spec.Button)
            _label.BringToFront()
        End Sub

        Private Sub ShowValues()
            Dim text As String = Values.Heading
            If Not String.IsNullOrEmpty(Values.Description) Then text = If(String.IsNullOrEmpty(text), "", text & " - ") & Values.Description
            _label.Text = text
            _picture.Image = Values.Image
            _picture.Width = If(Values.Image Is Nothing, 0, Values.Image.Width + 4)
        End Sub
    End Class

End Namespace
