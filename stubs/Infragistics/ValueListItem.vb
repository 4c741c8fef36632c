' Stand-in for Infragistics.Win.ValueListItem: an item of a drop-down list, a value with the text
' shown for it.
Namespace Infragistics.Win

    Public Class ValueListItem
        Public Sub New()
        End Sub

        Public Sub New(ByVal dataValue As Object)
            Me.DataValue = dataValue
        End Sub

        Public Property DataValue As Object

        Private _displayText As String

        ''' <summary>The text shown; the value's text when none is set.</summary>
        Public Property DisplayText As String
            Get
                Return If(_displayText, If(DataValue Is Nothing, "", DataValue.ToString))
            End Get
            Set(ByVal value As String)
                _displayText = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

End Namespace
