''' <summary>Control to edit a server connection.</summary>
Public Class ConnectionEditor

    ''' <summary>Address of the server.</summary>
    Public Property Server() As String
        Get
            Server = txtDC.Text
        End Get
        Set(ByVal Value As String)
            txtDC.Text = Value
        End Set
    End Property
    ''' <summary>Account of the connection.</summary>
    Public Property Username() As String
        Get
            Username = txtAccount.Text
        End Get
        Set(ByVal Value As String)
            txtAccount.Text = Value
        End Set
    End Property
    ''' <summary>Password of the connection.</summary>
    Public Property Password() As String
        Get
            Password = txtPassword.Text
        End Get
        Set(ByVal Value As String)
            txtPassword.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Masks the password box after the designer has built it, so these settings override the
    ''' designer's values.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        txtPassword.TextBox.PasswordChar = ChrW(110)
        ' The mask character is drawn with the Marlett symbol font, so change the character code
        ' and this font together.
        txtPassword.TextBox.StateCommon.Content.Font = New Font("Marlett", 7.5!, FontStyle.Regular, GraphicsUnit.Point)
        txtPassword.TextBox.StateCommon.Content.Padding = New Padding(4)

    End Sub

End Class
