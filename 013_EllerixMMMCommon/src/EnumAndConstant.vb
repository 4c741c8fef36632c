' Holds the shared constants, enumerations and message texts used by the migration program, and
' chooses between a default branding and an OEM branding at run time. Nearly every member is a
' Shared field set once during shared field initialization. The brand-dependent properties take an
' isOem flag and return one of two fields, usually the one ending in 1 for the default brand and
' in 2 for the OEM brand. GetOEMStatus works the flag out itself by checking for a DLL next to the
' executable and caches the answer. The service-account password is stored encrypted in a shared
' field and decrypted on every read through the Encryption library.
Imports System.IO

Imports Encryption

''' <summary>
''' Every public member is Shared and is reached through the class name, as the properties here do
''' with EnumAndConstant.strCompanyName. Fields declared without an As clause are typed Object, so
''' their values need CStr or an implicit conversion before they can be used as String.
''' ApplicationName does this with CStr, and the String-returning properties do it implicitly.
''' </summary>
Public Class EnumAndConstant
    ''' <summary>
    ''' This is a seperate security mechanism to distinguish the server cert for WCF since it is different from the ADC certificate
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly MigConsoleWCFSPN As String = "ELLERIXCONSOLE/" & My.Computer.Name


    ''' <summary>
    ''' Values are explicit and don't follow declaration order: ExchangePure55 is 1 although it is
    ''' listed after ExchangeMixedMode at 2, and ExchangeModeUnknown is 55, well outside 0 to 2.
    ''' Casting any other integer to this enum gives an unnamed value rather than an error, so code
    ''' that switches on it should keep a default branch.
    ''' </summary>
    Enum ExchangeOperatingMode
        ExchangeNativeMode = 0
        ExchangeMixedMode = 2
        ExchangePure55 = 1
        ExchangeModeUnknown = 55
    End Enum
#Region " Mailbox States "
    ''' <summary>
    ''' Members have no explicit values, so they number from zero in declaration order: None = 0,
    ''' Unassigned = 1, Merge = 2, Reprovision = 3, Assigned = 4. Inserting or moving a member
    ''' shifts every later number, which changes the meaning of any integer already stored for this
    ''' type.
    ''' </summary>
    Public Enum MailboxState
        None
        Unassigned
        Merge
        Reprovision
        Assigned
    End Enum

    ''' <summary>
    ''' What is the migration process
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MigrationScenario
        ''' <summary>
        ''' The numbers are written out, so reordering these three members keeps each value; a new
        ''' scenario needs a number other than 0, 1 or 2.
        ''' </summary>
        LegacyMode = 0
        CrossPremToOffice365WithDirsynch = 1
        DataOnly = 2
    End Enum


    ''' <summary>
    ''' Values are explicit and sparse. 0 to 8 run in sequence, and the remaining members sit at
    ''' 454, 1001, 2341, 2342, 44343 and 56633, so a new member must pick a number none of these
    ''' uses. Because every number is fixed, declaration order carries no meaning: CanceledByScript
    ''' is declared last but its value 1001 falls between 454 and 2341.
    ''' </summary>
    Public Enum MigrationState
        NotMigrated = 0
        MigrationCompleted = 1
        MigrationFailed = 2
        MigrationFailed_WithRollBack = 3
        MigrationExecuting = 4
        RestartMapi = 5
        RestartEx2007CreateMailbox = 6
        ''' <summary>
        ''' BackGroundDataMigrationRequired (7) and MigrationCompletedWithIssues (8) continue the
        ''' sequential block directly after RestartEx2007CreateMailbox (6), so the block 0 to 8 has
        ''' no gaps.
        ''' </summary>
        BackGroundDataMigrationRequired = 7
        MigrationCompletedWithIssues = 8
        RemotePowerShellNotReady = 454
        ''' <summary>
        ''' MAPIOnlyRestartCompleted is 2342 and MAPIOnlyRestartCompletedAndBackFill is 2341, so the
        ''' numeric order of this pair is the reverse of their declaration order.
        ''' </summary>
        MAPIOnlyRestartCompleted = 2342
        MAPIOnlyRestartCompletedAndBackFill = 2341
        Provisioned = 44343
        backfillReady = 56633
        ''' <summary>
        ''' An automated script attempted to cancel the migration
        ''' </summary>
        ''' <remarks></remarks>
        CanceledByScript = 1001
    End Enum
#End Region
    Private _eventLogName As String
    ''' <summary>
    ''' An empty string means the version has not been built yet. ApplicationDisplayVersion fills
    ''' the field on its first read and returns the stored text from then on.
    ''' </summary>
    Private Shared _CacheApplicationDisplayVersion As String = ""
    ''' <summary>
    ''' _cacheGetOEMStatus holds the answer and _cacheGetOemStatusFetched records whether it has
    ''' been computed. GetOEMStatus sets the answer first and the flag second, both inside its Try,
    ''' so a call that throws leaves the flag False and the next call tries again.
    ''' </summary>
    Private Shared _cacheGetOEMStatus As Boolean = False
    Private Shared _cacheGetOemStatusFetched As Boolean = False

    ''' <summary>
    ''' Declared without an As clause, so it returns Object. It reads the public field
    ''' _DefaultPasswordCreatedAccounts, which callers can also read directly; both paths give the
    ''' same value because the field is ReadOnly.
    ''' </summary>
    Public Shared ReadOnly Property DefaultPasswordCreatedAccounts()
        Get
            Return _DefaultPasswordCreatedAccounts
        End Get
    End Property

    ''' <summary>
    ''' The prefix is six uppercase letters from the end of the alphabet, so in a case-insensitive
    ''' alphabetical ascending sort, a key that starts with it sorts after keys that start with any
    ''' other letter.
    ''' </summary>
    Public Shared ReadOnly BottomOfQueuePrefix As String = "ZXZXZX"
    ''' <summary>
    ''' These are registry subkey paths with no hive name, so the caller picks the root key they are
    ''' opened under. ConsoleRegPath and EnterpriseConsoleRegPath are children of
    ''' ConsoleRegPathRoot, and ConsoleRegBatchPath is a child of ConsoleRegPath. Each path repeats
    ''' its parent's text literally, so renaming a parent segment means editing every path below it.
    ''' </summary>
    Public Shared ReadOnly ConsoleRegPathRoot = "Software\Ellerix"
    Public Shared ReadOnly ConsoleRegPath = "Software\Ellerix\Migration Console"
    Public Shared ReadOnly EnterpriseConsoleRegPath = "Software\Ellerix\Enterprise Console"
    Public Shared ReadOnly _DefaultPasswordCreatedAccounts = "<DEFAULT_ACCOUNT_PASSWORD_PLACEHOLDER>"
    Public Shared ReadOnly ConsoleRegBatchPath = "Software\Ellerix\Migration Console\batches"
    ''' <summary>
    ''' &amp;H6400000 is 104,857,600, which is 100 × 1,048,576, so the 100 MB in the trailing
    ''' comment counts binary megabytes. A caller multiplying this by a thread count, for example 8,
    ''' would get 838,860,800 bytes, well inside the ULong range.
    ''' </summary>
    Public Shared ReadOnly PerThreadRequirementBytes As ULong = &H6400000  '100 MB per thread
    ''' <summary>
    ''' These name fields are Object-typed. ApplicationName takes its OEM answer from
    ''' mmmApplicationNameOEM through CStr, but its default branch reads the product name from the
    ''' running executable's version resource rather than from mmmApplicatioName.
    ''' </summary>
    Public Shared ReadOnly mmmApplicatioName = "Mailbox Migration Manager"
    Public Shared ReadOnly mmmApplicationNameOEM = "DalleVia Mailbox Migrator"
    ''' <summary>
    ''' Unlike most brand pairs in this class, these two have no isOem selector property here, so
    ''' the caller decides which one to use.
    ''' </summary>
    Public Shared ReadOnly DelegateResolverApplicationName = "Delegate Resolver - Ellerix Migration Manager"
    Public Shared ReadOnly DelegateResolverApplicationNameOEM = "Delegate Resolver - DalleVia Mailbox Migrator"

    ''' <summary>
    ''' CompnayName returns strCompanyName when IsOem is False and strOEMName otherwise. Both fields
    ''' are Object-typed, and CompnayName's String return converts them implicitly.
    ''' </summary>
    Public Shared ReadOnly strCompanyName = "Ellerix"
    Public Shared ReadOnly strOEMName = "DalleVia"
    ''' <summary>
    ''' ContactEmail returns ContactEmail2 for the OEM brand and ContactEmail1 otherwise. This
    ''' follows the class-wide convention that suffix 1 is the default brand and suffix 2 the OEM
    ''' brand.
    ''' </summary>
    Public Shared ReadOnly ContactEmail1 As String = "Sales@ellerix.example"
    Public Shared ReadOnly ContactEmail2 As String = "Sales@DalleVia.example"

    ''' <summary>
    ''' Like the other brand selectors except CompanyName, this takes the brand from its argument
    ''' instead of calling GetOEMStatus. Passing EnumAndConstant.GetOEMStatus gives the installed
    ''' brand, while passing a literal True or False forces one brand regardless of which DLLs are
    ''' present.
    ''' </summary>
    Public Shared ReadOnly Property ContactEmail(ByVal isOem As Boolean) As String
        Get
            If isOem Then
                Return ContactEmail2
            Else
                Return ContactEmail1
            End If
        End Get
    End Property

    ''' <summary>
    ''' OEM gets PerfCategory2 and the default brand gets PerfCategory1. The two brands use
    ''' different category names, so counters created under one brand's category are not found by
    ''' looking in the other brand's.
    ''' </summary>
    Public Shared ReadOnly Property PerfCategory_General(ByVal isOem As Boolean) As String
        Get
            If isOem Then
                Return PerfCategory2
            Else
                Return PerfCategory1
            End If
        End Get

    End Property

    ''' <summary>
    ''' The default brand gets 3 and the OEM brand gets 4, so the even-numbered categories belong to
    ''' the OEM brand in both selectors, even though the fields are declared in the order 1, 3, 2,
    ''' 4.
    ''' </summary>
    Public Shared ReadOnly Property PerfCategory_Performance(ByVal isOem As Boolean) As String
        Get
            If isOem Then
                Return PerfCategory4
            Else
                Return PerfCategory3
            End If
        End Get
    End Property
    ''' <summary>
    ''' The trailing asterisk acts as a wildcard in an LDAP filter. Combined with DryRunLocaterProp
    ''' into a filter such as (cn=DRYRUNUSER_*), it matches every object whose cn begins with
    ''' DRYRUNUSER_.
    ''' </summary>
    Public Shared ReadOnly DryRunLocaterKey As String = "DRYRUNUSER_*"
    Public Shared ReadOnly DryRunLocaterProp As String = "cn"
    Public Shared ReadOnly ConsoleSlotReaderName As String = "6C90EFE6-A656-4448-BEAB-56C9D88BEE47"
    ''' <summary>
    ''' These are mailto URIs with a subject and a body. %0D%0A is a percent-encoded carriage return
    ''' and line feed, so any text appended to the end of either string starts on a new line of the
    ''' message body. LicenceMailto picks between the two, with 2 for the OEM brand.
    ''' </summary>
    Public Shared ReadOnly LicMailto1 As String = "mailto:sales@ellerix.example?subject=Ellerix MMM50 License Request&body=Request code follows:%0D%0A"
    Public Shared ReadOnly LicMailto2 As String = "mailto:sales@dallevia.example?subject=DalleVia NetMigrate License Request&body=Request code follows:%0D%0A"
    Public Shared ReadOnly __ As String = "<ENCRYPTION_KEY_PLACEHOLDER>"
    ''' <summary>
    ''' A comma-separated list of source:target attribute pairs, and in this list every pair maps an
    ''' attribute to the same name, as in extensionAttribute1:extensionAttribute1. The &amp; joins
    ''' add no separator, so a line break inside the text, such as the one after
    ''' extensionAttribute13:, must neither add nor drop a comma or colon.
    ''' </summary>
    Public Shared ReadOnly Props_ExProps = "extensionAttribute1:extensionAttribute1,extensionAttribute10:extensionAttribute10,extensionAttribute11:extensionAttribute11,extensionAttribute12:extensionAttribute12,extensionAttribute13:" & _
"extensionAttribute13,extensionAttribute14:extensionAttribute14,extensionAttribute15:extensionAttribute15,extensionAttribute2:extensionAttribute2,extensionAttribute3:extensionAttribute3,extensionAttribute4:extensionAttribute4,extensionAttribute5:" & _
"extensionAttribute5,extensionAttribute6:extensionAttribute6,extensionAttribute7:extensionAttribute7,extensionAttribute8:extensionAttribute8,extensionAttribute9:extensionAttribute9,displayNamePrintable:displayNamePrintable,internetEncoding:internetEncoding,mailNickname:mailNickname"

    ''' <summary>
    ''' Same source:target format, for user display attributes. Every pair is an identity mapping,
    ''' such as sn:sn, l:l and url:url, so the value is copied under the same name on the other
    ''' side.
    ''' </summary>
    Public Shared ReadOnly Props_DefaultDisplay = "sn:sn,title:title,description:description,physicalDeliveryOfficeName:physicalDeliveryOfficeName,telephoneNumber:telephoneNumber,facsimileTelephoneNumber:facsimileTelephoneNumber,givenName:givenName," & _
