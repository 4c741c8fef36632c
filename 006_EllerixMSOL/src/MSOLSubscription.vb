' Holds one tenant subscription with its license count, lifecycle dates and per-service status. It
' is filled from a ComplexType by the conversion operators.
Imports Ellerix.Proxies

<Serializable()> _
Public Class MSOLSubscription
    ''' <summary>
    ''' Unset dates keep the Date default of 1 January 0001.
    ''' </summary>
    Public DateCreated As Date
    Public NextLifecycleDate As Date
    Public ObjectId As String
    Public OcpSubscriptionId As String
    Public OwnerObjectId As String
    Public OwnerType As String
    ''' <summary>
    ''' Starts as an empty list rather than Nothing.
    ''' </summary>
    Public ServiceStatus As New List(Of MSOLServiceStatus)
    Public SkuId As String
    Public SkuPartNumber As String
    Public Status As String
    Public TotalLicenses As Integer

    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLSubscription
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLSubscription")
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLSubscription
        Dim result As New MSOLSubscription
        obj.PropsToFields(result)
        Return result
    End Operator


End Class
