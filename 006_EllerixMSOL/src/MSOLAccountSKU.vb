Imports Ellerix.Proxies

<Serializable()> _
Public Class MSOLAccountSKU
    ''' <summary>
    ''' Could be Office365
    ''' </summary>
    Public AccountName As String
    ''' <summary>
    ''' Directory name
    ''' </summary>
    Public AccountObjectId As String
    ''' <summary>
    ''' directory:license name
    ''' </summary>
    Public AccountSkuId As String

    ''' <summary>
    ''' Amount of licenses which can be assigned
    ''' </summary>
    Public ActiveUnits As Integer

    ''' <summary>
    ''' Amount of licenses which are currently assigned
    ''' </summary>
    Public ConsumedUnits As Integer

    ''' <summary>
    ''' Unit counts are plain Integers that stay 0 when not filled, so 0 cannot be told apart from a
    ''' missing value.
    ''' </summary>
    Public LockedOutUnits As Integer
    ''' <summary>
    ''' Both lists start empty rather than Nothing on a new instance, though PropsToFields may
    ''' replace them.
    ''' </summary>
    Public ServiceStatus As New List(Of MSOLServiceStatus)
    ''' <summary>
    ''' (Guid)
    ''' </summary>
    Public SkuId As String
    ''' <summary>
    ''' Readable name of the SKU
    ''' </summary>
    Public SkuPartNumber As String
    Public SubscriptionIds As New List(Of String)
    Public SuspendedUnits As Integer
    Public TargetClass As String
    Public WarningUnits As Integer


    ''' <summary>
    ''' ComplexType input goes through the operator below, which fills a fresh instance. Any other
    ''' type throws NotSupportedException naming its runtime type.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLAccountSKU
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLAccountSKU")
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLAccountSKU
        Dim result As New MSOLAccountSKU
        obj.PropsToFields(result)
        Return result
    End Operator

End Class
