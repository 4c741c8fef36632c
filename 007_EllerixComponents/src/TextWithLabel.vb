Imports System.ComponentModel

''' <summary>
''' The text box sibling of ComboWithLabel: a caption label beside a Krypton text box.
''' </summary>
Public Class TextWithLabel
    Inherits UserControl

    Private WithEvents txtTextBox As New ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private lblCaption As New ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private _captionFixedWidth As Boolean
    Private _captionWidth As Integer

    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        lblCaption.Dock = DockStyle.Left
        lblCaption.Text = "Caption"
        Controls.Add(txtTextBox)
        Controls.Add(lblCaption)
    End Sub

    <Browsable(True)>
    Public Overrides Property Text() As String
        Get
            Return txtTextBox.Text
        End Get
        Set(ByVal Value As String)
            txtTextBox.Text = Value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal Value As String)
            lblCaption.Text = Value
        End Set
    End Property

    Public Property [ReadOnly]() As Boolean
        Get
            Return txtTextBox.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            txtTextBox.ReadOnly = Value
        End Set
    End Property

    Public Property IgnoreOnValidation() As Boolean

    ''' <summary>
    ''' The hint for an empty box, with its colour and font; held for the host form.
    ''' </summary>
    Public Property NullText() As String
    Public Property NullTextColor() As Color
    Public Property NullTextFont() As Font

    Public Property CaptionFixedWidth() As Boolean
        Get
            Return _captionFixedWidth
        End Get
        Set(ByVal Value As Boolean)
            lblCaption.AutoSize = Not Value
            If Value Then lblCaption.Width = _captionWidth
            _captionFixedWidth = Value
        End Set
    End Property

    Public Property CaptionWidth() As Integer
        Get
            If _captionFixedWidth Then Return lblCaption.Width
            Return _captionWidth
        End Get
        Set(ByVal Value As Integer)
            If _captionFixedWidth Then lblCaption.Width = Value
            _captionWidth = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Caption() As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Get
            Return lblCaption
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property TextBox() As ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Get
            Return txtTextBox
        End Get
    End Property

    ''' <summary>
    ''' The text box takes the room beside the caption, centred in height; designers that give it an
    ''' anchor and place of their own (ADCredentialSelector) are overruled here.
    ''' </summary>
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        txtTextBox.SetBounds(lblCaption.Right, (Height - txtTextBox.Height) \ 2, Width - lblCaption.Right, 0, BoundsSpecified.Location Or BoundsSpecified.Width)
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextBox.TextChanged
        RaiseEvent TextChanged(sender, e)
    End Sub

End Class