"department:department,company:company,pager:pager,mobile:mobile,homePhone:homePhone,ipPhone:ipPhone,wWWHomePage:wWWHomePage,streetAddress:streetAddress,co:co,info:info,displayName:displayName,c:c,postOfficeBox:postOfficeBox," & _
"initials:initials,postalCode:postalCode,l:l,st:st,otherTelephone:otherTelephone,otherPager:otherPager,otherHomePhone:otherHomePhone,otherFacsimileTelephoneNumber:otherFacsimileTelephoneNumber,otherMobile:otherMobile,otherIpPhone:" & _
"otherIpPhone,url:url"

    ''' <summary>
    ''' The contact counterpart of Props_DefaultDisplay, again with identity pairs only. It adds
    ''' proxyAddresses, the fifteen extension attributes, displayNamePrintable, internetEncoding and
    ''' mailNickname, and it leaves out info and url.
    ''' </summary>
    Public Shared ReadOnly Props_ContactDefaultDisplay = "sn:sn,title:title,description:description,physicalDeliveryOfficeName:physicalDeliveryOfficeName,telephoneNumber:telephoneNumber,facsimileTelephoneNumber:facsimileTelephoneNumber,givenName:givenName,displayName:displayName,department:department,company:company,pager:pager,mobile:mobile,homePhone:homePhone,ipPhone:ipPhone,wWWHomePage:wWWHomePage,streetAddress:streetAddress,co:co,displayName:displayName,c:c,postOfficeBox:postOfficeBox,initials:initials,postalCode:postalCode,l:l,st:st,otherTelephone:otherTelephone,otherPager:otherPager,otherHomePhone:otherHomePhone,otherFacsimileTelephoneNumber:otherFacsimileTelephoneNumber,otherMobile:otherMobile,otherIpPhone:otherIpPhone,proxyAddresses:proxyAddresses,extensionAttribute1:extensionAttribute1,extensionAttribute10:extensionAttribute10,extensionAttribute11:extensionAttribute11,extensionAttribute12:extensionAttribute12,extensionAttribute13:extensionAttribute13,extensionAttribute14:extensionAttribute14,extensionAttribute15:extensionAttribute15,extensionAttribute2:extensionAttribute2,extensionAttribute3:extensionAttribute3,extensionAttribute4:extensionAttribute4,extensionAttribute5:extensionAttribute5,extensionAttribute6:extensionAttribute6,extensionAttribute7:extensionAttribute7,extensionAttribute8:extensionAttribute8,extensionAttribute9:extensionAttribute9,displayNamePrintable:displayNamePrintable,internetEncoding:internetEncoding,mailNickname:mailNickname"

    ''' <summary>
    ''' Here the left side differs from the right. Examples are Extension-Attribute-1 to
    ''' extensionAttribute1, name to displayNamePrintable, internet-Encoding to internetEncoding and
    ''' uid to mailNickname. The right-hand sides are the same eighteen attributes that
    ''' Props_ExProps lists, so both lists produce the same target attribute set from differently
    ''' named sources.
    ''' </summary>
    Public Shared ReadOnly Props_E55ExProps As String = "Extension-Attribute-1:extensionAttribute1,Extension-Attribute-10:extensionAttribute10,Extension-Attribute-11:extensionAttribute11,Extension-Attribute-12:extensionAttribute12," & _
    "extension-Attribute-13:extensionAttribute13,extension-Attribute-14:extensionAttribute14,extension-Attribute-15:extensionAttribute15,extension-Attribute-2:extensionAttribute2,extension-Attribute-3:extensionAttribute3," & _
    "extension-Attribute-4:extensionAttribute4,extension-Attribute-5:extensionAttribute5,extension-Attribute-6:extensionAttribute6,extension-Attribute-7:extensionAttribute7,extension-Attribute-8:extensionAttribute8," & _
    "extension-Attribute-9:extensionAttribute9,name:displayNamePrintable,internet-Encoding:internetEncoding,uid:mailNickname"

    ''' <summary>
    ''' Mostly identity pairs, with two renames: postalAddress maps to streetAddress and cn maps to
    ''' displayName, so for this list the target display name comes from cn.
    ''' </summary>
    Public Shared ReadOnly Props_E55DefaultDisplay As String = "sn:sn,title:title,telephoneNumber:telephoneNumber,facsimileTelephoneNumber:facsimileTelephoneNumber,givenName:givenName,department:department,company:company," & _
    "pager:pager,mobile:mobile,homePhone:homePhone,postalAddress:streetAddress,co:co,info:info,cn:displayName,initials:initials,postalCode:postalCode,l:l,st:st,physicalDeliveryOfficeName:physicalDeliveryOfficeName"

    ''' <summary>
    ''' Unlike Props_E55DefaultDisplay, every pair here keeps the hyphenated name on both sides, for
    ''' example cn:cn, uid:uid and Extension-Attribute-1:Extension-Attribute-1. It also includes
    ''' attributes that appear in no other list in this class, such as Assoc-NT-Account,
    ''' NT-Security-Descriptor and Replication-Sensitivity.
    ''' </summary>
    Public Shared ReadOnly Props_E55ContactDefaultDisplay As String = "Replication-Sensitivity:Replication-Sensitivity,Telephone-Office2:Telephone-Office2,Telephone-Home2:Telephone-Home2,Telephone-Assistant:Telephone-Assistant,Secretary:Secretary,Folder-Pathname:Folder-Pathname,Assoc-NT-Account:Assoc-NT-Account,NT-Security-Descriptor:NT-Security-Descriptor,sn:sn,title:title,telephoneNumber:telephoneNumber,facsimileTelephoneNumber:facsimileTelephoneNumber,givenName:givenName,department:department,company:company,pager:pager,mobile:mobile,homePhone:homePhone,postalAddress:postalAddress,co:co,info:info,cn:cn,initials:initials,postalCode:postalCode,l:l,st:st,Admin-Description:Admin-Description,physicalDeliveryOfficeName:physicalDeliveryOfficeName,Extension-Attribute-1:Extension-Attribute-1,Extension-Attribute-10:Extension-Attribute-10,Extension-Attribute-11:Extension-Attribute-11,Extension-Attribute-12:Extension-Attribute-12,extension-Attribute-13:extension-Attribute-13,extension-Attribute-14:extension-Attribute-14,extension-Attribute-15:extension-Attribute-15,extension-Attribute-2:extension-Attribute-2,extension-Attribute-3:extension-Attribute-3,extension-Attribute-4:extension-Attribute-4,extension-Attribute-5:extension-Attribute-5,extension-Attribute-6:extension-Attribute-6,extension-Attribute-7:extension-Attribute-7,extension-Attribute-8:extension-Attribute-8,extension-Attribute-9:extension-Attribute-9,name:name,internetEncoding:internetEncoding,uid:uid"

    ''' <summary>
    ''' A plain comma-separated list with no colon pairs, so splitting on commas alone yields
    ''' attribute names. It covers mail-routing and Exchange attributes such as proxyaddresses,
    ''' homeMDB, mail, targetAddress and LegacyExchangeDN, along with the msExchArchive family of
    ''' attributes.
    ''' </summary>
    Public Shared ReadOnly Props_ResetExchange = "msExchArchiveAddress,msExchArchiveDatabaseBL,msExchArchiveDatabaseLink,msExchArchiveGUID,msExchArchiveName,msExchArchiveQuota,msExchArchiveStatus," & _
