''' <summary>
''' Holds a mailbox's attributes as public fields, builds one from a proxy object, and looks up
''' attribute values by name. The TypelessObject operator accepts only ComplexType and defers to the
''' ComplexType operator, which fills a new instance through Proxies.Extensions.PropsToFields.
''' GetLinkAttribute first maps extensionAttribute names to the CustomAttribute fields. For any
''' other name it searches the public fields by reflection and turns the value it finds into text.
''' </summary>
<Serializable>
Public Class Office365Mailbox

    Public AccountDisabled As Boolean
    Public AdminDisplayVersion As String
    Public AntispamBypassEnabled As Boolean
    Public ArchiveDatabase As String
    Public ArchiveGuid As Guid
    Public ArchiveName As List(Of String)
    Public BypassModerationFromSendersOrMembers As Boolean
    Public CalendarLoggingQuota As String
    Public CalendarRepairDisabled As Boolean
    Public CalendarVersionStoreDisabled As Boolean
    Public CustomAttribute1 As String
    Public CustomAttribute2 As String
    Public CustomAttribute3 As String
    Public CustomAttribute4 As String
    Public CustomAttribute5 As String
    Public CustomAttribute6 As String
    Public CustomAttribute7 As String
    Public CustomAttribute8 As String
    Public CustomAttribute9 As String
    Public CustomAttribute10 As String
    Public CustomAttribute11 As String
    Public CustomAttribute12 As String
    Public CustomAttribute13 As String
    Public CustomAttribute14 As String
    Public CustomAttribute15 As String
    Public Database As String
    Public DefaultPublicFolderMailbox As String
    Public DeliverToMailboxAndForward As Boolean
    Public DisplayName As String
    Public DistinguishedName As String
    Public DowngradeHighPriorityMessagesEnabled As Boolean
    ''' <summary>
    ''' EmailAddresses and GrantSendOnBehalfTo start as empty lists; every other list field starts
    ''' as Nothing.
    ''' </summary>
    Public EmailAddresses As New List(Of String)
    Public EmailAddressPolicyEnabled As Boolean
    Public ExchangeGuid As Guid
    Public ExchangeVersion As String
    Public ExtensionCustomAttribute1 As List(Of String)
    Public ExtensionCustomAttribute2 As List(Of String)
    Public ExtensionCustomAttribute3 As List(Of String)
    Public ExtensionCustomAttribute4 As List(Of String)
    Public ExtensionCustomAttribute5 As List(Of String)
    Public Extensions As List(Of String)
    Public ExternalDirectoryObjectId As String
    Public ExternalOofOptions As String
    Public ForwardingAddress As String
    Public ForwardingSmtpAddress As String
    Public GrantSendOnBehalfTo As New List(Of String)
    Public Guid As Guid
    Public HasPicture As Boolean
    Public HasSnackyAppData As Boolean
    Public HasSpokenName As Boolean
    Public HiddenFromAddressListsEnabled As Boolean
    Public Id As String
    Public Identity As String
    Public ImListMigrationCompleted As Boolean
    Public IsAuxMailbox As Boolean
    Public IsExcludedFromServingHierarchy As Boolean
    Public IsHierarchyReady As Boolean
    Public IsInactiveMailbox As Boolean
    Public IsLinked As Boolean
    Public IsMachineToPersonTextMessagingEnabled As Boolean
    Public IsMailboxEnabled As Boolean
    Public IsPersonToPersonTextMessagingEnabled As Boolean
    Public IsResource As Boolean
    Public IsRootPublicFolderMailbox As Boolean
    Public IsShared As Boolean
    Public IsSoftDeletedByDisable As Boolean
    Public IsSoftDeletedByRemove As Boolean
    Public IssueWarningQuota As String
    Public IsValid As Boolean
    ''' <summary>
    ''' Holds CultureInfo objects; the reflection lookup in GetLinkAttribute joins them using each
    ''' object's ToString.
    ''' </summary>
    Public Languages As List(Of Globalization.CultureInfo)
    ''' <summary>
    ''' This is kept as text here, so GetLinkAttribute returns it through CStr unchanged.
    ''' </summary>
    Public LastExchangeChangedTime As String
    Public LegacyExchangeDN As String
    Public LinkedMasterAccount As String
    Public LitigationHoldEnabled As Boolean
    Public MailAlias As String
    Public MailboxPlan As String
    Public MaxReceiveSize As String
    Public MaxSendSize As String
    Public MessageTrackingReadStatusEnabled As Boolean
    Public MicrosoftOnlineServicesID As String
    Public ModerationEnabled As Boolean
    Public Name As String
    Public ObjectCategory As String
    Public ObjectClass As List(Of String)
    Public ObjectState As String
    Public Office As String
    Public OrganizationalUnit As String
    Public OrganizationId As String
    Public OriginatingServer As String
    Public PoliciesExcluded As List(Of String)
    Public PoliciesIncluded As List(Of String)
    Public PrimarySmtpAddress As String
    Public ProhibitSendQuota As String
    Public ProhibitSendReceiveQuota As String
    Public ProtocolSettings As List(Of String)
    Public RecipientType As String
    Public RecipientTypeDetails As String
    Public RecoverableItemsQuota As String
    Public RecoverableItemsWarningQuota As String
    Public RemoteAccountPolicy As String
    Public RequireSenderAuthenticationEnabled As Boolean
    Public ResetPasswordOnNextLogon As Boolean
    Public RetainDeletedItemsFor As String
    Public RetainDeletedItemsUntilBackup As Boolean
    Public RetentionHoldEnabled As Boolean
    Public RoomMailboxAccountEnabled As Boolean
    Public SamAccountName As String
    Public SendModerationNotifications As String
    Public ServerLegacyDN As String
    Public ServerName As String
    Public SharingPolicy As String
    Public SimpleDisplayName As String
    Public SingleItemRecoveryEnabled As Boolean
    Public SKUAssigned As Boolean
    Public ThrottlingPolicy As String
    Public UMDtmfMap As List(Of String)
    Public UMEnabled As Boolean
    Public UsageLocation As String
    Public UseDatabaseQuotaDefaults As Boolean
    Public UseDatabaseRetentionDefaults As Boolean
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
    ''' Gets a link attribute value
    ''' </summary>
    ''' <param name="LinkAttribute">An attribute</param>
    Public Function GetLinkAttribute(LinkAttribute As String) As String
        ' The names extensionAttribute1 to 15 map to CustomAttribute1 to 15, not to the
        ' list-valued ExtensionCustomAttribute fields. For example, extensionAttribute3 returns
        ' CustomAttribute3.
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
            Case Else
                ' Any other name falls back to reflection over the public instance fields of the
                ' runtime type, so a field such as DisplayName can also be read by its own name.
                Dim Flds = Me.GetType.GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                For Each Fld In Flds
                    ' Matching ignores case, so displayname returns DisplayName, and the first
                    ' match ends the search.
                    If Fld.Name.Equals(LinkAttribute, StringComparison.OrdinalIgnoreCase) Then
                        Dim Value = Fld.GetValue(Me)
                        ' Guid values are formatted with their standard ToString text.
                        If TypeOf Value Is Guid Then Return Value.ToString()
                        ' List(Of String) and List(Of CultureInfo) pass this test through
                        ' covariance, so a list holding A and B returns "A, B". A String does not
                        ' pass, because Char is a value type, so it falls through to CStr.
                        If TypeOf Value Is IEnumerable(Of Object) Then Return String.Join(", ", DirectCast(Value, IEnumerable(Of Object)))
                        ' Booleans, Dates and Strings are converted by CStr, so a Date's text
                        ' follows the current culture.
                        Return CStr(Value)
                    End If
                Next
        End Select

        ' Reached when no field name matches, so an unknown name returns String.Empty.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Casts a ComplexType into a Office365Mailbox
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.ComplexType) As Office365Mailbox
        ' Starts with empty EmailAddresses and GrantSendOnBehalfTo lists; all other fields hold
        ' their defaults until filled.
        Dim out As New Office365Mailbox

        ' Fills the instance from the proxy; any field this call does not assign keeps its
        ' default.
        Proxies.Extensions.PropsToFields(obj, out)

        Return out
    End Operator

    ''' <summary>
    ''' Casts a Proxies.TypelessObject into a Office365Mailbox
    ''' </summary>
    ''' <param name="obj">The object to cast</param>
    ''' <returns></returns>
    Public Shared Widening Operator CType(obj As Proxies.TypelessObject) As Office365Mailbox
        ' Only ComplexType is accepted, and the implicit return below runs the ComplexType
        ' operator declared above.
        If TypeOf obj Is Proxies.ComplexType Then
            Return CType(obj, Proxies.ComplexType)
        Else
            ' The message includes the runtime type name of the rejected object.
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to Office365Mailbox")
        End If
    End Operator

End Class
