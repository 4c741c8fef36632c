''' <summary>
''' Converts a loosely typed proxy object into a serializable, strongly typed user record with one
''' public field per user attribute. A TypelessObject goes through the first conversion operator,
''' which narrows it to ComplexType so the second operator can build the record. That operator fills
''' the fields through Proxies.Extensions.PropsToFields and then makes sure every list field is
''' non-Nothing, so callers can enumerate the lists without checking first.
''' </summary>
<Serializable>
Public Class MsolUser
    Public Password As String
    ''' <summary>
    ''' Starts as an empty list, as do the other list fields here, so a record built without
    ''' conversion can also be enumerated.
    ''' </summary>
    Public AlternateEmailAddresses As New List(Of String)
    Public AlternateMobilePhones As New List(Of String)
    Public AlternativeSecurityIds As New List(Of String)
    Public BlockCredential As Boolean
    Public City As String
    Public CloudExchangeRecipientDisplayType As String
    Public Country As String
    Public Department As String
    Public DisplayName As String
    Public Fax As String
    Public FirstName As String
    Public IsBlackberryUser As Boolean
    Public IsLicensed As Boolean
    Public LastDirSyncTime As Date
    Public LastName As String
    Public LastPasswordChangeTimestamp As Object
    Public LicenseReconciliationNeeded As Boolean
    Public Licenses As New List(Of MSOLicense)
    Public LiveId As String
    Public MobilePhone As String
    Public ObjectId As String
    Public Office As String
    Public OverallProvisioningStatus As String
    Public PasswordNeverExpires As Boolean
    Public PasswordResetNotRequiredDuringActivate As Boolean
    Public PhoneNumber As String
    Public PostalCode As String
    Public PreferredLanguage As String
    Public ProxyAddresses As New List(Of String)
    Public SoftDeletionTimestamp As Date
    Public State As String
    Public StreetAddress As String
    Public StrongPasswordRequired As Boolean
    Public StsRefreshTokensValidFrom As Date
    Public Title As String
    Public UsageLocation As String
    Public UserLandingPageIdentifierForO365Shell As String
    Public UserPrincipalName As String
    Public UserType As String
    Public ValidationStatus As String


    ''' <summary>
    ''' Casts a TypelessObject into a MsolUser
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.TypelessObject) As MsolUser
        ' A Nothing input yields Nothing before the type test, so the exception branch never has
        ' to read the type of a missing object.
        If obj Is Nothing Then Return Nothing

        If TypeOf obj Is Proxies.ComplexType Then
            ' The cast picks ComplexType, and returning it as MsolUser runs the ComplexType
            ' operator below implicitly.
            Return CType(obj, Proxies.ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MsolUser")
        End If
    End Operator

    ''' <summary>
    ''' Casts a ComplexType into a MsolUser
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.ComplexType) As MsolUser
        If obj Is Nothing Then Return Nothing
        ' With no properties, PropsToFields is skipped and a fresh record with its empty lists is
        ' returned.
        If obj.Properties.Count = 0 Then Return New MsolUser

        Dim out As New MsolUser

        Proxies.Extensions.PropsToFields(obj, out)

        ' Any list field that the preceding call left as Nothing is replaced by an empty one,
        ' which keeps the non-Nothing guarantee for every list.
        If out.Licenses Is Nothing Then out.Licenses = New List(Of MSOLicense)
        If out.AlternateEmailAddresses Is Nothing Then out.AlternateEmailAddresses = New List(Of String)
        If out.AlternateMobilePhones Is Nothing Then out.AlternateMobilePhones = New List(Of String)
        If out.AlternativeSecurityIds Is Nothing Then out.AlternativeSecurityIds = New List(Of String)

        If out.ProxyAddresses Is Nothing Then out.ProxyAddresses = New List(Of String)

        Return out
    End Operator

End Class
