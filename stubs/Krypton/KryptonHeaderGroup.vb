' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup: a primary header on top, a
' secondary header below, and the panel that holds the group's controls between them.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonHeaderGroup
        Inherits Panel
        Implements ISupportInitialize

        Friend ReadOnly PrimaryHeader As New KryptonHeader With {.Dock = DockStyle.Top}
        Friend ReadOnly SecondaryHeader As New KryptonHeader With {.Dock = DockStyle.Bottom, .HeaderStyle = HeaderStyle.Secondary}

        Public Sub New()
            Panel = New KryptonPanel With {.Dock = DockStyle.Fill}
            ButtonSpecs = New ButtonSpecCollection(Of ButtonSpecHeaderGroup)(AddressOf Place)
            StateCommon = New PaletteState(Me)
            StateNormal = New PaletteState(Me)
            Controls.Add(SecondaryHeader)
            Controls.Add(PrimaryHeader)
            Controls.Add(Panel)
            Panel.BringToFront()
        End Sub

        Public ReadOnly Property Panel As KryptonPanel
        Public ReadOnly Property ButtonSpecs As ButtonSpecCollection(Of ButtonSpecHeaderGroup)
        Public ReadOnly Property StateCommon As PaletteState
        Public ReadOnly Property StateNormal As PaletteState
        Public Property PaletteMode As PaletteMode

        Public Property HeaderStylePrimary As HeaderStyle
            Get
                Return PrimaryHeader.HeaderStyle
            End Get
            Set(ByVal value As HeaderStyle)
                PrimaryHeader.HeaderStyle = value
                Fit()
            End Set
        End Property

        Public Property HeaderStyleSecondary As HeaderStyle
            Get
                Return SecondaryHeader.HeaderStyle
            End Get
            Set(ByVal value As HeaderStyle)
                SecondaryHeader.HeaderStyle = value
                Fit()
            End Set
        End Property

        Public ReadOnly Property ValuesPrimary As HeaderValues
            Get
                Return PrimaryHeader.Values
            End Get
        End Property

        Public ReadOnly Property ValuesSecondary As HeaderValues
            Get
                Return SecondaryHeader.Values
            End Get
        End Property

        Public Property HeaderVisiblePrimary As Boolean
            Get
                Return PrimaryHeader.Visible
            End Get
            Set(ByVal value As Boolean)
                PrimaryHeader.Visible = value
                Fit()
            End Set
        End Property

        Public Property HeaderVisibleSecondary As Boolean
            Get
                Return SecondaryHeader.Visible
            End Get
            Set(ByVal value As Boolean)
                SecondaryHeader.Visible = value
                Fit()
            End Set
        End Property

        Private Sub Place(ByVal spec As ButtonSpec)
            Dim location As HeaderLocation = CType(spec, ButtonSpecHeaderGroup).HeaderLocation
            If spec.Button.Parent IsNot Nothing Then spec.Button.Parent.Controls.Remove(spec.Button)
            If location = HeaderLocation.Secondary Then SecondaryHeader.Place(spec) Else PrimaryHeader.Place(spec)
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            Fit()
        End Sub

        ''' <summary>The panel takes the room the headers leave at once, also while layout is suspended,
        ''' as the controls the designer anchors in it are placed against that size.</summary>
        Private Sub Fit()
            If Panel IsNot Nothing Then LayoutEngine.Layout(Me, New LayoutEventArgs(Panel, "Bounds"))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
