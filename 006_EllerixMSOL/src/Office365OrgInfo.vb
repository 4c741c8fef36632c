Imports Ellerix.Proxies

''' <summary>
''' Data holder with no behaviour of its own; the two operators below are the only way it is filled
''' from a ComplexType.
''' </summary>
<Serializable()> _
Public Class Office365OrgInfo
    ''' <summary>
    ''' Name of the organization
    ''' </summary>
    Public Name As String

    Public Guid As Guid


    Public MaxConcurrentMigrations As Integer

    Public IsExcludedFromOnboardMigration As Boolean

    Public IsExcludedFromOffboardMigration As Boolean

    Public LegacyExchangeDN As String

    Public IsTenantAccessBlocked As Boolean

    Public IsUpgradingOrganization As Boolean

    Public IsUpdatingServicePlan As Boolean

    Public ServicePlan As String
    Public DistinguishedName As String

    Public WhenChangedUTC As DateTime

    Public WhenCreatedUTC As DateTime

    ''' <summary>
    ''' Only a ComplexType converts, and the return goes through the ComplexType operator below.
    ''' Other types throw NotSupportedException; a Nothing argument fails on GetType() with
    ''' NullReferenceException instead.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As Office365OrgInfo
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to Office365OrgInfo")
        End If
    End Operator

    ''' <summary>
    ''' Starts from a new instance, so any field PropsToFields does not set keeps its default, such
    ''' as Nothing or Date.MinValue.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As ComplexType) As Office365OrgInfo
        Dim result As New Office365OrgInfo
        obj.PropsToFields(result)
        Return result
    End Operator

End Class
