''' <summary>
''' Holds a group record's attributes as public fields and builds one from a proxy object.
''' Conversion from TypelessObject checks for ComplexType and then hands off to the ComplexType
''' operator. That operator creates a new instance and fills it through
''' Proxies.Extensions.PropsToFields. GetLinkAttribute then reads one of the fifteen CustomAttribute
''' fields by its extensionAttribute name.
''' </summary>
<Serializable>
Public Class Office365ExchangeGroup

    ''' <summary>
    ''' List fields here are not initialised and stay Nothing until the conversion assigns them;
    ''' Members is the only exception.
    ''' </summary>
    Public AcceptMessagesOnlyFrom As List(Of String)
    Public AcceptMessagesOnlyFromDLMembers As List(Of String)
    Public AcceptMessagesOnlyFromSendersOrMembers As List(Of String)
    Public AddressListMembership As List(Of String)
    ''' <summary>
    ''' The brackets let the field use Alias, which is a Visual Basic keyword, as its name.
    ''' </summary>
    Public [Alias] As String
    Public ArbitrationMailbox As String
    Public BypassModerationFromSendersOrMembers As List(Of String)
    Public BypassNestedModerationEnabled As Boolean
    ''' <summary>
    ''' The fifteen CustomAttribute fields are the only values GetLinkAttribute can return, and
    ''' their declaration order has no effect on the lookup.
    ''' </summary>
    Public CustomAttribute1 As String
    Public CustomAttribute10 As String
    Public CustomAttribute11 As String
    Public CustomAttribute12 As String
    Public CustomAttribute13 As String
    Public CustomAttribute14 As String
    Public CustomAttribute15 As String
    Public CustomAttribute2 As String
    Public CustomAttribute3 As String
    Public CustomAttribute4 As String
    Public CustomAttribute5 As String
    Public CustomAttribute6 As String
    Public CustomAttribute7 As String
    Public CustomAttribute8 As String
    Public CustomAttribute9 As String
    Public DisplayName As String
    Public DistinguishedName As String
    Public EmailAddresses As List(Of String)
    Public EmailAddressPolicyEnabled As Boolean
    Public ExchangeVersion As String
    Public ExpansionServer As String
    ''' <summary>
    ''' These list-valued extension fields are separate from CustomAttribute1 to 15, and
    ''' GetLinkAttribute never reaches them.
    ''' </summary>
    Public ExtensionCustomAttribute1 As List(Of String)
    Public ExtensionCustomAttribute2 As List(Of String)
    Public ExtensionCustomAttribute3 As List(Of String)
    Public ExtensionCustomAttribute4 As List(Of String)
    Public ExtensionCustomAttribute5 As List(Of String)
    Public ExternalDirectoryObjectId As String
    Public GrantSendOnBehalfTo As List(Of String)
    Public GroupType As String
    Public Guid As Guid
    Public HiddenFromAddressListsEnabled As Boolean
    Public Id As String
    Public Identity As String
    Public IsValid As Boolean
    Public LastExchangeChangedTime As Date
    Public LegacyExchangeDN As String
    Public MailTip As String
    Public MailTipTranslations As List(Of String)
    Public ManagedBy As List(Of String)
    Public MaxReceiveSize As String
    Public MaxSendSize As String
    Public MemberDepartRestriction As String
    Public MemberJoinRestriction As String
    Public ModeratedBy As List(Of String)
    Public ModerationEnabled As Boolean
    Public Name As String
    Public ObjectCategory As String
    Public ObjectClass As List(Of String)
    Public ObjectState As String
    Public OrganizationalUnit As String
    Public OrganizationId As String
    Public OriginatingServer As String
    Public PoliciesExcluded As List(Of String)
    Public PoliciesIncluded As List(Of String)
    Public PrimarySmtpAddress As String
    Public RecipientType As String
    Public RecipientTypeDetails As String
    Public RejectMessagesFrom As List(Of String)
    Public RejectMessagesFromDLMembers As List(Of String)
    Public RejectMessagesFromSendersOrMembers As List(Of String)
    Public ReportToManagerEnabled As Boolean
    Public ReportToOriginatorEnabled As Boolean
    Public RequireSenderAuthenticationEnabled As Boolean
    Public SamAccountName As String
    Public SendModerationNotifications As String
    Public SendOofMessageToOriginatorEnabled As Boolean
    Public SimpleDisplayName As String
    Public UMDtmfMap As List(Of String)
    Public WhenChanged As Date
    Public WhenChangedUTC As Date
    Public WhenCreated As Date
    Public WhenCreatedUTC As Date
    Public WindowsEmailAddress As String
    ''' <summary>
    ''' This is the only list created at construction, so Members is non-Nothing even when the
    ''' conversion does not assign it.
    ''' </summary>
    Public Members As New List(Of String)

    ''' <summary>
    ''' Gets a link attribute value
    ''' </summary>
    ''' <param name="LinkAttribute">An attribute</param>
    Public Function GetLinkAttribute(LinkAttribute As String) As String
        ' Maps the names extensionAttribute1 to extensionAttribute15 one-to-one onto
        ' CustomAttribute1 to 15. For example, extensionAttribute12 returns CustomAttribute12,
        ' which is Nothing if it was never assigned.
        Select Case LinkAttribute
            Case "extensionAttribute1"
                Return CustomAttribute1
            Case "extensionAttribute2"
                Return CustomAttribute2
            Case "extensionAttribute3"
                Return CustomAttribute3
            Case "extensionAttribute4"
                Return CustomAttribute4
            Case "extensionAttribute5"
                Return CustomAttribute5
            Case "extensionAttribute6"
                Return CustomAttribute6
            Case "extensionAttribute7"
                Return CustomAttribute7
            Case "extensionAttribute8"
                Return CustomAttribute8
            Case "extensionAttribute9"
                Return CustomAttribute9
            Case "extensionAttribute10"
                Return CustomAttribute10
            Case "extensionAttribute11"
                Return CustomAttribute11
            Case "extensionAttribute12"
                Return CustomAttribute12
            Case "extensionAttribute13"
                Return CustomAttribute13
            Case "extensionAttribute14"
                Return CustomAttribute14
            Case "extensionAttribute15"
                Return CustomAttribute15
            ' Any other name returns String.Empty, so an unknown name gives an empty string while
            ' a known but unassigned attribute gives Nothing.
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Casts a Proxies.TypelessObject into a Office365ExchangeGroup
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.TypelessObject) As Office365ExchangeGroup
        ' Only ComplexType instances can be converted; the Else branch rejects every other
        ' TypelessObject subtype.
        If TypeOf obj Is Proxies.ComplexType Then
            ' Returning the ComplexType as Office365ExchangeGroup runs the ComplexType operator
            ' below implicitly.
            Return CType(obj, Proxies.ComplexType)
        Else
            ' The message includes the runtime type name, so the caller can see which source type
            ' could not be converted.
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to Office365ExchangeGroup")
        End If
    End Operator

    ''' <summary>
    ''' Casts a ComplexType into a Office365ExchangeGroup
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.ComplexType) As Office365ExchangeGroup
        ' Each conversion starts from a new instance, so converted groups never share the initial
        ' Members list.
        Dim out As New Office365ExchangeGroup

        ' Fields this call does not set keep their defaults: Nothing for strings and most lists,
        ' an empty Members list, and default values for the Boolean, Date and Guid fields.
        Proxies.Extensions.PropsToFields(obj, out)

        Return out
    End Operator

End Class
