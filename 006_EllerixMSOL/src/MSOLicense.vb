' Represents a license assigned to a user, together with the status of each service in it. It
' converts from a ComplexType like the other MSOL classes.
Imports Ellerix.Proxies

<Serializable()> _
Public Class MSOLicense
    Public AccountSkuId As String 'License sKuPartNUmber
    ''' <summary>
    ''' Starts as an empty list rather than Nothing.
    ''' </summary>
    Public ServiceStatus As New List(Of MSOLServiceStatus)

    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLicense
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLicense")
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLicense
        Dim result As New MSOLicense
        obj.PropsToFields(result)
        Return result
    End Operator


End Class
