' Names one service plan within a license SKU. The widening operators accept only a ComplexType,
' which PropsToFields copies into a new instance.
Imports Ellerix.Proxies

<Serializable()> _
Public Class MSOLServicePlan
    ''' <summary>
    ''' Name of the service
    ''' </summary>
    Public ServiceName As String
    Public ServicePlanID As String
    Public ServiceType As String
    Public TargetClass As String

    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLServicePlan
        Dim result As New MSOLServicePlan
        obj.PropsToFields(result)
        Return result
    End Operator

    ''' <summary>
    ''' Any TypelessObject other than a ComplexType throws NotSupportedException, and the message
    ''' names its runtime type.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLServicePlan
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLServicePlan")
        End If

    End Operator

End Class
