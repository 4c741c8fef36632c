' Pairs a provisioning status with the service plan it refers to, and converts from a ComplexType
' the same way as the other MSOL classes.
Imports Ellerix.Proxies

<Serializable()> _
Public Class MSOLServiceStatus
    Public ProvisioningStatus As String
    ''' <summary>
    ''' Starts as an empty MSOLServicePlan, so reading it never gives Nothing unless something
    ''' assigns Nothing later.
    ''' </summary>
    Public serviceplan As New MSOLServicePlan


    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLServiceStatus
        Dim result As New MSOLServiceStatus
        obj.PropsToFields(result)
        Return result
    End Operator

    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLServiceStatus
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLServiceStatus")
        End If

    End Operator

End Class
