' Stand-in for Infragistics.Win.UltraWinEditors.UltraTextEditor and its editor buttons: a Windows
' Forms text box with buttons on its right that raise EditorButtonClick, framed in its appearance's
' border colour when one is set.
Namespace Infragistics.Win.UltraWinEditors

    ''' <summary>A button of a text editor, shown as a Windows Forms button inside the editor.</summary>
    Public Class EditorButton
        Friend ReadOnly Button As New Button With {.Dock = DockStyle.Right, .Width = 22, .FlatStyle = FlatStyle.Flat, .Cursor = Cursors.Default, .Text = "..."}
        Private _appearance As Appearance

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Key As String
        Public Property Tag As Object
        Public Property ButtonStyle As UIElementButtonStyle

        Public Property Text As String
            Get
                Return Button.Text
            End Get
            Set(ByVal value As String)
                Button.Text = value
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

        Public Property Appearance As Appearance
            Get
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                If TypeOf value.Image Is Image Then Button.Text = ""
                value.Attach(Button)
            End Set
        End Property
    End Class

    Public Class EditorButtonEventArgs
        Inherits EventArgs

        Public Sub New(ByVal button As EditorButton)
            Me.Button = button
        End Sub

        Public ReadOnly Property Button As EditorButton
    End Class

    ''' <summary>The buttons on one side of an editor; each one added is shown in the editor.</summary>
    Public Class EditorButtonsCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)

        Private ReadOnly _editor As UltraTextEditor

        Friend Sub New(ByVal editor As UltraTextEditor)
            _editor = editor
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As EditorButton)
            MyBase.InsertItem(index, item)
            _editor.Controls.Add(item.Button)
            AddHandler item.Button.Click, Sub() _editor.OnEditorButtonClick(New EditorButtonEventArgs(item))
        End Sub
    End Class

    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize

        Private _appearance As Appearance
        Private _borderStyle As UIElementBorderStyle

        Public Event EditorButtonClick As EventHandler(Of EditorButtonEventArgs)
        Public Event ValueChanged As EventHandler

        Public Sub New()
            ButtonsRight = New EditorButtonsCollection(Me)
        End Sub

        Public ReadOnly Property ButtonsRight As EditorButtonsCollection
        Public Property DisplayStyle As EmbeddableElementDisplayStyle
        Public Property NullText As String
        Public Property NullTextAppearance As Appearance
        Public Property UseFlatMode As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing, "", value.ToString)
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

        Public Shadows Property BorderStyle As UIElementBorderStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As UIElementBorderStyle)
                _borderStyle = value
                MyBase.BorderStyle = If(value = UIElementBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        ''' <summary>After the box has drawn itself, the appearance's border colour frames it.</summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg <> &HF OrElse _appearance Is Nothing OrElse _appearance.BorderColor.IsEmpty Then Return
            Using g As Graphics = CreateGraphics(), pen As New Pen(_appearance.BorderColor)
                g.DrawRectangle(pen, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            End Using
        End Sub

        Friend Sub OnEditorButtonClick(ByVal e As EditorButtonEventArgs)
            RaiseEvent EditorButtonClick(Me, e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
