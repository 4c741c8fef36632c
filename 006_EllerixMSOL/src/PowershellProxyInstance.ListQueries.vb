Imports Ellerix.Proxies

Partial Public Class PowershellProxyInstance

    Private _accountSKUs As List(Of MSOLAccountSKU)

    ''' <summary>
    ''' The properties asked for whenever MsolUser objects are fetched, as in GetMsolUser.
    ''' </summary>
    Private Shared ReadOnly MsolUserProperties As String() = {"DisplayName", "UserPrincipalName", "IsLicensed", "ObjectID", "AlternateEmailAddresses", "BlockCredential", "City", "CloudExchangeRecipientDisplayType", "Country", "Department", "FirstName", "ImmutableId", "LastName", "Licenses", "LiveId", "MSExchRecipientTypeDetails", "Office", "OverallProvisioningStatus", "PasswordNeverExpires", "PhoneNumber", "PostalCode", "PreferredLanguage", "ProxyAddresses", "SignInName", "State", "StreetAddress", "Title", "UsageLocation", "UserType", "WhenCreated"}

    ''' <summary>
    ''' A call that found one object returns that object and a call that found several returns a
    ''' list of them, so both become a list here; no result becomes an empty list.
    ''' </summary>
    Private Shared Function ResultToList(Of T)(ByVal value As TypelessObject, ByVal convert As Func(Of TypelessObject, T)) As List(Of T)
        Dim result As New List(Of T)
        If TypeOf value Is ComplexEnumerable Then
            For Each item As TypelessObject In DirectCast(value, ComplexEnumerable)
                result.Add(convert(item))
            Next
        ElseIf value IsNot Nothing Then
            result.Add(convert(value))
        End If
        Return result
    End Function

    Private Function CallMSOLScript(ByVal UserName As String, ByVal Password As String, ByVal scriptCmd As String, ByVal ParamArray PropertyNamesToReturn As String()) As Powershell.Return
        DoConnections(UserName, Password)
        Dim cmdResult As Powershell.Return
        If PropertyNamesToReturn.Length = 0 Then
            cmdResult = _proxy.CallMSOLPowershellScript(_msolSessionID, scriptCmd, True)
        Else
            cmdResult = _proxy.CallMSOLPowershellScript(_msolSessionID, scriptCmd, PropertyNamesToReturn)
        End If
        CheckReturnForErrors(cmdResult, scriptCmd)
        Return cmdResult
    End Function

    Private Function CallExchangeScript(ByVal UserName As String, ByVal Password As String, ByVal scriptCmd As String) As Powershell.Return
        DoConnections(UserName, Password)
        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, scriptCmd, True)
        CheckReturnForErrors(cmdResult, scriptCmd)
        Return cmdResult
    End Function

    Public Function GetMSOLDomains(ByVal UserName As String, ByVal Password As String) As List(Of MSOLDomain) Implements ImsOnLineProxy.GetMSOLDomains
        Return ResultToList(CallMSOLScript(UserName, Password, "get-MsolDomain").Value, Function(o) CType(o, MSOLDomain))
    End Function

    Public Function GetMsolCompanyInformation(ByVal UserName As String, ByVal Password As String) As List(Of MSOLCompanyInfo) Implements ImsOnLineProxy.GetMsolCompanyInformation
        Return ResultToList(CallMSOLScript(UserName, Password, "get-MsolCompanyInformation").Value, Function(o) CType(o, MSOLCompanyInfo))
    End Function

    Public Function GetMsolMSOLAccountSKUs(ByVal UserName As String, ByVal Password As String, Optional ByVal UseCachedVersion As Boolean = True) As List(Of MSOLAccountSKU) Implements ImsOnLineProxy.GetMsolMSOLAccountSKUs
        If UseCachedVersion AndAlso _accountSKUs IsNot Nothing Then Return _accountSKUs
        _accountSKUs = ResultToList(CallMSOLScript(UserName, Password, "get-MsolAccountSku").Value, Function(o) CType(o, MSOLAccountSKU))
        Return _accountSKUs
    End Function

    Public Function GetMsolSubscriptions(ByVal UserName As String, ByVal Password As String) As List(Of MSOLSubscription) Implements ImsOnLineProxy.GetMsolSubscriptions
        Return ResultToList(CallMSOLScript(UserName, Password, "get-MsolSubscription").Value, Function(o) CType(o, MSOLSubscription))
    End Function

    Public Function GetAllMsolUser(ByVal UserName As String, ByVal Password As String) As List(Of MsolUser) Implements ImsOnLineProxy.GetAllMsolUser
        Return ResultToList(CallMSOLScript(UserName, Password, "get-MsolUser -All", MsolUserProperties).Value, Function(o) CType(o, MsolUser))
    End Function

    Public Function GetAllMailboxes(ByVal UserName As String, ByVal Password As String) As List(Of Office365Mailbox) Implements ImsOnLineProxy.GetAllMailboxes
        Return ResultToList(CallExchangeScript(UserName, Password, "get-Mailbox -ResultSize Unlimited").Value, Function(o) CType(o, Office365Mailbox))
    End Function

    Public Function GetAllSoftDeletedMailboxes(ByVal UserName As String, ByVal Password As String) As List(Of Office365Mailbox) Implements ImsOnLineProxy.GetAllSoftDeletedMailboxes
        Return ResultToList(CallExchangeScript(UserName, Password, "get-Mailbox -SoftDeletedMailbox -ResultSize Unlimited").Value, Function(o) CType(o, Office365Mailbox))
    End Function

    ''' <summary>
    ''' Identity wins over AnrSearchString; with neither, GetALLMailUsers lifts the result size
    ''' limit.
    ''' </summary>
    Public Function GetMailUser(ByVal Username As String, ByVal Password As String, Optional ByVal Identity As String = "", Optional ByVal AnrSearchString As String = "", Optional ByVal GetALLMailUsers As Boolean = False) As List(Of Office365MailUser) Implements ImsOnLineProxy.GetMailUser
        Return ResultToList(CallExchangeScript(Username, Password, "get-MailUser" & RecipientFilter(Identity, AnrSearchString, GetALLMailUsers)).Value, Function(o) CType(o, Office365MailUser))
    End Function

    Public Function GetRecipient(ByVal Username As String, ByVal Password As String, ByVal Identity As String) As List(Of Office365MailUser) Implements ImsOnLineProxy.GetRecipient
        Return ResultToList(CallExchangeScript(Username, Password, "get-Recipient" & RecipientFilter(Identity, "", False)).Value, Function(o) CType(o, Office365MailUser))
    End Function

    Public Function GetExchangeGroup(ByVal Username As String, ByVal Password As String, Optional ByVal Identity As String = "", Optional AnrSearchString As String = "", Optional ByVal GetALLExchangeGroups As Boolean = False) As List(Of Office365ExchangeGroup) Implements ImsOnLineProxy.GetExchangeGroup
        Return ResultToList(CallExchangeScript(Username, Password, "get-DistributionGroup" & RecipientFilter(Identity, AnrSearchString, GetALLExchangeGroups)).Value, Function(o) CType(o, Office365ExchangeGroup))
    End Function

    Private Shared Function RecipientFilter(ByVal Identity As String, ByVal AnrSearchString As String, ByVal GetAll As Boolean) As String
        If Not String.IsNullOrEmpty(Identity) Then Return " -Identity '" & Identity.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'"
        If Not String.IsNullOrEmpty(AnrSearchString) Then Return " -Anr '" & AnrSearchString.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'"
        If GetAll Then Return " -ResultSize Unlimited"
        Return ""
    End Function

End Class