"msExchArchiveWarnQuota,msExchDisabledArchiveDatabaseLink,msExchDisabledArchiveGUID,msExchMailboxMoveSourceArchiveMDBBL,msExchMailboxMoveSourceArchiveMDBLink,msExchMailboxMoveTargetArchiveMDBBL,msExchMailboxMoveTargetArchiveMDBLink," & _
"protocolSettings,msExchWhenMailboxCreated,msExchVersion,msExchUserCulture,msExchUserAccountControl,msExchUMEnabledFlags2,msExchTransportRecipientSettingsFlags,msExchThrottlingPolicyDN,msExchTextMessagingState," & _
"msExchShadowProxyAddresses,msExchRBACPolicyLink,msExchProvisioningFlags,msExchModerationFlags,msExchMDBRulesQuota,msExchMailboxAuditLogAgeLimit,msExchMailboxAuditEnable,msExchDumpsterWarningQuota,msExchDumpsterQuota," & _
"msExchBypassAudit,msExchArchiveWarnQuota,msExchArchiveQuota,msExchAddressBookFlags,msExchUMDtmfMap,adminDisplayName,altRecipient,authOrig,autoReplyMessage,deletedItemFlags,delivContLength,deliverAndRedirect,displayNamePrintable," & _
"dLMemDefault,dLMemRejectPerms,dLMemSubmitPerms,extensionAttribute1,extensionAttribute10,extensionAttribute11,extensionAttribute12,extensionAttribute13,extensionAttribute14,extensionAttribute15,extensionAttribute2,extensionAttribute3," & _
"extensionAttribute4,extensionAttribute5,extensionAttribute6,extensionAttribute7,extensionAttribute8,extensionAttribute9,folderPathname,garbageCollPeriod,homeMDB,homeMTA,internetEncoding,LegacyExchangeDN,mail,mailNickname," & _
"mAPIRecipient,mDBOverHardQuotaLimit,mDBOverQuotaLimit,mDBStorageQuota,mDBUseDefaults,msExchADCGlobalNames,msExchALObjectVersion,msExchControllingZone,msExchExpansionServerName,msExchFBURL,msExchHideFromAddressLists,msExchHomeServerName," & _
"msExchMailboxGuid,msExchMailboxSecurityDescriptor,msExchMasterAccountSID,msExchPoliciesIncluded,msExchRecipientDisplayType,msExchRecipientTypeDetails,msExchRecipLimit,msExchResourceGUID,msExchUserAccountControl,msExchVersion,protocolSettings" & _
",proxyaddresses,publicDelegates,securityProtocol,showInAddressBook,submissionContLength,targetAddress,textEncodedORAddress,unauthOrig,replicatedObjectVersion,replicationSignature,msExchPreviousAccountSid,msExchUnmergedAttsPt"

    ''' <summary>
    ''' All three are Object-typed. EvtLogSpace is a carriage return plus line feed, so joining two
    ''' texts with it puts them on separate lines of an event log entry. Text joined with
    ''' JoinDelimiter and later split on the same bar breaks apart any piece that itself contains a
    ''' bar.
    ''' </summary>
    Public Shared ReadOnly EvtLogSpace = vbCrLf
    Public Shared ReadOnly JoinDelimiter = "|"
    ''' <summary>
    ''' The value ends with a colon and a space, so an account name appended directly reads as label
    ''' and value, for example Running as: DOMAIN\svc.
    ''' </summary>
    Public Shared ReadOnly RunAS = "Running as: "

    ''' <summary>
    ''' 1073741824 is &amp;H40000000, a single set bit 30, and it still fits in Int32 because it is
    ''' below 2,147,483,647. The room and equipment values are the small integers 7 and 8.
    ''' </summary>
    Public Shared ReadOnly msExchRecipientDisplayType_StandardMailbox As System.Int32 = 1073741824
    Public Shared ReadOnly msExchRecipientDisplayType_RoomMailbox As System.Int32 = 7
    Public Shared ReadOnly msExchRecipientDisplayType_EquipmentMailbox As System.Int32 = 8


    ''' <summary>
    ''' 1, 16 and 32 are each a single distinct bit, so a test such as (value And 16) &lt;&gt; 0
    ''' picks out the room value without matching the standard or equipment value.
    ''' </summary>
    Public Shared ReadOnly msExchRecipientTypeDetails_StandardMailbox As Integer = 1
    Public Shared ReadOnly msExchRecipientTypeDetails_RoomMailbox As Integer = 16
    Public Shared ReadOnly msExchRecipientTypeDetails_EquipmentMailbox As Integer = 32

    ''' <summary>
    ''' The messages from here down are plain user-facing text with no placeholders unless they
    ''' contain {0}. Editing the wording changes only what users read, not which member code refers
    ''' to.
    ''' </summary>
    Public Shared ReadOnly CouldNotSetProp = "Could not set Property. Please make sure you have the required rights to set the property. You may need to set this property manually"
    Public Shared ReadOnly SourceAndTargetOrgsMatchError = "The source and target Exchange organizations are the same. This is not supported in an inter-org migration.  If you want to migrate objects intra-org please use the back button and select the intra-org option (Exchange 5.5 source only). Otherwise, provide a domain controller in the Active Directory forest that contains the target Exchange organization."
    Public Shared ReadOnly SourceAndTargetOrgsMatchErrorO365 = "The source and target Office 365 tenants are the same. This is not supported in an Office 365 to Office 365 based migration. Please double check your credentials or use a separate Global Administrator Account for each tenant and try again."
    Public Shared ReadOnly CouldNotGetExchangeOrgInfo = "Could not get Exchange Organization information. Please check the domain controller, username, domain, and password to make sure they are valid.  Also make sure the account you are using has rights to the domains configuration container and try again."
    Public Shared ReadOnly VerifyUserNameandDomainError = "You must specify domain and username in order to continue. Please provide a value and try again."
    ''' <summary>
    ''' The Ex55 variant asks for an Exchange 5.5 server name where the plain variant asks for a
    ''' domain. The same pairing holds for ValidationChecked and ValidationChecked55 below, which
    ''' name a server instead of a domain controller.
    ''' </summary>
    Public Shared ReadOnly VerifyUserNameandDomainErrorEx55 = "You must specify an Exchange 5.5 server name and username in order to continue. Please provide a value and try again."
    Public Shared ReadOnly SettingsFileDialogTitle = "Select an existing migration settings file"
    ''' <summary>
    ''' A String.Format pattern. Formatting it with a DateTime inserts that value's text where {0}
    ''' stands, so the wording stays fixed and only the time varies.
    ''' </summary>
    Public Shared ReadOnly LogWizardStarted = "Migration wizard started at {0}"
    ''' <summary>
    ''' A relative distinguished name with no domain components, so the forest's configuration
    ''' naming context has to be completed by appending its DC= parts. For example, appending
    ''' ,DC=example,DC=com gives CN=Microsoft
    ''' Exchange,CN=Services,CN=Configuration,DC=example,DC=com.
    ''' </summary>
    Public Shared ReadOnly ExchangeDistinguishedName As String = "CN=Microsoft Exchange,CN=Services,CN=Configuration"
    ''' <summary>
    ''' Also relative: it names the schema version attribute object under CN=Schema,CN=Configuration
    ''' and needs the same DC= suffix appended before it can be bound.
    ''' </summary>
    Public Shared ReadOnly ExchangeSchemaVersion As String = "CN=ms-Exch-Schema-Version-Pt,CN=Schema,CN=Configuration"
    Public Shared ReadOnly ValidationChecked As String = "The domain controller, user name, domain, or password provided is not valid or the domain controller is not responding. Please check and try again"
    Public Shared ReadOnly ValidationChecked55 As String = "The Exchange server, user name, domain, or password provided is not valid or the server is not responding. Please check and try again"
    Public Shared ReadOnly SourceInvalidExchangeVersion As String = "The provided source exchange version is different from the installed version." & _
                                           "Click on the back button and select the correct version of exchange."
    Public Shared ReadOnly TargetInvalidExchangeVersion As String = "The provided target exchange version is different from the installed version." & _
                                         "Click on the back button and select the correct version of exchange."
    ''' <summary>
    ''' Each of these takes one argument through String.Format. For example,
    ''' String.Format(RecipientSelectedForMigration, 12) gives 12 recipients selected for migration,
    ''' and MatchedRecipients with 5 gives Matched recipients 5.
    ''' </summary>
    Public Shared ReadOnly RecipientSelectedForMigration As String = "{0} recipients selected for migration"
    Public Shared ReadOnly ObjectsCountListView As String = "objects count:{0}"
    Public Shared ReadOnly RecipientsAssigned As String = "{0} recipients assigned"
    Public Shared ReadOnly MatchedRecipients As String = "Matched recipients {0}"
    Public Shared ReadOnly UnmatchedRecipients As String = "Unmatched recipients {0}"
    ''' <summary>
    ''' {0} receives the settings file path, so the message names the exact file that could not be
    ''' found.
    ''' </summary>
    Public Shared ReadOnly UnableToLocateSettingFile As String = "Unable to locate the setting file: {0}, Make sure file is exist on specified path"
    Public Shared ReadOnly CsvFileIncorrectFormat As String = "The csv file is not in correct format, please correct the file format or review the user guide for more information"
    Public Shared ReadOnly TimePassed As String = "The time you specified has already passed, please provide a date and time"
    Public Shared ReadOnly LogFileLocation As String = "Please specify a location for log file, it can't be empty"
    Public Shared ReadOnly LogFileRights As String = "Please select new location to save log file because you can't read or write to log file in this location"
    Public Shared ReadOnly ControlFileLocation As String = "Please specify a location for the Profile Update Manager control file (mbm.puf), the location can't be empty when this option is enabled"
    Public Shared ReadOnly ControlFileRights As String = "Please select new location or correct the directory permissions to save the Profile Update Manager control file (mbm.puf) as you can't read or write to this location"
    ''' <summary>
    ''' Object-typed patterns with one placeholder each. For example, formatting
    ''' ProgressBarUserCreationTotal with 250 gives Total users: 250. The Success/Failure and Purge
    ''' variants follow the same one-argument shape.
    ''' </summary>
    Public Shared ReadOnly ProgressBarUserCreationTotal = "Total users: {0}"
    Public Shared ReadOnly ProgressBarUserPurgeTotal = "Total dry run users: {0}"
    Public Shared ReadOnly ProgressBarUsersSuccessCount = "Total users that created successfully: {0}"
    Public Shared ReadOnly ProgressBarUserFailureCount = "Total users that could not be created: {0}"
    Public Shared ReadOnly ProgressBarUsersSuccessPurge = "Total users that purged successfully: {0}"
    Public Shared ReadOnly ProgressBarUserFailurePurge = "Total users that could not be purged: {0}"
    ''' <summary>
    ''' The AutoScan trio mirrors the user-creation trio above: one total and two counts, each
    ''' formatted with a single number.
    ''' </summary>
    Public Shared ReadOnly ProgressBarAutoScanTotal = "Total recipients: {0}"
    Public Shared ReadOnly ProgressBarAutoScanSuccessCount = "Total users that matched successfully: {0}"
    Public Shared ReadOnly ProgressBarAutoScanFailureCount = "Total users that could not be automatically matched: {0}"
    Public Shared ReadOnly CreateUsersPreMessage = "In order to create accounts for target objects you must first run the Auto-scan feature to make sure an account does not already exist. Would you like to run the Auto-scan process now?"
    Public Shared ReadOnly InvalidSettingFile = "Application is unable to deserialize the setting file. Please make sure that file is in supported format and not corrupted"
    Public Shared ReadOnly InvalidPmsmFile = "Application is unable to deserialize the selected file. Please make sure the file you selected is PMSM file and also in supported format and not corrupted."
    Public Shared ReadOnly NoEntryFoundInCsv = "Either file has invalid format or no data found in file"
    Public Shared ReadOnly ContactContainerError = "Please provide the container for contact creation"
    ''' <summary>
    ''' Environment.NewLine is read once when the field is initialized, so the two sentences always
    ''' appear on separate lines of the message.
    ''' </summary>
    Public Shared ReadOnly UnableToFindScriptApplication = "It seems that application to execute the script is not installed on this machine" & Environment.NewLine & "Please provide the script engine path manually"
    ''' <summary>
    ''' {0} goes inside single quotes, so the matched user's name appears quoted in the text.
    ''' </summary>
    Public Shared ReadOnly AlreadyMatchedUserError = "Selected recipient has already been matched with user '{0}'"
    ''' <summary>
    ''' Each location ends with a comma because it is the leading RDN of a longer DN. Prefixing it
    ''' to an organization DN, for example CN=ELC Mailbox Policies,CN=Org,CN=Microsoft Exchange,...,
    ''' gives the full container path. The field after each location holds the matching schema class
    ''' name.
    ''' </summary>
    Public Shared ReadOnly MailboxPoliciesLocation = "CN=ELC Mailbox Policies,"
    Public Shared ReadOnly MailboxPoliciesSchemaClass = "msExchMailboxRecipientTemplate"
    Public Shared ReadOnly UMMailboxPoliciesLocation = "CN=UM Mailbox Policies,"
    Public Shared ReadOnly UMpolicySchemaClass = "msExchUMRecipientTemplate"
    Public Shared ReadOnly ASyncMailboxPoliciesLocation = "CN=Mobile Mailbox Policies,"
    Public Shared ReadOnly ASynchPolicySchemaClass = "msExchMobileMailboxPolicy"
    Public Shared ReadOnly MigPackageInitFailedError = "A valid migration package is required"
    Public Shared ReadOnly MigPackageIndexNotFoundError = "The provided index is not valid in the recipients collection"
    Public Shared ReadOnly Const_MsExchangePoliciesExcludedGUID As String = "{26491CFC-9E50-4857-861B-0CB8DF22B5D7}"
    ''' <summary>
    ''' This is the full type name that GetType().FullName returns for
    ''' System.DirectoryServices.PropertyValueCollection, so it can be compared with a type name as
    ''' text without referencing the type directly.
    ''' </summary>
    Public Shared ReadOnly Const_SystemDirectoryServicesPropertyValueCollection As String = "System.DirectoryServices.PropertyValueCollection"

    Public Shared ReadOnly STR_TheLocalHostNetworkIsDownOrUnavailableAtThisTime As String = "The local host network is down or unavailable at this time. Please check the local host configuration"
    Public Shared ReadOnly STR_MigrationFailed As String = "Migration Failed"
    ''' <summary>
    ''' Ends with a colon and a space, so the identifier of the delegate that could not be bound
    ''' follows directly as a value.
    ''' </summary>
    Public Shared ReadOnly SobCantBind As String = "Unable to bind to the SOB-Delegate: "
    Public Shared ReadOnly STR_SourceAccountDoesNotHaveSOBDelegates As String = "Source Account does not have SOB-Delegates"
    Public Shared ReadOnly STR_CouldNotModifyTheSourceAccountsLegacyExchangeDNV As String = "Could not modify the source account's LegacyExchangeDN value."
    Public Shared ReadOnly STR_CouldNotDisableSourceWindowsAccoutPerUISettingYo As String = "Could not disable source windows account per UI setting. You will need to disable this manually"
    Public Shared ReadOnly STR_AttemptingToDisableTheSourceWindowsAccountAsPerU As String = "Attempting to disable the source windows account as per UI settings."
    Public Shared ReadOnly STR_CompletedSourceAccountDisabling As String = "Completed source account disabling."
    Public Shared ReadOnly STR_CouldNotResolveTrusteToCreateLinkedMailboxPlease As String = "Could not resolve trustee to create linked mailbox. Please make sure you have rights to the source domain/forest to resolve security descriptors."
    Public Shared ReadOnly STR_StartingMigrationOfExchangeRelatedAttributes As String = "Starting migration of Exchange related attributes"
    Public Shared ReadOnly STR_FailedToConnectToSourceWindowsAccountPleaseMakeS As String = "Failed to connect to Source Windows account. Please make sure the account still exists and that you have permissions to connect."
    Public Shared ReadOnly STR_SourceWindowsAccountFailedVerification As String = "Source Windows account failed Verification."
    ''' <summary>
    ''' The 55 suffix marks the Exchange 5.5 wording: it refers to an Exchange 5.5 object rather
    ''' than a Windows account.
    ''' </summary>
    Public Shared ReadOnly STR_SourceWindowsAccountFailedVerification55 As String = "Source Exchange 5.5 object failed Verification."
    Public Shared ReadOnly STR_TargetWindowsAccountFailedVerification As String = "Target Windows account failed Verification."
    Public Shared ReadOnly STR_FailedToConnectToTargetWindowsAccountPleaseMakeS As String = "Failed to connect to Target Windows account. Please make sure the account still exists and that you have permissions to connect."
    Public Shared ReadOnly STR_SourceMailboxStoreFailedVerification As String = "Source Mailbox Store failed Verification."
    Public Shared ReadOnly STR_CouldNotLocateTheSourceMailboxStorePleaseMakeSur As String = "Could not locate the source mailbox store. Please make sure you have the required permission and that the store still exists and try again."
    Public Shared ReadOnly STR_TargetMailboxStoreFailedVerification As String = "Target Mailbox Store failed Verification."
    Public Shared ReadOnly STR_CouldNotLocateTheTargetMailboxStorePleaseMakeSur As String = "Could not locate the target mailbox store. Please make sure you have the required permission and that the store still exists and try again."
    Public Shared ReadOnly STR_PreMailboxScriptFailedToExecute As String = "PreMailbox Script failed to Execute"
    Public Shared ReadOnly STR_StartingMigrationOfActiveDirectroyDisplayAttribu As String = "Starting migration of Active Directory display attributes"
    Public Shared ReadOnly STR_TheFollowingActiveDirectoryDisplayAttributesFail As String = "The following Active Directory display attributes failed to migrate"
    Public Shared ReadOnly STR_CompletedMigrationOfActiveDirectroyDisplayAttrib As String = "Completed migration of Active Directory display attributes"
    Public Shared ReadOnly STR_SkippingMigrationOfActiveDirectroyDisplayAttribu As String = "Skipping migration of Active Directory display attributes, per UI setting"
    Public Shared ReadOnly STR_InspectingTargetAndMakingSureAccountIsReadyForMi As String = "Inspecting Target and making sure account is ready for migration"
    Public Shared ReadOnly STR_InspectingTargetWindowsAccountForMailboxAssignme As String = "Inspecting target windows account for mailbox assignment"
    Public Shared ReadOnly STR_MailboxEnablingTargetWindowsAccount As String = "Mailbox enabling target windows account"
    Public Shared ReadOnly STR_MailboxEnablingTargetWindowsAccountComplete As String = "Mailbox enabling target windows account completed"
    Public Shared ReadOnly STR_MailboxEnablingOfTargetWindowsAccountFailed As String = "Mailbox enabling of target windows account failed"
    Public Shared ReadOnly STR_TargetMailboxExistsAndWillBeMergedWithTheSourceP As String = "Target mailbox exists and will be merged with the source, per UI setting"
    Public Shared ReadOnly STR_TheFollowingExchangeRelatedAttributesFailedToMig As String = "The following Exchange related attributes failed to migrate"
    Public Shared ReadOnly STR_CompletedMigrationOfExchangeRelatedAttributes As String = "Completed migration of Exchange related attributes"
    ''' <summary>
    ''' Ends with a colon, so the list of the source object's current addresses is expected to
    ''' follow on the same line or below it.
    ''' </summary>
    Public Shared ReadOnly STR_StartingSourceEmailAddressMigrationSourceObjects As String = "Starting source Email address migration. Source objects current email addresses are as follows:"
    ''' <summary>
    ''' Begins with a space, so a count is prepended. For example, 3 &amp;
    ''' STR_EmailAddressesFailedToMigrate reads 3 email addresses failed to migrate.
    ''' </summary>
    Public Shared ReadOnly STR_EmailAddressesFailedToMigrate As String = " email addresses failed to migrate"
    Public Shared ReadOnly STR_CompletedEmailAddressMigrationTargetObjectsCurre As String = "Completed Email address migration. Target objects current email addresses are as follows:"
    Public Shared ReadOnly STR_SourceObjectDoesNotHaveAnyEmailAddressForMigrati As String = "Source object does not have any Email address for migration"
    Public Shared ReadOnly STR_MailboxRightsAssignmentFailed As String = "Mailbox rights assignment failed"
    Public Shared ReadOnly STR_FailedToSetTargetActiveDirectorySettingPerUI As String = "Failed to set target Active Directory setting, per UI"
    Public Shared ReadOnly STR_CompletedExchangeUISettingsMigrationIfAny As String = "Completed Exchange UI Settings migration, if any"
    Public Shared ReadOnly STR_ExportOfMailboxDelegatesSkippedPerUISetting As String = "Export of mailbox delegates skipped per UI setting"
    Public Shared ReadOnly STR_ExportOfSendOnBehalfOfDelegatesSkippedPerUISetti As String = "Export of Send on Behalf of delegates skipped per UI setting"
    Public Shared ReadOnly STR_ErrorAttemptingToHideTheTargetMailbox As String = "Error attempting to hide the target mailbox."
    Public Shared ReadOnly STR_ErrorAddingX500AddressToTarget As String = "Error adding X500 address to target"
    Public Shared ReadOnly STR_PostMailboxScriptFailedToExecute As String = "PostMailbox Script failed to Execute"
    Public Shared ReadOnly STR_StartingExportOfSOBDelegates As String = "Starting export of SOB Delegates"
    Public Shared ReadOnly STR_CompletedExportOfSOBDelegates As String = "Completed export of SOB Delegates."
    Public Shared ReadOnly STR_ErrorCollectingSOBDelegates As String = "Error collecting SOB delegates"
    Public Shared ReadOnly STR_StartingExportOfMailboxDelegates As String = "Starting export of mailbox Delegates"
    Public Shared ReadOnly STR_CompletedExportOfSourceMailboxFolderDelegates As String = "Completed export of source mailbox folder Delegates."
    Public Shared ReadOnly STR_ErrorCollectingSourceMailboxDelegates As String = "Error collecting Source mailbox delegates"
    Public Shared ReadOnly STR_StartingActiveDirectoryUISettingsMigrationIfAny As String = "Starting Active Directory UI Settings migration, if any"
    Public Shared ReadOnly STR_SettingTargetLogonScriptPerUISettingAsFollows As String = "Setting Target Logon Script per UI setting as follows: "
    Public Shared ReadOnly STR_TargetLogonScriptSetPerUISetting As String = "Target Logon Script set per UI setting"
    Public Shared ReadOnly STR_ErrorSettingTargetLogonScript As String = "Error setting Target Logon Script"
    Public Shared ReadOnly STR_SettingTargetProfilePathPerUISettingAsFollows As String = "Setting Target Profile Path per UI setting as follows: "
    Public Shared ReadOnly STR_TargetProfilePathSetPerUISetting As String = "Target Profile Path set per UI setting"
    Public Shared ReadOnly STR_ErrorSettingTargetProfilePath As String = "Error setting Target Profile Path"
    Public Shared ReadOnly STR_CompletedActiveDirectoryUISettingsMigrationIfAny As String = "Completed Active Directory UI Settings migration, if any"
    Public Shared ReadOnly STR_StartingExchangeUISettingsMigrationIfAny As String = "Starting Exchange UI Settings migration, if any"
    Public Shared ReadOnly STR_CheckingStorageLimits As String = "Inspecting storage Limits"
    Public Shared ReadOnly STR_CheckingSendingMessageSizeLimits As String = "Inspecting Sending Message Size Limits"
    Public Shared ReadOnly STR_CheckingReceivingMessageSizeLimits As String = "Inspecting Receiving Message Size Limits"
    Public Shared ReadOnly STR_CheckingRecipientLimits As String = "Inspecting Recipient Limits"
    Public Shared ReadOnly STR_CheckingDowngradeX400 As String = "Inspecting Downgrade X400"
    Public Shared ReadOnly STR_CheckingOutlookWebAccessSetting As String = "Inspecting Outlook Web Access Setting"
    Public Shared ReadOnly STR_OutlookWebAccess As String = "Outlook Web Access"
    Public Shared ReadOnly STR_StartingMailboxRightsAssignment As String = "Starting mailbox rights assignment"
    ''' <summary>
    ''' Both of these fields hold the same text, which begins with a space so that it follows a
    ''' trustee name. For example, DOMAIN\jdoe followed by this text reads DOMAIN\jdoe with Full
    ''' Mailbox Rights to the target Exchange mailbox.
    ''' </summary>
    Public Shared ReadOnly STR_WithFullMailboxRightsToTheTargetExchange2007Mail As String = " with Full Mailbox Rights to the target Exchange mailbox"
    Public Shared ReadOnly STR_WithFullMailboxRightsToTheTargetExchange20002003 As String = " with Full Mailbox Rights to the target Exchange mailbox"
    Public Shared ReadOnly STR_TrusteCouldNotBeResolvedTargetRightsWereNotAssig As String = "Trustee could not be resolved, target rights were not assigned"
    ''' <summary>
    ''' The Exchange 5.5 variant adds the requirement that the source mailbox have a primary Windows
    ''' NT account assigned, which is what the trustee is resolved from in that wording.
    ''' </summary>
    Public Shared ReadOnly STR_TrusteCouldNotBeResolvedTargetRightsWereNotAssig55 As String = "Trustee could not be resolved on the Exchange 5.5 mailbox, target mailbox rights were not assigned. Make sure the source mailbox has a primary windows NT account assigned."
    Public Shared ReadOnly STR_TargetUserAlreadyHasATargetExchangeMailboxTheTar As String = "Target user already has a target Exchange mailbox.  The target users mailbox is in the same storage group and mailbox database as the user has requested and its migration state will be changed to merge, since a mailbox already exisits."
    ''' <summary>
    ''' Starts with a closing parenthesis and period, so it finishes a sentence whose earlier text
    ''' opened a parenthesis. STR_TheTargetAccountAlreadyHasAMailbox and STR_TheCurrentTargetMailbox
    ''' both end that way.
    ''' </summary>
    Public Shared ReadOnly STR_ItsCurrentStateIsNotCorrectForTheApplicationToCr As String = "). Its current state is not correct for the application to create a new mailbox . This could be caused by another admin making changes to the target object"
    Public Shared ReadOnly STR_TheSourceMailboxNoLongerExistsThisCouldBeCausedB As String = "The source mailbox no longer exists. This could be caused by another admin making changes to the source object"
    ''' <summary>
    ''' These are joined around two values: STR_FoundExistingReferenceTo &amp; name &amp;
    ''' STR_MailboxStore &amp; store reads Found existing reference to jdoe mailbox store Store1.
    ''' The spaces at the edges of STR_MailboxStore keep the words apart.
    ''' </summary>
    Public Shared ReadOnly STR_FoundExistingReferenceTo As String = "Found existing reference to "
    Public Shared ReadOnly STR_MailboxStore As String = " mailbox store "
    ''' <summary>
    ''' Ends with the words the following user and a space, so a user name follows, and then
    ''' STR_HasLocalAdministratorRightsOnTheExchangeServer, which starts with a space, completes the
    ''' sentence.
    ''' </summary>
    Public Shared ReadOnly STR_CouldNotQueryDatabaseExisitsPleaseMakeSureThatTh As String = "Could not query database exists.  Please make sure that the following user "
    Public Shared ReadOnly STR_HasLocalAdministratorRightsOnTheExchangeServer As String = " has local administrator rights on the Exchange server and/or that logical disk counters are enabled using the following command on the server to enable disk counters diskperf -y"
    ''' <summary>
    ''' Like STR_CouldNotQueryDatabaseExisitsPleaseMakeSureThatTh, this ends with the words
    ''' following user and a space, so it needs a user name and a closing fragment such as
    ''' STR_HasLocalAdministratorRightsOnTheExchangeServer after it to read as a complete sentence.
    ''' </summary>
    Public Shared ReadOnly STR_CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc As String = "Could not query database LogicalDisk for Free Space percentage information. Free space checks will be disabled. It's recommended that you make sure that the following user "

    Public Shared ReadOnly STR_CouldNotQueryDatabaseLogicalDiskForFreeSpaceInfo As String = "Could not query database LogicalDisk for Free Space information. Free space checks will be disabled. It's recommended that you make sure that the following user "
    Public Shared ReadOnly STR_NoValidMailboxStoreAvailableToCheckAtThisTime As String = "No valid mailbox store available to check at this time"
    ''' <summary>
    ''' The two LogicalDisk messages end the same way as the query failures above and take the same
    ''' user name and closing fragment; one refers to the database volume and the other to the log
    ''' files volume.
    ''' </summary>
    Public Shared ReadOnly STR_DatabaseChecksOnExchangeDatabaseLogicalDiskIsDis As String = "Ellerix Database checks on Exchange database volume using object LogicalDisk will be disabled due to lack of permissions. It's recommended that you make sure that the following user "
    Public Shared ReadOnly STR_DatabaseChecksOnExchangeDatabaseLogFilesLogicalD As String = "Ellerix Database checks on Exchange database log files volume using object LogicalDisk will be disabled due to lack of permissions. It's recommended that you make sure that the following user "
    ''' <summary>
    ''' Joined with a percentage: STR_TheCurrentAvailableFreeDiskSpaceIs &amp; 12 &amp;
    ''' STR_ForTheMailboxStore &amp; store reads The current available free disk space % is (12%)
    ''' for the mailbox store Store1. STR_TheCurrentAvailableLogDiskFreeDiskSpaceIs takes the same
    ''' closing fragment.
    ''' </summary>
    Public Shared ReadOnly STR_ForTheMailboxStore As String = "%) for the mailbox store "
    ''' <summary>
    ''' The megabyte counterpart: STR_TheCurrentAvailableFreeDiskSpaceIs1 &amp; 850 &amp;
    ''' STR_MbForTheMailboxStore &amp; store reads The current available free disk space is (850Mb)
    ''' for the mailbox store Store1.
    ''' </summary>
    Public Shared ReadOnly STR_MbForTheMailboxStore As String = "Mb) for the mailbox store "
    ''' <summary>
    ''' Begins with a space and pairs with STR_TheMailboxstore: The mailboxstore &amp; Store1 &amp;
    ''' this text reads The mailboxstore Store1 is offline or a restore is currently active at this
    ''' time.
    ''' </summary>
    Public Shared ReadOnly STR_IsOfflineOrARestoreIsCurrentlyActiveAtThisTime As String = " is offline or a restore is currently active at this time."
    Public Shared ReadOnly STR_TheMailboxstore As String = "The mailboxstore "
    Public Shared ReadOnly STR_TheCurrentAvailableFreeDiskSpaceIs As String = "The current available free disk space % is ("
    Public Shared ReadOnly STR_TheCurrentAvailableLogDiskFreeDiskSpaceIs As String = "The current available log disk free disk space % is ("
    Public Shared ReadOnly STR_TheCurrentAvailableFreeDiskSpaceIs1 As String = "The current available free disk space is ("
    ''' <summary>
    ''' A header label followed by three labels that each end in a colon and a space, so each value
    ''' follows its label directly, as in Source User: jdoe.
    ''' </summary>
    Public Shared ReadOnly STR_EventAppliesTo As String = "Event applies to:"
    Public Shared ReadOnly STR_SourceUser As String = "Source User: "
    Public Shared ReadOnly STR_TargetUser As String = "Target User: "
    Public Shared ReadOnly STR_TaskID As String = "TaskID: "
    ''' <summary>
    ''' A three-part sentence: this text, then the existing mailbox, then
    ''' STR_ThatDoesNotMatchTheTargetMailboxSpecfiyedByTheWi, then the expected mailbox, then
    ''' STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh. Every opening parenthesis in the
    ''' pieces is closed by the piece that follows its value.
    ''' </summary>
    Public Shared ReadOnly STR_TheTargetAccountAlreadyHasAMailbox As String = "The target account already has a mailbox ("
    Public Shared ReadOnly STR_TheCurrentTargetMailbox As String = "The current target mailbox ("
    Public Shared ReadOnly STR_StartingVerifyOf As String = "Starting Verify of "
    Public Shared ReadOnly STR_WindowsAccount As String = " windows account"
    Public Shared ReadOnly STR_ThatDoesNotMatchTheTargetMailboxSpecfiyedByTheWi As String = ") that does not match the target mailbox specified by the wizard to be merged with ("
    Public Shared ReadOnly STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh As String = "). This could be caused by another admin making changes to the target object"
    ''' <summary>
    ''' Opens a parenthesis for the current location;
    ''' STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh1 closes it and finishes the sentence
    ''' about the source object.
    ''' </summary>
    Public Shared ReadOnly STR_TheSourceMailboxHasChangedItCurrentlyLocatedOn As String = "The source mailbox has changed. It currently located on ("
    Public Shared ReadOnly STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh1 As String = "). This could be caused by another admin making changes to the source object"
    Public Shared ReadOnly STR_LDAP As String = "LDAP://"
    Public Shared ReadOnly STR_LDAPPathSeperator As String = "/"
    ''' <summary>
    ''' Ends with a space so that the name being searched for follows directly.
    ''' </summary>
    Public Shared ReadOnly STR_Locating As String = "Locating "
    Public Shared ReadOnly STR_CompletedAddingOfX500Address As String = "Completed adding of X500 address"
    Public Shared ReadOnly STR_TheSourceLegacyExchangeDNCouldNotBeSetAsAnX500Ad As String = "The source LegacyExchangeDN could not be set as an X500 address on the target. Mail flow could be effected, please add manually."
    Public Shared ReadOnly STR_AsAnX500AddressOnTheTarget As String = ") as an X500 address on the target"
    Public Shared ReadOnly STR_LegacyExchangeDNNotFoundOnSourceMailbox As String = "LegacyExchangeDN not found on source mailbox"

    ''' <summary>
    ''' Prefixed to a legacyExchangeDN to form one proxy address entry, for example
    ''' X500:/o=Org/ou=Site/cn=Recipients/cn=jdoe. The prefix text includes its colon, so nothing
    ''' else goes between the prefix and the DN.
    ''' </summary>
    Public Shared ReadOnly Str_Ucase_X500 As String = "X500:"

    ''' <summary>
    ''' Each of these two opens a parenthesis for the DN being added; STR_AsAnX500AddressOnTheTarget
    ''' closes it. For example, Adding X500 address (/o=Org/cn=jdoe) as an X500 address on the
    ''' target.
    ''' </summary>
    Public Shared ReadOnly STR_AddingSourceLegacyExchangeDN As String = "Adding source LegacyExchangeDN ("
    Public Shared ReadOnly STR_AddingX500Address As String = "Adding X500 address ("
    Public Shared ReadOnly STR_CouldNotDisableEmailAddressGenerationForSourceOb As String = "Could not disable email address generation for source object. You WILL need to set this manually and remove any duplicate email addresses that may have been created."
    Public Shared ReadOnly STR_ErrorSettingSourceObjectToPostmigrationState As String = "Error setting source object to post-migration state"
    Public Shared ReadOnly STR_SuccessfullySetSourceObjectSetToPostmigrationSta As String = "Successfully set source object set to post-migration state"
    Public Shared ReadOnly STR_SettingSourceObjectToPostmigrationState As String = "Setting source object to post-migration state"
    ''' <summary>
    ''' The coexistence-object messages run as a start, completed, or failed group. The 55 variant
    ''' of the start message refers to a custom recipient instead.
    ''' </summary>
    Public Shared ReadOnly STR_CouldNotBuildTheSourceContactObject As String = "Could not build the source coexistence object"
    Public Shared ReadOnly STR_CompletedBuildOfContactInSourceDirectory As String = "Completed build of coexistence object in Source Directory"
    Public Shared ReadOnly STR_StartingBuildOfContactInSourceDirectory As String = "Starting build of coexistence object in Source Directory"
    Public Shared ReadOnly STR_StartingBuildOfContactInSourceDirectory55 As String = "Starting build of Custom recipient in Source Directory"
    Public Shared ReadOnly STR_CouldNotRemoveDuplicateContactFromDirectoryYouSh As String = "Could not remove duplicate coexistence object from directory. You should remove this object manually to prevent addressing errors as soon as possible"
    Public Shared ReadOnly STR_RemovedDuplicateObjectFromDirectory As String = "Removed duplicate coexistence object from directory"
    ''' <summary>
    ''' Ends with a space, hyphen and space, so the path of the object being removed follows on the
    ''' same line.
    ''' </summary>
    Public Shared ReadOnly STR_FoundExistingObjectInDirectoryAttemptingToRemov As String = "Found existing coexistence object in directory, attempting to remove - "
    ''' <summary>
    ''' Ends with a space so that the legacyExchangeDN searched for follows directly.
    ''' </summary>
    Public Shared ReadOnly STR_SearchingForestForExistingcoexistenceWithLegacyExcha As String = "Searching forest for existing coexistence object with legacy Exchange Dn "
    Public Shared ReadOnly STR_CouldNotModifyEmailAddressesForSourceObjectYouWI As String = "Could not modify email addresses for the source object. You WILL need to set these manually"
    Public Shared ReadOnly STR_CouldNotModifyAliasForSourceObjectYouMayNeedToSe As String = "Could not modify Alias for the source object. You may need to set this manually"
    Public Shared ReadOnly STR_CouldNotDisableMAPIAccessForSourceSourceObjectYo As String = "Could not disable MAPI access for source object. You may need to set this manually"
    Public Shared ReadOnly STR_CouldDisableOWAAccessForSourceObjectYouMayNeedTo As String = "Could disable OWA access for source object. You may need to set this manually"
    Public Shared ReadOnly STR_CouldNotSetHideFromAddressBookToTRUEForSourceObj As String = "Could not set hide from address book to TRUE for source object. You will need to set this manually"
    Public Shared ReadOnly STR_CouldNotAlternateRecipientForSourceObjectToItsTa As String = "Could not set alternate recipient from source object on the target contact. You will need to set this manually"
    Public Shared ReadOnly STR_CouldNotClearTheShowInAddressBookPropertyForTheS As String = "Could not clear the showInAddressBook property for the source object. You will need to clear this manually"
    ''' <summary>
    ''' The job outcome texts: completed, failed, and failed with roll back.
    ''' STR_StartingRollBackActions, STR_CompletedRollBackActions and STR_RollBackActionsFailed
    ''' describe the roll back steps themselves.
    ''' </summary>
    Public Shared ReadOnly STR_MigrationJobCompleted As String = "Migration Job Completed"
    Public Shared ReadOnly STR_MigrationJobFailedWithRollBack As String = "Migration Job Failed with Roll back"
    Public Shared ReadOnly STR_StartingRollBackActions As String = "Starting roll back actions"
    Public Shared ReadOnly STR_MigrationJobFailed As String = "Migration Job Failed"
    Public Shared ReadOnly STR_MigrationJobHasStarted As String = "Migration Job has Started"
    Public Shared ReadOnly STR_RollBackActionsFailed As String = "Roll back actions failed"
    Public Shared ReadOnly STR_CompletedRollBackActions As String = "Completed roll back actions"
    Public Shared ReadOnly STR_SelectionMustBeValidInTheCollection As String = "Selection must be valid in the collection"
    Public Shared ReadOnly STR_CouldNotBindToTargetContainerToCreateContactObje As String = "Could not bind to target container to create coexistence object. Make sure it exists and you have rights"
    ''' <summary>
    ''' The 55 variant names a custom recipient object where the plain text names a coexistence
    ''' object.
    ''' </summary>
    Public Shared ReadOnly STR_CouldNotBindToTargetContainerToCreateContactObje55 As String = "Could not bind to target container to create custom recipient object. Make sure it exists and you have rights"
    Public Shared ReadOnly STR_CouldNotAddNewContactObjectToTargetContainerPlas As String = "Could not add new coexistence object to target container. Please make sure you have the proper rights"
    Public Shared ReadOnly STR_AttemptingToAddNewContactToAllDistributionGroups As String = "Attempting to add new coexistence object to all distribution groups the source user was a member of"
    ''' <summary>
    ''' Ends with a colon and a space, so the names of the groups follow directly.
    ''' </summary>
    Public Shared ReadOnly STR_CompletedAddingContactToTheFollowingDistribution As String = "Completed adding coexistence object to the following distribution groups: "
    Public Shared ReadOnly STR_CompletedAddingContactToDistributionGroups As String = "Completed adding coexistence object to distribution groups"
    ''' <summary>
    ''' Ends with a space so the address follows. The next two fields are joined as
    ''' STR_AddedTargetAddressOfTheSourceContact &amp; addr &amp;
    ''' STR_ToTheTargetWindowsAccountAsASecondaryEmailAddres, which reads as one sentence.
    ''' </summary>
    Public Shared ReadOnly STR_FailedToAddTheTargetAddress As String = "Failed to add the target address "
    Public Shared ReadOnly STR_AddedTargetAddressOfTheSourceContact As String = "Added target address of the source contact "
    Public Shared ReadOnly STR_ToTheTargetWindowsAccountAsASecondaryEmailAddres As String = " to the target windows account as a secondary email address"
    ''' <summary>
    ''' The group name goes between these two fields, and the error text goes last, after Error
    ''' info: and a space.
    ''' </summary>
    Public Shared ReadOnly STR_TheContactCouldNotBeAddedTotTheFollowGroup As String = "The contact could not be added tot the follow group ("
    Public Shared ReadOnly STR_PleaseMakeSureYouHaveTheRequiredPermissionsError As String = ").  Please make sure you have the required permissions. Error info: "
    Public Shared ReadOnly STR_NewContactCreatedWithTheTargetaddressOf As String = "New contact created with the target-address of "
    Public Shared ReadOnly STR_InTheFollowingLocation As String = " in the following location - "
    Public Shared ReadOnly STR_AMajorExceptionOccurredDuringTheMigrationPleaseC As String = "A major exception occurred during the migration. Please check the application event log to determine the status of the source and target objects."
    Public Shared ReadOnly STR_CouldNotRollBackTheFollowingSourceProperty As String = "Could not roll back the following source property "
    Public Shared ReadOnly STR_CouldNotRollBackTheFollowingTargetProperty As String = "Could not roll back the following target property "
    ''' <summary>
    ''' Names the condition for a retry: display attributes must hold their original values before
    ''' the object can be migrated again.
    ''' </summary>
    Public Shared ReadOnly STR_TheObjectHasAlreadyBeenMigrated As String = "The object has already been migrated. If you are attempting to migrate this object again please make sure that all display attributes have been restored to their original values and try again."

    'Registry values
    Public Shared ReadOnly RegSetting_MinExDataBaseDiskFreeSpaceMegaBytes As String = "MinExDataBaseDiskFreeSpaceMegaBytes"
    ''' <summary>
    ''' These strings are used as value names, so the text must match exactly what was written.
    ''' Windows compares registry value names without regard to letter case, so only changes beyond
    ''' case make a stored value unreachable.
    ''' </summary>
    Public Shared ReadOnly RegSetting_PopulateRegistry As String = "PopulateRegistry"
    Public Shared ReadOnly RegSetting_MinExDataBaseDiskFreeSpacePercentage As String = "MinExDataBaseDiskFreeSpacePercentage"
    Public Shared ReadOnly RegSetting_ExRestProps As String = "ExRestProps"
    Public Shared ReadOnly RegSetting_UseExRestPropsFromRegistry As String = "UseExRestPropsFromRegistry"
    ''' <summary>
    ''' Retrieve ex props from wizard. This will get the original logic for ex props we'll also retrieve the list of restore props in case we want to overide what is pushed to the registry
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly RegSetting_DefaultExProps As String = "DefaultExProps"
    ''' <summary>
    ''' The 55 variant names a separate value for the Exchange 5.5 property list, next to the
    ''' DefaultExProps value described above.
    ''' </summary>
    Public Shared ReadOnly RegSetting_DefaultEx55Props As String = "DefaultEx55Props"

    ''' <summary>
    ''' The UseExPropsFromRegistry, UseDisplayPropsFromRegistry and UseExRestPropsFromRegistry value
    ''' names are distinct from the list value names they sit beside.
    ''' </summary>
    Public Shared ReadOnly RegSetting_UseExPropsFromRegistry As String = "UseExPropsFromRegistry"

    Public Shared ReadOnly RegSetting_DefaultDisplayProps As String = "DefaultDisplayProps"

    Public Shared ReadOnly RegSetting_Default55DisplayProps As String = "Default55DisplayProps"
    Public Shared ReadOnly RegSetting_UseDisplayPropsFromRegistry As String = "UseDisplayPropsFromRegistry"
    ''' <summary>
    ''' The field is named ResetPerCounter, but the value name actually looked up is the string
    ''' RecreatePerfCounters; renaming the field does not change what is read.
    ''' </summary>
    Public Shared ReadOnly RegSetting_ResetPerCounter As String = "RecreatePerfCounters"
    ''' <summary>
    ''' LDAP attribute names match without regard to letter case, so LegacyExchangeDN here refers to
    ''' the same attribute as legacyExchangeDN in the lists above.
    ''' </summary>
    Public Shared ReadOnly Prop_ProxyAddresses As String = "proxyAddresses"
    Public Shared ReadOnly Prop_HomeMDB As String = "homeMDB"
    Public Shared ReadOnly Prop_SubmissionContLength As String = "submissionContLength"
    ''' <summary>
    ''' The hyphenated 55 spelling of submissionContLength, in the same style as the hyphenated
    ''' names in Props_E55ExProps.
    ''' </summary>
    Public Shared ReadOnly Prop_SubmissionContLength55 As String = "submission-Cont-Length"
    Public Shared ReadOnly Prop_LegacyExchangeDN As String = "LegacyExchangeDN"
    Public Shared ReadOnly Prop_NetworkAddress As String = "networkAddress"
    ''' <summary>
    ''' SobdBlCacheProp returns this field, so changing the attribute name here changes that
    ''' property's answer as well.
    ''' </summary>
    Public Shared ReadOnly Prop_OtherMailbox As String = "otherMailbox"

    ''' <summary>
    ''' Each counter name is followed by its _Desc help text. Within a performance counter category
    ''' a counter is found by its exact name, so renaming one means the category must be recreated
    ''' before the new name exists.
    ''' </summary>
    Public Shared ReadOnly PerfCounter_TotalUsers As String = "Total users completed"
    Public Shared ReadOnly PerfCounterTotalUsers_Desc As String = "Shows the total number of users that have been migrated"
    Public Shared ReadOnly PerfCounter_TotalFailed As String = "Total failed users"
    Public Shared ReadOnly PerfCounterTotalFailed_Desc As String = "Shows the total number of users that have failed to migrate"
    Public Shared ReadOnly PerfCounter_TotalMessages As String = "Total Messages Migrated"
    Public Shared ReadOnly PerfCounterTotalMessages_Desc As String = "Shows the total number of messages migrated"
    Public Shared ReadOnly PerfCounter_MessagesMigrated As String = "Messages Migrated"
    Public Shared ReadOnly PerfCounterMessagesMigrated_Desc As String = "Shows the total number of messages migrated per user"
    Public Shared ReadOnly PerfCounter_MessagesSkipped As String = "Messages Skipped"
    Public Shared ReadOnly PerfCounterMessagesSkipped_Desc As String = "Shows the total number of messages Skipped per user"
    Public Shared ReadOnly PerfCounter_TotalItems As String = "Total Mailbox Messages"
    Public Shared ReadOnly PerfCounterTotalItems_Desc As String = "Shows the total number of messages per user for the mailbox"
    Public Shared ReadOnly PerfCounter_TotalSizeBytes As String = "Total Mailbox bytes"
    Public Shared ReadOnly PerfCounterTotalSizebytes_Desc As String = "Shows the total mailbox size, in bytes, per user for the mailbox"
    Public Shared ReadOnly PerfCounter_TotalSizeBytesMigrated As String = "Mailbox bytes migrated"
    Public Shared ReadOnly PerfCounterTotalSizebytesMigrated_Desc As String = "Shows the total in bytes migrated, per user for the mailbox"
    ''' <summary>
    ''' Percent complete and the MB counters are per-mailbox values, unlike the Total counters
    ''' above, which cover every migration together.
    ''' </summary>
    Public Shared ReadOnly PerfCounter_PercentComplete As String = "Mailbox percent completed"
    Public Shared ReadOnly PerfCounterPercentComplete_Desc As String = "Shows the total percent completed for each migrating mailbox"
    Public Shared ReadOnly PerfCounter_TotalSizeMB As String = "Total mailbox MB"
    Public Shared ReadOnly PerfCounterTotalSizeMB_Desc As String = "Shows the total mailbox size, in megabytes, per user for the mailbox"
    Public Shared ReadOnly PerfCounter_TotalSizeMBMigrated As String = "Mailbox MB migrated"
    Public Shared ReadOnly PerfCounterTotalSizeMBMigrated_Desc As String = "Shows the total in megabytes migrated, per user for the mailbox"
    Public Shared ReadOnly PerfCounter_TotalSkipMessages As String = "Total Messages Skipped"
    Public Shared ReadOnly PerfCounterTotalSkipMessages_Desc As String = "Shows the total number of messages skipped both corrupted and/or by filters"
    Public Shared ReadOnly PerfCounter_TotalPending As String = "Total users pending migration"
    Public Shared ReadOnly PerfCounterTotalPending_Desc As String = "Shows the total number user pending migration"
    Public Shared ReadOnly PerfCounter_TotalProvisioned As String = "Total users provisioned for migration"
    Public Shared ReadOnly PerfCounterTotalProvisioned_Desc As String = "Shows the total number user provisioned for migration"
    Public Shared ReadOnly PerfCounter_TotalLicenses As String = "Total installed licenses"
    Public Shared ReadOnly PerfCounterTotalLicenses_Desc As String = "Shows the total number of mailbox migration licenses available (Note: Only updated while a product is active)"
    ''' <summary>
    ''' Counts running migrations; PerThreadRequirementBytes gives the memory allowance per thread,
    ''' at 100 binary megabytes each.
    ''' </summary>
    Public Shared ReadOnly PerfCounter_TotalThreads As String = "Total Active migrations"
    Public Shared ReadOnly PerfCounterTotalThreads_Desc As String = "Shows the Total number of active migrations"
    Public Shared ReadOnly PerfCounter_TotalSize As String = "Total size (All messages)"
    Public Shared ReadOnly PerfCounterTotalSize_Desc As String = "Shows the Total size in bytes of all messages migrated"
    'v5 new counters start 
    Public Shared ReadOnly PerfCounter_TotalScripts As String = "Total number of scripts executed"
    Public Shared ReadOnly PerfCounterTotalScripts_Desc As String = "Shows the Total number of times a migration script was executed"
    ''' <summary>
    ''' The estimated-rate counters all describe the foreground console, and their descriptions say
    ''' so. The GB per hour counter is an aggregate rate, while the bits per second variants are per
    ''' user.
    ''' </summary>
    Public Shared ReadOnly PerfCounterGBperHr As String = "Estimated GB per Hr."
    Public Shared ReadOnly PerfCounterGBperHr_Desc As String = "Shows the estimated Gigabytes per hour being moved in the foreground console"
    Public Shared ReadOnly PerfCounterMbitsrSec As String = "Estimated Mbit's/Sec"
    Public Shared ReadOnly PerfCounterMbits_Desc As String = "Shows the estimated MBit's/Sec per user being moved in the foreground console"
    Public Shared ReadOnly PerfCounterBitsPerSec As String = "Estimated bit's/Sec"
    Public Shared ReadOnly PerfCounterBitsPerSec_Desc As String = "Shows the estimated Bit's/Sec per user being moved in the foreground console"
    Public Shared ReadOnly PerfCounterKBitsPerSec As String = "Estimated Kbit's/Sec"
    Public Shared ReadOnly PerfCounterKBitsPerSec_Desc As String = "Shows the estimated KBit's/Sec per user being moved in the foreground console"
    Public Shared ReadOnly PerfCounterMessagesPerSec As String = "Avg. Messages sec/migrated"
    Public Shared ReadOnly PerfCounterMessagesPerSec_Desc As String = "Shows the average messages per sec being migrated in the foreground console"
    'v5 new counters end

    Public Shared ReadOnly PerfCategory1 As String = "Ellerix Migration Suite - Console"
    Public Shared ReadOnly PerfCategory3 As String = "Ellerix Migration Suite - Active"
    Public Shared ReadOnly PerfCategory2 As String = "DalleVia NetMigrate - General"
    Public Shared ReadOnly PerfCategory4 As String = "DalleVia NetMigrate - Performance"
    Public Shared ReadOnly PeftCategory_Desc As String = "Provides counters for the Ellerix Migration Suite for Exchange"

    ''' <summary>
    ''' We are going to go at 1 gb (for now) 1GB =1024000000
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly TH_ExchSvrFreeSpacePercentage As Int32 = 15
    ''' <summary>
    ''' Counted in megabytes, as the name says, so 1000 here means 1000 MB, not bytes. Comparing it
    ''' with a byte count needs a conversion first: with binary megabytes that is 1000 × 1,048,576 =
    ''' 1,048,576,000 bytes. The percentage threshold above it is 15.
    ''' </summary>
    Public Shared ReadOnly TH_ExchSvrFreeSpaceMegaBytes As Int32 = 1000 '(1024000000) 1GB


    'script Dialog filter to give user freedom to select
    Public Shared ReadOnly STR_ScriptDialogFilter As String = "Active Server Page(*.asp)|*.asp|Batch Processing(*.bat)|*.bat|DOS CP/M Command file, Command file for Windows NT(*.cmd)|*.cmd|Command (*.com)|*.com|csh Script(*.csh)|*.csh|Executable file(*.exe)|*.exe|Microsoft Management Consol Snap-in Control File|*.msc|Windows Explorer Command(*.scf)|*.scf|Internet Location(*.url)|*.url|VBScript File or Any Visual Basic Source(*.vb)|*.vb|VBScript Encoded Script File(*.vbe)|*.vbe|VBScript Script File,Visual Basic For Applications Script(*.vbs)|*.vbs|Windows Script File(*.ws)|*.ws|Windows Script Component(*.wsc)|*.wsc|Windows Script File(*.wsf)|*.wsf|Windows Script Host Setting File(*.wsh)|*.wsh"
    ''' <summary>
    ''' Prompt text and its title are kept in separate fields; STR_ConfirmClose is the caption.
    ''' </summary>
    Public Shared ReadOnly STR_AreYouSureYouWantToCloseTheApplicationAnyUnsaved As String = "Are you sure you want to close the application?  Any unsaved data will be lost!"
    Public Shared ReadOnly STR_ConfirmClose As String = "Confirm close"
    ''' <summary>
    ''' The question to confirm a move from Reprovision back to Merge, matching the MailboxState
    ''' members of those names. STR_ChangeState is the caption, and txtRepromailbox and strmerge are
    ''' the two state labels.
    ''' </summary>
    Public Shared ReadOnly STR_AreYouSureThatYouWantToChangeTheStateBackToMerge As String = "Are you sure that you want to change the state back to 'Merge' from Re-provision state."
    Public Shared ReadOnly STR_ChangeState As String = "Change State"
    Public Shared ReadOnly txtRepromailbox As String = "Reprovision Mailbox"
    Public Shared ReadOnly strmerge As String = "Merge Mailbox"
    Public Shared ReadOnly STR_MatchedUsersGroupingError As String = "Matched Users Grouping Error"
    Public Shared ReadOnly STR_UnmatchedUsersGroupingError As String = "Unmatched Users Grouping Error"
    ''' <summary>
    ''' Each filter is a description and a pattern separated by a bar, the format FileDialog.Filter
    ''' expects. Suffix 1 is the default brand and 2 the OEM brand, chosen by the package filter
    ''' selector property below.
    ''' </summary>
    Public Shared ReadOnly STR_EllerixMigrationsPackageFilesMMPMMP1 As String = "Ellerix Migrations Package Files(*.MMP)|*.MMP"
    Public Shared ReadOnly STR_EllerixMigrationsPackageFilesMMPMMP2 As String = "DalleVia Migrations Package Files(*.MMP)|*.MMP"
    Public Shared ReadOnly STR_UnmatchedRecipientRemovedFromMigration As String = "Unmatched Recipient Removed From Migration"
    ''' <summary>
    ''' Same description and pattern format, chosen by the manifest selector property below. The
    ''' pattern *.PMSM matches the file type InvalidPmsmFile complains about.
    ''' </summary>
    Public Shared ReadOnly STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM1 As String = "Ellerix Migration Selections Manifest Files(*.PMSM)|*.PMSM"
    Public Shared ReadOnly STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM2 As String = "DalleVia Migration Selections Manifest Files(*.PMSM)|*.PMSM"
    Public Shared ReadOnly STR_PleaseMakeSureThatTheADCFilterStringsHaveBeenImp As String = "Please make sure that the ADC filter strings have been implemented on all connection agreements that exist between this 5.5 organzation and the target. For more information on implementing ADC filter strings, please see the product documentation."
    ''' <summary>
    ''' STR_MailboxMigrationManager50 returns this field for the default brand and
    ''' STR_MailboxMigrationManager502 for the OEM brand.
    ''' </summary>
    Public Shared ReadOnly STR_MailboxMigrationManager501 As String = "Mailbox Migration Manager 6.6"
    Public Shared ReadOnly STR_MailboxMigrationManager502 As String = "DalleVia Mailbox Migrator"
    ''' <summary>
    ''' These two names have no default-brand counterpart and no selector property in this class.
    ''' </summary>
    Public Shared ReadOnly Product_Name_LicenseManager As String = "DalleVia NetMigrate - License Manager"
    Public Shared ReadOnly Product_Name_ProfileUpdateManager As String = "DalleVia Profile Monitor"


    ''' <summary>
    ''' StrLicXferFileType1 and 2 hold the same text as StrLicTransferRequestsFileType1 and 2, and
    ''' two different properties return them. A wording change has to be made in both pairs to keep
    ''' the two dialogs identical.
    ''' </summary>
    Public Shared ReadOnly StrLicXferFileType1 As String = "Ellerix License Transfer Requests (*.psltr)|*.psltr"
    Public Shared ReadOnly StrLicXferFileType2 As String = "NetMigrate License Transfer Requests (*.psltr)|*.psltr"

    ''' <summary>
    ''' The license filters follow the same pattern, with 1 as the default brand and 2 as the OEM
    ''' brand, and LicenseFileTypeFilter picks between them.
    ''' </summary>
    Public Shared ReadOnly StrLicFileType1 As String = "Ellerix License Files (*.lic)|*.lic"
    Public Shared ReadOnly StrLicFileType2 As String = "NetMigrate License Files (*.lic)|*.lic"

    ''' <summary>
    ''' Export file filters, selected by LicensexportFileTypeFilter with the same 1 and 2 branding.
    ''' </summary>
    Public Shared ReadOnly StrLicExportFileType1 As String = "Ellerix License Export Files (*.pslex)|*.pslex"
    Public Shared ReadOnly StrLicExportFileType2 As String = "NetMigrate License Export Files (*.pslex)|*.pslex"

    Public Shared ReadOnly StrLicTransferRequestsFileType1 As String = "Ellerix License Transfer Requests (*.psltr)|*.psltr"
    Public Shared ReadOnly StrLicTransferRequestsFileType2 As String = "NetMigrate License Transfer Requests (*.psltr)|*.psltr"


    Public Shared ReadOnly MatchUsersDataSetName As String = "MMM_Match_Users_DataSet"

    ''' <summary>
    ''' The short user name repeats the first hex digits of the GUID in the display name, so the two
    ''' remain recognisably linked while the user name stays short.
    ''' </summary>
    Public Shared ReadOnly Office365LinkAttributeUserDisplay As String = "EllerixSystemObject{f4790925-dd57-4a6c-8df0-ec5c7e72c4a0}"
    Public Shared ReadOnly Office365LinkAttributeUserName As String = "psaf4790925"
    ''' <summary>
    ''' Warning for accounts that were created with flow control
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Office365ServiceAccountWarning As String = "(THIS IS A SYSTEM OBJECT - DO NOT DELETE)"
    ''' <summary>
    ''' Both names contain {0}, so String.Format with a number gives each service account its own
    ''' names. For example, formatting with 3 replaces {0} with 3 in both the display name and the
    ''' user name.
    ''' </summary>
    Public Shared ReadOnly Office365MailboxServiceAccountDisplayName As String = "EllerixServiceObject{0}"
    Public Shared ReadOnly Office365MailboxServiceUserName As String = "EllerixSA{0}"
    ''' <summary>
    ''' These group and mailbox names follow the same scheme as the link attribute names: a GUID in
    ''' the display name and its first hex digits in the short user name.
    ''' </summary>
    Public Shared ReadOnly Office365ServiceAccountGroupDisplayName As String = "EllerixSecurityObject{18C8F47E-917D-454D-A67F-5B5696AE0CF4}"
    Public Shared ReadOnly Office365ServiceAccountGroupUserName As String = "pso18C8F47E"

    Public Shared ReadOnly Office365JumpMailboxDisplayName As String = "EllerixServiceMailbox{C8F3F127-B0A6-4319-92FB-AA804A545303}"
    Public Shared ReadOnly Office365JumpMailboxUserName As String = "pssmC8F3F127"

    ''' <summary>
    ''' Explains the rule behind the {0} service-account names: one service account for each
    ''' concurrently migrating mailbox.
    ''' </summary>
    Public Shared ReadOnly Office365ConcurrentMessage As String = "Each concurrent migrating mailbox needs a discrete service account in order to avoid Office 365 throttling limitations. Please specify the number of service accounts you would like to use on this host. Please note: Each service account will be created as a Mail User in Exchange online, which does not consume any Office 365 licenses. You may increase or decrease the number of service accounts by selecting the appropriate number a clicking apply."
    ''' <summary>
    ''' States 4 as the default number of concurrent mailboxes, but that number exists only as text
    ''' here; no field in this class holds it.
    ''' </summary>
    Public Shared ReadOnly ConcurrentMessage As String = "By default, the system is set to 4 concurrent mailboxes.  However, you may want to control the allowed total number of mailboxes that can be running concurrently when the environment allows for more. Please refer to the Performance Tuning section of the Dry Run guide for more on establishing concurrency values."

    ''' <summary>
    ''' Read once from the application settings through HelperClass.ObtainAppSetting during shared
    ''' initialization. These are plain Shared fields, not ReadOnly, so other code can replace a
    ''' value at run time. A later change to the settings source is not seen unless a field is
    ''' reassigned.
    ''' </summary>
    Public Shared LDAP365SA_Domain As String = HelperClass.ObtainAppSetting("LDAP365SADomain", HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")
    Public Shared LDAP365SA_User As String = HelperClass.ObtainAppSetting("LDAP365SAUser", HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")
    ''' <summary>
    ''' Holds the Base64 text that the LDAP365SA_Password getter decrypts, and setting the property
    ''' replaces it with freshly encrypted Base64. The field is Public, so reading it directly gives
    ''' the encrypted form, not the password.
    ''' </summary>
    Public Shared _LDAP365SA_Password As String = HelperClass.ObtainAppSetting("LDAP365SAPassword", HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")

    ''' <summary>
    ''' Each read builds a new Rijndael Symmetric provider, loads the stored Base64 into an
    ''' Encryption.Data, decrypts it, and returns the plain text. Decrypt receives the same second
    ''' argument, built from __, that the setter passes to Encrypt. The setter updates only the
    ''' shared field in memory, and nothing here writes the new cipher text back to the settings.
    ''' Round trip: setting abc stores its Base64 cipher text, and the next read returns abc as long
    ''' as __ is unchanged.
    ''' </summary>
    Public Shared Property LDAP365SA_Password() As String
        Get
            Dim symmetricProvider As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
            Dim encryptedData As New Encryption.Data()
            encryptedData.Base64 = _LDAP365SA_Password
            Dim decryptedData As Encryption.Data = symmetricProvider.Decrypt(encryptedData, New Encryption.Data(__))
            Return decryptedData.ToString()
        End Get
        Set(ByVal value As String)
            Dim symmetricProvider As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
            Dim encryptedData As Encryption.Data = symmetricProvider.Encrypt(New Encryption.Data(value), New Encryption.Data(__))
            _LDAP365SA_Password = encryptedData.ToBase64()
        End Set
    End Property

    ''' <summary>
    ''' Returns the transfer-request filter, 2 for the OEM brand and 1 otherwise.
    ''' LicensexferFileTypeFilter returns fields with identical text.
    ''' </summary>
    Public Shared ReadOnly Property LicnesTRFileTypeFilter(ByVal isoem As Boolean) As String
        Get
            If isoem Then
                Return StrLicTransferRequestsFileType2
            Else
                Return StrLicTransferRequestsFileType1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the export filter: StrLicExportFileType2 for the OEM brand and StrLicExportFileType1
    ''' otherwise.
    ''' </summary>
    Public Shared ReadOnly Property LicensexportFileTypeFilter(ByVal isoem As Boolean) As String
        Get
            If isoem Then
                Return StrLicExportFileType2
            Else
                Return StrLicExportFileType1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns StrLicXferFileType2 for the OEM brand and StrLicXferFileType1 otherwise; see
    ''' LicnesTRFileTypeFilter for the twin pair.
    ''' </summary>
    Public Shared ReadOnly Property LicensexferFileTypeFilter(ByVal isoem As Boolean) As String
        Get
            If isoem Then
                Return StrLicXferFileType2
            Else
                Return StrLicXferFileType1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the license file filter: StrLicFileType2 for the OEM brand and StrLicFileType1
    ''' otherwise.
    ''' </summary>
    Public Shared ReadOnly Property LicenseFileTypeFilter(ByVal isoem As Boolean) As String
        Get
            If isoem Then
                Return StrLicFileType2
            Else
                Return StrLicFileType1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns LicMailto2 for the OEM brand and LicMailto1 otherwise. Both end in an encoded line
    ''' break, ready for the request code to be appended.
    ''' </summary>
    Public Shared ReadOnly Property LicenceMailto(ByVal isOem As Boolean) As String
        Get
            If isOem Then
                Return LicMailto2
            Else
                Return LicMailto1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Check to see if we are OEM. This is done since the setup project (in MMP) will not compile if there is any changes to the MMP 51 project.
    ''' There is a way to stream line this, but creating time is limited
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property GetOEMStatus() As Boolean
        Get
            ' get the dlls 
            Try
                ' Only the first successful call touches the file system. After that the cached
                ' answer is returned even if UI.Data.dll is later added or removed, until the
                ' process restarts.
                If Not _cacheGetOemStatusFetched Then
                    ' The brand is decided only by whether UI.Data.dll exists in the application's
                    ' own folder; the file is not opened or loaded. DirectoryPath has no trailing
                    ' backslash, which is why the literal begins with one.
                    _cacheGetOEMStatus = File.Exists(My.Application.Info.DirectoryPath & "\UI.Data.dll")
                    _cacheGetOemStatusFetched = True
                End If
                Return _cacheGetOEMStatus
            Catch ex As Exception
                ' An exception gives the default, non-OEM answer without setting the fetched flag,
                ' so the check runs again on the next call.
                Return False
            End Try
        End Get
    End Property

    Public Shared ReadOnly Property CompanyName() As String
        Get
            ' The only member here that works out the brand by itself. Every other brand-dependent
            ' property relies on the caller's flag, so CompanyName always follows the installed
            ' DLLs.
            Return EnumAndConstant.CompnayName(EnumAndConstant.GetOEMStatus)
        End Get
    End Property


    ''' <summary>
    ''' The default brand is taken when IsOem is False, so the test reads in the opposite order from
    ''' ContactEmail, but the result follows the same 1-default, 2-OEM pairing.
    ''' </summary>
    Public Shared ReadOnly Property CompnayName(ByVal IsOem As Boolean) As String
        Get
            If Not IsOem Then
                Return EnumAndConstant.strCompanyName
            Else
                Return EnumAndConstant.strOEMName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns STR_MailboxMigrationManager501 when IsOem is False and
    ''' STR_MailboxMigrationManager502 otherwise.
    ''' </summary>
    Public Shared ReadOnly Property STR_MailboxMigrationManager50(ByVal IsOem As Boolean) As String
        Get
            If Not IsOem Then
                Return EnumAndConstant.STR_MailboxMigrationManager501
            Else
                Return EnumAndConstant.STR_MailboxMigrationManager502
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the manifest filter with suffix 1 for the default brand and suffix 2 for the OEM
    ''' brand, testing Not isoem first.
    ''' </summary>
    Public Shared ReadOnly Property STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM(ByVal isoem As Boolean) As String
        Get
            If Not isoem Then
                Return EnumAndConstant.STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM1
            Else
                Return EnumAndConstant.STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM2
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the package filter with suffix 1 for the default brand and suffix 2 for the OEM
    ''' brand.
    ''' </summary>
    Public Shared ReadOnly Property STR_EllerixMigrationsPackageFilesMMPMMP(ByVal IsOEM As Boolean) As String
        Get
            If Not IsOEM Then
                Return EnumAndConstant.STR_EllerixMigrationsPackageFilesMMPMMP1
            Else
                Return EnumAndConstant.STR_EllerixMigrationsPackageFilesMMPMMP2
            End If
        End Get
    End Property

    ''' <summary>
    ''' The event log names are literals inside the property rather than fields, so this is the only
    ''' place they are defined. Each brand gets its own log name.
    ''' </summary>
    Public Shared ReadOnly Property EventLogName(ByVal isOem As Boolean) As String
        Get
            If isOem Then
                Return "NetMigrate for Exchange - DalleVia Inc."
            Else
                Return "Mailbox Migration Manager - Ellerix Inc."
            End If
        End Get
    End Property

    ''' <summary>
    ''' The default branch reads ProductName from the version resource of the running process's main
    ''' module on every call, so the name follows whichever executable hosts this code. The OEM
    ''' branch returns the fixed OEM name, converted from Object with CStr.
    ''' </summary>
    Public Shared ReadOnly Property ApplicationName(ByVal isOem As Boolean) As String
        Get
            If Not isOem Then
                Return Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName
            Else
                Return CStr(EnumAndConstant.mmmApplicationNameOEM)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ApplicationDisplayVersion() As String
        Get
            If _CacheApplicationDisplayVersion = String.Empty Then
                _CacheApplicationDisplayVersion = CStr(Process.GetCurrentProcess.MainModule.FileVersionInfo.FileMajorPart) & _
                    "." & CStr(Process.GetCurrentProcess.MainModule.FileVersionInfo.FileMinorPart)
            End If
            Return _CacheApplicationDisplayVersion
        End Get
    End Property

    ''' <summary>
    ''' Every read returns the current value of Prop_OtherMailbox, which is otherMailbox, so the two
    ''' can't disagree.
    ''' </summary>
    Public Shared ReadOnly Property SobdBlCacheProp() As String
        Get
            Return Prop_OtherMailbox
        End Get
    End Property


    ''' <summary>
    ''' The values are negative Int32 numbers written in decimal, so they can be compared directly
    ''' with a signed 32-bit error code such as Exception.HResult. None = 0 stands for no error.
    ''' </summary>
    Public Enum ErrorCode As Integer
        None = 0
        ObjectAlreadyExist = -2147019886
        GroupTypeNotAllowed = -2147024865
        ServerIsNotOperational = -2147016646
        LogOnFailedUnknownUserNameOrBadPassword = -2147023570
        AnOperationErrorOccur = -2147016672
        NoSuchObjectOnServer = -2147016656
        ConstraintViolationOccur = -2147016657
        ServerIsUnwillingToProcessRequest = -2147016651
        GeneralAccessDeniedError = -2147024891
        DeviceAttachedIsNotWorking = -2147024865
        ReferralWasReturnedFromServer = -2147016661
    End Enum
End Class
