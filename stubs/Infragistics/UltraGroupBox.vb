' Stand-in for Infragistics.Win.Misc.UltraGroupBox, on the Windows Forms group box.
Namespace Infragistics.Win.Misc

    Public Enum GroupBoxBorderStyle
        [Default] = 0
        Solid
        Etched
        Rounded
        RoundedFlat
        RoundedSolid
        None
    End Enum

    Public Enum GroupBoxViewStyle
        [Default] = 0
        XP
        Office2007
    End Enum

    Public Enum GroupBoxHeaderPosition
        [Default] = 0
        TopInsideBorder
        TopOnBorder
    End Enum

    ''' <summary>Space between a group box's border and its content.</summary>
    Public Class GroupBoxContentPadding
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

    Public Class UltraGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Private _appearance As Appearance

        Public Property BorderStyle As GroupBoxBorderStyle
        Public Property ContentAreaAppearance As Appearance
        Public ReadOnly Property ContentPadding As New GroupBoxContentPadding
        Public Property HeaderAppearance As Appearance
        Public Property HeaderPosition As GroupBoxHeaderPosition
        Public Property ViewStyle As GroupBoxViewStyle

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

        Public Property BackColorInternal As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
