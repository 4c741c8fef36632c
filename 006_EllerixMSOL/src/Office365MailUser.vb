''' <summary>
''' Holds a mail user's attributes as public fields and builds one from a proxy object. A
''' TypelessObject is accepted only when it is a ComplexType, and the conversion then defers to the
''' ComplexType operator. That operator creates a blank instance and fills it through
''' Proxies.Extensions.PropsToFields. Unlike the mailbox and group records, this type offers no
''' lookup by attribute name, so callers read the fields directly.
''' </summary>
<Serializable>
Public Class Office365MailUser

    ''' <summary>
    ''' No list field here is initialised, so each one stays Nothing unless the conversion assigns
    ''' it; check for Nothing before enumerating.
    ''' </summary>
    Public AcceptMessagesOnlyFrom As List(Of String)
    Public AcceptMessagesOnlyFromDLMembers As List(Of String)
    Public AcceptMessagesOnlyFromSendersOrMembers As List(Of String)
    Public AccountDisabled As Boolean
    Public AddressListMembership As List(Of String)
    ''' <summary>
    ''' Holds Guid values rather than strings, unlike the other list fields.
    ''' </summary>
    Public AggregatedMailboxGuids As List(Of Guid)
    ''' <summary>
    ''' The brackets allow the Visual Basic keyword Alias to be used as a field name.
    ''' </summary>
    Public [Alias] As String
    Public ArbitrationMailbox As String
    Public ArchiveDatabase As String
    ''' <summary>
    ''' Guid, Boolean and Date fields are value types, so an attribute the conversion does not
    ''' assign reads as the type's default rather than Nothing.
    ''' </summary>
    Public ArchiveGuid As Guid
    Public ArchiveName As List(Of String)
    Public ArchiveQuota As String
    Public ArchiveRelease As String
    Public ArchiveStatus As String
    Public ArchiveWarningQuota As String
    Public BypassModerationFromSendersOrMembers As List(Of String)
    Public CalendarVersionStoreDisabled As Boolean
    ''' <summary>
    ''' CustomAttribute1 to 15 are single strings, while ExtensionCustomAttribute1 to 5 further down
    ''' are lists.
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
    Public DeliverToMailboxAndForward As Boolean
    Public DisabledArchiveDatabase As String
    Public DisabledArchiveGuid As Guid
    Public DisplayName As String
    Public DistinguishedName As String
    Public EmailAddresses As List(Of String)
    Public EmailAddressPolicyEnabled As Boolean
    ''' <summary>
    ''' This is a Date rather than a nullable Date, so a missing hold end date cannot be told apart
    ''' from the default value.
    ''' </summary>
    Public EndDateForRetentionHold As Date
    Public ExchangeGuid As Guid
    Public ExchangeUserAccountControl As String
    Public ExchangeVersion As String
    Public ExtensionCustomAttribute1 As List(Of String)
    Public ExtensionCustomAttribute2 As List(Of String)
    Public ExtensionCustomAttribute3 As List(Of String)
    Public ExtensionCustomAttribute4 As List(Of String)
    Public ExtensionCustomAttribute5 As List(Of String)
    Public Extensions As List(Of String)
    Public ExternalDirectoryObjectId As String
    Public ExternalEmailAddress As String
    Public ForwardingAddress As String
    Public GrantSendOnBehalfTo As List(Of String)
    Public Guid As Guid
    Public HasPicture As Boolean
    Public HasSpokenName As Boolean
    Public HiddenFromAddressListsEnabled As Boolean
    Public Id As String
    Public Identity As String
    Public ImmutableId As String
    Public InPlaceHolds As List(Of String)
    Public IsSoftDeletedByDisable As Boolean
    Public IsSoftDeletedByRemove As Boolean
    Public IsValid As Boolean
    Public JournalArchiveAddress As String
    Public LastExchangeChangedTime As Date
    Public LegacyExchangeDN As String
    Public LitigationHoldDate As Date
    Public LitigationHoldEnabled As Boolean
    Public LitigationHoldOwner As String
    Public MacAttachmentFormat As String
    Public MailTip As String
    Public MailTipTranslations As List(Of String)
    ''' <summary>
    ''' Size and quota limits are kept as text rather than numbers, so any arithmetic on them needs
    ''' parsing first.
    ''' </summary>
    Public MaxReceiveSize As String
    Public MaxSendSize As String
    Public MessageBodyFormat As String
    Public MessageFormat As String
    Public MicrosoftOnlineServicesID As String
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
    Public ProtocolSettings As List(Of String)
    Public RecipientLimits As String
    Public RecipientType As String
    Public RecipientTypeDetails As String
    Public RecoverableItemsQuota As String
    Public RecoverableItemsWarningQuota As String
    Public RejectMessagesFrom As List(Of String)
    Public RejectMessagesFromDLMembers As List(Of String)
    Public RejectMessagesFromSendersOrMembers As List(Of String)
    Public RequireSenderAuthenticationEnabled As Boolean
    Public ResetPasswordOnNextLogon As Boolean
    Public RetainDeletedItemsFor As String
    Public RetentionComment As String
    Public RetentionHoldEnabled As Boolean
    Public RetentionUrl As String
    Public SamAccountName As String
    Public SendModerationNotifications As String
    Public SimpleDisplayName As String
    Public SingleItemRecoveryEnabled As Boolean
    Public UMDtmfMap As List(Of String)
    Public UsageLocation As String
    Public UseMapiRichTextFormat As String
    Public UsePreferMessageFormat As Boolean
    Public UserPrincipalName As String
    Public WhenChanged As Date
    Public WhenChangedUTC As Date
    Public WhenCreated As Date
    Public WhenCreatedUTC As Date
    Public WhenMailboxCreated As Date
    Public WhenSoftDeleted As Date
    Public WindowsEmailAddress As String
    Public WindowsLiveID As String

    ''' <summary>
    ''' Casts a TypelessObject into a Office365MailUser
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.TypelessObject) As Office365MailUser
        ' Only a ComplexType can be converted; any other TypelessObject subtype takes the Else
        ' branch.
        If TypeOf obj Is Proxies.ComplexType Then
            ' The value is returned as Office365MailUser, so the ComplexType operator below runs
            ' implicitly on it.
            Return CType(obj, Proxies.ComplexType)
        Else
            ' The exception text includes the runtime type name of the rejected object.
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to Office365MailUser")
        End If
    End Operator

    ''' <summary>
    ''' Casts a ComplexType into a Office365MailUser
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.ComplexType) As Office365MailUser
        ' Each conversion starts from a new instance in which every field holds its default.
        Dim out As New Office365MailUser

        ' Fills the new instance from the proxy; anything this call leaves unassigned keeps the
        ' default noted above.
        Proxies.Extensions.PropsToFields(obj, out)

        ' The instance is returned without any check on which fields were filled.
        Return out
    End Operator

End Class
