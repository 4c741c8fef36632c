' Stand-in for the Infragistics.Win conditions: a value is compared with each condition in turn,
' and the appearance of the first that holds is the one the value gets.
Namespace Infragistics.Win

    Public Enum ConditionOperator
        Equals = 0
        [Like]
    End Enum

    Public Interface ICondition
        Function Matches(ByVal value As Object) As Boolean
    End Interface

    Public Class OperatorCondition
        Implements ICondition

        Public Sub New(ByVal conditionOperator As ConditionOperator, ByVal compareValue As Object, ByVal caseSensitive As Boolean, ByVal valueType As Type)
            Me.ConditionOperator = conditionOperator
            Me.CompareValue = compareValue
            Me.CaseSensitive = caseSensitive
        End Sub

        Public ReadOnly Property ConditionOperator As ConditionOperator
        Public ReadOnly Property CompareValue As Object
        Public ReadOnly Property CaseSensitive As Boolean

        Public Function Matches(ByVal value As Object) As Boolean Implements ICondition.Matches
            Dim text As String = If(value Is Nothing OrElse value Is DBNull.Value, "", value.ToString)
            Dim compare As String = If(CompareValue Is Nothing, "", CompareValue.ToString)
            If Not CaseSensitive Then text = text.ToLowerInvariant : compare = compare.ToLowerInvariant
            If ConditionOperator = ConditionOperator.Like Then Return text Like compare
            Return text = compare
        End Function
    End Class

    Public Class ConditionValueAppearance
        Private ReadOnly _conditions As ICondition()
        Private ReadOnly _appearances As Appearance()

        Public Sub New(ByVal conditions As ICondition(), ByVal appearances As Appearance())
            _conditions = conditions
            _appearances = appearances
        End Sub

        ''' <summary>The appearance of the first condition the value meets, or Nothing.</summary>
        Public Function GetAppearance(ByVal value As Object) As Appearance
            For i As Integer = 0 To _conditions.Length - 1
                If _conditions(i).Matches(value) Then Return _appearances(i)
            Next
            Return Nothing
        End Function
    End Class

End Namespace
