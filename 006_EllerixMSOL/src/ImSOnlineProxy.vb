' Declares the operations a proxy object offers for managing an Office 365 tenant: reading
' domains, company details, license SKUs and subscriptions; creating, changing and removing online
' users and mail users; working with Exchange mailboxes and groups; and granting mailbox
' permissions. Apart from GetDateTime, GetPID and CloseDownProxy, every member takes UserName and
' Password first, so each call carries its own credentials and does not depend on an earlier
' sign-in call. Several result classes, such as MSOLDomain and MSOLAccountSKU, build themselves
' from a ComplexType through widening conversion operators. Two serializable enums name group and
' mailbox kinds.
Imports Ellerix.Proxies

Public Interface ImsOnLineProxy


    Function GetDateTime() As DateTime
    Function GetPID() As Integer


    Sub CloseDownProxy()

    Function GetMSOLDomains(ByVal UserName As String, ByVal Password As String) As List(Of MSOLDomain)
    Function GetMsolCompanyInformation(ByVal UserName As String, ByVal Password As String) As List(Of MSOLCompanyInfo)
    ''' <summary>
    ''' UseCachedVersion defaults to True, so a caller that omits it gets whatever the
    ''' implementation treats as the cached result; pass False explicitly to ask for anything else.
    ''' </summary>
    Function GetMsolMSOLAccountSKUs(ByVal UserName As String, ByVal Password As String, Optional ByVal UseCachedVersion As Boolean = True) As List(Of MSOLAccountSKU)
    Function GetMsolSubscriptions(ByVal UserName As String, ByVal Password As String) As List(Of MSOLSubscription)


    ''' <summary>
    ''' Beyond the credentials, only UPN and DisplayName are required. When the call goes through
    ''' this interface, omitted arguments take the defaults declared here (UsageLocation "US", no
    ''' alternate addresses, both password flags False), not defaults an implementing class
    ''' declares.
    ''' </summary>
    Function NewMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal DisplayName As String, Optional ByVal UsageLocation As String = "US", Optional ByVal AlternateEmailAddresses() As String = Nothing, Optional ByVal ForceChangePassword As Boolean = False, Optional ByVal PasswordNeverExpires As Boolean = False, Optional ByVal UserPassword As String = "") As MsolUser
    Function GetAllMsolUser(ByVal UserName As String, ByVal Password As String) As List(Of MsolUser)
    Function GetMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String) As MsolUser
    Function FindMsolUser(ByVal UserName As String, ByVal Password As String, ByVal SearchString As String) As MsolUser
    Function GetExchangeOrgDetails(ByVal UserName As String, ByVal Password As String) As Office365OrgInfo
    Function GetMailbox(ByVal UserName As String, ByVal Password As String, ByVal Parameters As Dictionary(Of String, String)) As Office365Mailbox
    ''' <summary>
    ''' Changes travel as a name-to-value dictionary, so the compiler checks neither the keys nor
    ''' the value types. ReturnMsolUser is True when omitted.
    ''' </summary>
    Function SetMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal Parameters As Dictionary(Of String, Object), Optional ByVal ReturnMsolUser As Boolean = True) As MsolUser
    ''' <summary>
    ''' This member returns nothing, so a caller learns of failure only through an exception or by
    ''' reading the object back. The same holds for the other Sub members.
    ''' </summary>
    Sub EnableMsOlMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal License As String, ByVal UsageLocation As String)
    Function GetAllMailboxes(ByVal UserName As String, ByVal Password As String) As List(Of Office365Mailbox)
    Function GetAllSoftDeletedMailboxes(ByVal UserName As String, ByVal Password As String) As List(Of Office365Mailbox)
    Sub RemoveMsolUser(ByVal UserName As String, ByVal Password As String, ByVal ObjectIDToRemove As String)
    Function SetMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal Parameters As Dictionary(Of String, Object)) As Office365Mailbox
    Sub SetCASMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal Parameters As Dictionary(Of String, Object))
    Sub SetMsolUserPassword(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal NewPassword As String, Optional ByVal ForceChangePassword As Boolean = False)

    'Get Users & Permissions
    Function NewMailUser(ByVal UserName As String, ByVal Password As String, ByVal DisplayName As String, ByVal Name As String, ByVal UserAlias As String, ByVal ExternalEmailAddress As String, ByVal UPN As String, ByVal MailUserPassword As String, Optional ByVal RemotePowerShellEnabled As Boolean = True, Optional ByVal Parameters As Dictionary(Of String, Object) = Nothing) As Office365MailUser
    ''' <summary>
    ''' From here on the first parameter is spelled Username. Its position is unchanged, so only
    ''' callers that use named arguments see the difference.
    ''' </summary>
    Sub SetMailUser(ByVal Username As String, ByVal Password As String, ByVal Identity As String, ByVal Parameters As Dictionary(Of String, Object))
    Sub RemoveMailUser(ByVal Username As String, ByVal Password As String, ByVal Identity As String)
    ''' <summary>
    ''' All three selectors are optional, so a credentials-only call passes two empty strings and
    ''' False. Which selector takes effect when several are set is left to the implementation.
    ''' </summary>
    Function GetMailUser(ByVal Username As String, ByVal Password As String, Optional ByVal Identity As String = "", Optional ByVal AnrSearchString As String = "", Optional ByVal GetALLMailUsers As Boolean = False) As List(Of Office365MailUser)
    Function GetRecipient(ByVal Username As String, ByVal Password As String, ByVal Identity As String) As List(Of Office365MailUser)

    'Get Distribution Groups
    Function GetExchangeGroup(ByVal Username As String, ByVal Password As String, Optional ByVal Identity As String = "", Optional AnrSearchString As String = "", Optional ByVal GetALLExchangeGroups As Boolean = False) As List(Of Office365ExchangeGroup)
    'Create a Distibution group
    Function NewDistributionGroup(ByVal Username As String, ByVal Password As String, ByVal Name As String, ByVal GroupAlias As String, ByVal DisplayName As String, ByVal GroupType As NewGroupType) As Office365ExchangeGroup
    'Extend Group Members
    Sub AppendDistributionGroupMembership(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal Members As List(Of String))
    'Alternate Replace Group membership with members, unsing subtract to remove members
    Sub ReplaceDistributionGroupMembership(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal Members As List(Of String))

    'Get Permissions
    'Take full Access permission
    Sub AddFullAccessMailboxPermission(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal TrusteeID As String)
    'Take Mailbox permission
    Sub AddMailboxPermission(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal trusteeID As String, ByVal permissionsAsMask As Integer, ByVal denySwitch As Boolean, ByVal inheritanceType As Integer)
    'Take Send as Permission
    Sub AddSendAsPermission(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal user As String)

    'Set Distribution Group properties
    Sub SetDistributionGroup(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal Parameters As Dictionary(Of String, Object))

    'Set Regional Configuration
    Sub SetMailboxRegionalConfiguration(ByVal Username As String, ByVal Password As String, ByVal Identity As String,
                                        ByVal LocalizeDefaultFolderName As Boolean, ByVal Language As String, ByVal DateFormat As String, ByVal TimeFormat As String)


    'Allow to remove a Deleted User
    Sub PurgeDeletedMSOLUser(ByVal Username As String, ByVal Password As String, ByVal ObjectIDToRemove As String)
End Interface

''' <summary>
''' Values start at 1, so a NewGroupType variable left at its default holds 0, which matches no
''' named member.
''' </summary>
<Serializable()> _
Public Enum NewGroupType
    Distribution = 1
    Security = 2
End Enum

''' <summary>
''' Normal is 0 even though it is listed third, so a NewMailboxType variable that is never assigned
''' reads as Normal. Because every value is explicit, reordering these lines changes nothing.
''' </summary>
<Serializable()> _
Public Enum NewMailboxType
    Equipment = 1
    Room = 2
    Normal = 0
    SharedMailbox = 3
End Enum
