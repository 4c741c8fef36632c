' Stand-in for the Values of ComponentFactory Krypton Toolkit buttons, labels and check boxes:
' the text and image go to the Windows Forms control; a label shows the extra text after its text;
' elsewhere the extra text and the state images are held.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class ImageStates
        Public Property ImageCheckedNormal As Image
        Public Property ImageCheckedPressed As Image
        Public Property ImageCheckedTracking As Image
    End Class

    Public Class ContentValues
        Private ReadOnly _owner As Control
        Private _extraText As String

        Friend Sub New(ByVal owner As Control)
            _owner = owner
        End Sub

        Public Property ExtraText As String
            Get
                Return _extraText
            End Get
            Set(ByVal value As String)
                _extraText = value
                If TypeOf _owner Is KryptonLabel Then
                    _owner.PerformLayout()
                    _owner.Invalidate()
                End If
            End Set
        End Property

        Public ReadOnly Property ImageStates As New ImageStates

        Public Property Text As String
            Get
                Return _owner.Text
            End Get
            Set(ByVal value As String)
                _owner.Text = value
            End Set
        End Property

        Public Property Image As Image
            Get
                If TypeOf _owner Is Label Then Return CType(_owner, Label).Image
                Return CType(_owner, ButtonBase).Image
            End Get
            Set(ByVal value As Image)
                If TypeOf _owner Is Label Then
                    CType(_owner, Label).Image = value
                    CType(_owner, Label).ImageAlign = ContentAlignment.MiddleLeft
                Else
                    CType(_owner, ButtonBase).Image = value
                    CType(_owner, ButtonBase).TextImageRelation = TextImageRelation.ImageBeforeText
                End If
            End Set
        End Property
    End Class

End Namespace
