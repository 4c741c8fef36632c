Imports MAPI33
Imports MAPI33.MAPICOM
Imports MAPI33.Win32API

Namespace MapiNET.Flags

    ''' <summary>
    ''' Full type can be read from the first two bytes of 'rgbData'
    ''' this is usually read from the rgbHex2 part of the MAPIUID.  But 
    ''' the other enums here are used just to provide extra info such as whether
    ''' a message is local or nonlocal.  It's also inconvenient to interpret a 
    ''' hexadecimal right from the EntryID structure as needed by the code using
    ''' C# so we use this instead.
    ''' 
    ''' Addendum as of March 22nd, 2012 - This should be NULL for generic IDs in
    ''' the EntryID.Tag property.  Please read the code technical notes, they'll provide
    ''' insight as to WHY this is the case, these values ONLY make sense in the context
    ''' of the WAB for others (Meaning these are SUB-Types)
    ''' </summary>
    Public Enum PSTNodeTypes As UInt16
        ''' <summary>
        ''' Every value fits in five bits, from 0x00 to 0x1F, with LTP at the top. 0x9 and 0x14 to
        ''' 0x1E have no member, so Enum.IsDefined returns False for them and ToString prints the
        ''' number.
        ''' </summary>
        HID = &H0
        INTERNAL = &H1
        NORMAL_FOLDER = &H2
        SEARCH_FOLDER = &H3
        NORMAL_MESSAGE = &H4
        ATTACHMENT = &H5

        SEARCH_UPDATE_QUEUE = &H6
        SEARCH_CRITERIA_OBJECT = &H7
        ASSOC_MESSAGE = &H8

        CONTENTS_TABLE_INDEX = &HA
        RECEIVE_FOLDER_TABLE = &HB
        OUTGOING_QUEUE_TABLE = &HC
        HIERARCHY_TABLE = &HD
        CONTENTS_TABLE = &HE
        ASSOC_CONTENTS_TABLE = &HF
        SEARCH_CONTENTS_TABLE = &H10
        ATTACHMENT_TABLE = &H11
        RECIPIENT_TABLE = &H12
        SEARCH_TABLE_INDEX = &H13
        LTP = &H1F
    End Enum

    ''' <summary>
    ''' These are single bits of the first flag byte: combine them with Or and test them with And.
    ''' Example: MAPI_SHORTTERM Or MAPI_THISSESSION gives &amp;HA0.
    ''' </summary>
    <Flags()> Public Enum EntryIDFlags1 As Byte
        NONE = 0
        MAPI_SHORTTERM = &H80

        ''' <summary>
        ''' When set, this bit indicates that the row from the address book that corresponds to this entry is not a recipient row.
        ''' </summary>
        ''' <remarks></remarks>
        MAPI_NOTRECIP = &H40

        ''' <summary>
        ''' When this bit is set, the entry ID is valid only during the current MAPI session. An entry ID with this bit set 
        ''' should not be copied to a profile or stored permanently as an attribute. 
        ''' </summary>
        ''' <remarks></remarks>
        MAPI_THISSESSION = &H20

        ''' <summary>
        ''' This bit is used internally by MAPI.
        ''' </summary>
        ''' <remarks></remarks>
        MAPI_NOW = &H10

        ''' <summary>
        ''' Bits 1, 2, and 3 (values 0x8, 0x4, and 0x2) are reserved and should be zero, but are ignored on input and set to zero on output.
        ''' </summary>
        ''' <remarks></remarks>
        MAPI_NOTRESERVED = &H8
    End Enum


    ''' <summary>
    ''' Only the top bit is named. Any other bit set in the second flag byte makes ToString print a
    ''' number.
    ''' </summary>
    <Flags()> Public Enum EntryIDFlags2 As Byte
        NONE = 0

        ''' <summary>
        ''' This bit is used when a sending mail user needs to send a message in multiple formats, and it needs to select a specific one of 
        ''' these formats. Before sending a message to more than one mail user, a service provider might have to generate or create a 
        ''' separate copy of the message for each format. When this bit is set, it informs the service provider that the format is being 
        ''' specified by the OneOffFlagBits and/or OneOffMessageFormat enumerations.
        ''' </summary>
        ''' <remarks></remarks>
        MAPI_COMPOUND = &H80
    End Enum

#Region " MAPIUID EntryIDs - Useful Flag Value Enumerations "

    ''' <summary>
    ''' The value of this field is taken from the rgbHex2 field in MapiUID structure
    ''' WHICH is a two-character hex value corresponding to an ASCII character
    ''' These resources state different things:<br/>
    ''' [R1]  0x31 indicates that this store is neither the mail delivery point or the default store.<br/>
    ''' [R2]  identifies the logon entry ID (see [18]).<br/>
    ''' [R3]  Unlike the logon entry ID, which uses the letter M to specify that this is a message store provider entry ID, the wrapped entry ID uses the letter W to denote it is a message store provider entry ID.<br/>
    ''' [R4]  Specifies this store as being neither the mail delivery point nor the default store.<br/>
    ''' [P1]  Since EID version 4, byte X indicates a personal offline store. EID version 4 was introduced in Outlook 2000. In EID version 4, byte X is set to 2 for online mail stores. For a Microsoft® Exchange Server mailbox, this value is set to 0. For public folders, this value is set to 3.<br/>
    ''' [P2]  If byte X is set to 2, the back-end store provider sets X to indicate its store type. For example, the Exchange store provider sets X to 0 (private store) or 3 (public store).
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EntryIDStoreType
        ''' <summary>
        ''' Introduced in PST version 4, online mail store type is unknown or unassigned.
        ''' </summary>
        ''' <remarks></remarks>
        Unknown = 0

        ''' <summary>
        ''' Introduced in PST version 4, Offline personal mail store
        ''' </summary>
        ''' <remarks></remarks>
        PersonalStore = 1

        ''' <summary>
        ''' Introduced in PST version 4, Online mail store with EID version 4, which specifies the store type
        ''' </summary>
        ''' <remarks></remarks>
        PrivateStore = 2

        ''' <summary>
        ''' Introduced in PST version 4, Online public folder
        ''' </summary>
        ''' <remarks></remarks>
        PublicFolderStore = 3
        ' A store that is not the primary one of its profile.
        Secondary = 4
    End Enum

    ''' <summary>
    ''' What types of folders can be associated with an Exchange Store Provider? NowOOoo!!!<br/>
    ''' The X in the EID field matches the public vs private folder store values<br/>
    ''' This includes: Private Folders within MailBoxes and Public Folders within (Private) Stores<br/>
    ''' Public Folders within Public Folders
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ExchangeFolderTypeFromEntryID As Short
        ''' <summary>
        ''' These numbers do not match EntryIDStoreType. Here 1 is PrivateFolder, but there 1 is
        ''' PersonalStore, while 3 means public in both. Convert between the two by name, not by
        ''' casting.
        ''' </summary>
        Unknown = 0
        PrivateFolder = 1
        ''' <summary>
        ''' Reserved2 and Reserved4 hold their slots so that PublicFolder stays 3 and WackyFolder
        ''' stays 5.
        ''' </summary>
        Reserved2 = 2
        PublicFolder = 3
        Reserved4 = 4
        WackyFolder = 5
    End Enum

    ''' <summary>
    ''' Exchange Single Mailbox Stores in 2007 give us 0x7 for Private and who knows (0x9?) for public folder 
    ''' Exchange Message Store Provider Entry ID Type<br/>
    ''' Private, Mailbox, Single instance Exchange Store Provider<br/>
    ''' [R1] X corresponds to the Exchange Store-Provider-Flags and that bits value 0 or 1 determines public or private
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ExchangeMessageTypeFromEntryID As Short
        ''' <summary>
        ''' Only 0x7 and 0x9 are named. Casting any other nonzero value keeps the raw number, which
        ''' does not equal Unknown.
        ''' </summary>
        Unknown = 0
        PrivateMessage = &H7
        PublicMessage = &H9
    End Enum

#End Region

    ''' <summary>
    ''' Values 10 to 16 and 0x12 to 0xFF have no name, so a cast from them prints as a number.
    ''' </summary>
    Public Enum PR_DISPLAY_TYPE As UInt32
        MailUser = 0
        DistributionList = 1
        Forum = 2
        Agent = 3
        Organization = 4
        PrivateDistributionList = 5
        RemoteMailUser = 6
        Room = 7
        Equipment = 8
        SecurityDistributionList = 9
        O365Group = &H11
        Container = &H100
        Template = &H101
        AddressTemplate = &H102
        Search = &H200
        ''' <summary>
        ''' The UI suffix keeps this literal unsigned. Without it, &amp;HF0000000 is a negative
        ''' Integer and does not convert to UInt32.
        ''' </summary>
        UnknownType = &HF0000000UI
    End Enum

    ''' <summary>
    ''' This enum determines the type of address book entry contained in a given AddrEntryID.
    ''' An AddrEntryID may be a contact/distlist/recipient/user
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum AddrEntryDisplayType As UInt32
        ''' <summary>
        ''' Each member copies the PR_DISPLAY_TYPE value of the same name, so a cast between the two
        ''' enums keeps its meaning. A member added to one needs the same value added to the other.
        ''' </summary>
        MailUser = PR_DISPLAY_TYPE.MailUser
        DistributionList = PR_DISPLAY_TYPE.DistributionList
        Forum = PR_DISPLAY_TYPE.Forum
        Agent = PR_DISPLAY_TYPE.Agent
        Organization = PR_DISPLAY_TYPE.Organization
        PrivateDistributionList = PR_DISPLAY_TYPE.PrivateDistributionList
        RemoteMailUser = PR_DISPLAY_TYPE.RemoteMailUser
        Room = PR_DISPLAY_TYPE.Room
        Equipment = PR_DISPLAY_TYPE.Equipment
        SecurityDistributionList = PR_DISPLAY_TYPE.SecurityDistributionList
        O365Group = PR_DISPLAY_TYPE.O365Group
        Container = PR_DISPLAY_TYPE.Container
        Template = PR_DISPLAY_TYPE.Template
        AddressTemplate = PR_DISPLAY_TYPE.AddressTemplate
        Search = PR_DISPLAY_TYPE.Search
        UnknownType = PR_DISPLAY_TYPE.UnknownType
    End Enum

    ''' <summary>
    ''' These are bits of a 16-bit field. SendWithoutTNEF and SendAsMIME share 0x1, so ToString
    ''' shows only one of those names for that bit. The Mac bits form a two-bit field:
    ''' MacAttachmentAsAppleDouble is 0x60, which is 0x20 Or 0x40, so
    ''' HasFlag(MacAttachmentAsUUEncoded) is also True for it. Test (value And &amp;H60) against the
    ''' wanted value instead. UnicodeAddressAndDisplayName, 0x8000, is the top bit and fits only
    ''' because the type is unsigned.
    ''' </summary>
    <Flags()> Public Enum OneOffFlagBits As UInt16
        ''' <summary>
        ''' The message is sent without Transport Neutral Encapsulation Format (TNEF) stream information.
        ''' </summary>
        ''' <remarks></remarks>
        SendWithoutTNEF = &H1

        ''' <summary>
        ''' The message is sent as Multipurpose Internet Mail Extensions (MIME) encoded. This flag is only used with a Multipurpose Internet Mail Extensions (MIME) gateway between the Messaging API (MAPI) and Internet networks.
        ''' </summary>
        ''' <remarks>(Same as SendWithoutTNEF)</remarks>
        SendAsMIME = &H1

        ''' <summary>
        ''' Encoding preferences are indicated by the values given to the OneOffMessageFormat (x and Y bits) and EncodingTypes enumerations;
        ''' otherwise the preference is set in the address book for the given IMailUser interface object.
        ''' </summary>
        ''' <remarks></remarks>
        EncodingPreference = &H2

        ''' <summary>
        ''' The message is encoded as Multipurpose Internet Mail Extensions (MIME).
        ''' </summary>
        ''' <remarks></remarks>
        EncodingAsMime = &H4

        ''' <summary>
        ''' The body of the message is Hypertext Markup Language (HTML).
        ''' </summary>
        ''' <remarks></remarks>
        EncodingBodyHtml = &H8

        ''' <summary>
        ''' The body of the message is both text and HTML.
        ''' </summary>
        ''' <remarks></remarks>
        EncodingBodyTextAndHtml = &H10

        ''' <summary>
        ''' If sent from MacIntosh, the attachment is uuencoded. This flag is only used with a MIME gateway between MAPI and Internet networks.
        ''' </summary>
        ''' <remarks></remarks>
        MacAttachmentAsUUEncoded = &H20

        ''' <summary>
        ''' If sent from MacIntosh, the attachment is encoded as AppleSingle.
        ''' </summary>
        ''' <remarks></remarks>
        MacAttachmentAsAppleSingle = &H40

        ''' <summary>
        ''' If sent from MacIntosh, the attachment is encoded as AppleDouble.
        ''' </summary>
        ''' <remarks></remarks>
        MacAttachmentAsAppleDouble = &H60

        ''' <summary>
        ''' A bit mask after MapiOneOffMessageFormat_fMacEncodings indicating a windows encoded mac attachment.
        ''' </summary>
        ''' <remarks>MAPI_MACINTOSH</remarks>
        DoNotAllowAddressBookLookups = &H1000


        ''' <summary>
        ''' The display name and e-mail address properties are Unicode strings.
        ''' </summary>
        ''' <remarks></remarks>
        UnicodeAddressAndDisplayName = &H8000
    End Enum

    ''' <summary>
    ''' In conjunction with the OneOffFlagBits enumeration, this flag is used to distinguish what
    ''' kind of message will be sent, in what character format should they be encoded.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OneOffMessageFormat As Byte
        ''' <summary>
        ''' The message body encoding uses text.
        ''' </summary>
        ''' <remarks></remarks>
        TextOnly = &H3

        ''' <summary>
        ''' The message body encoding uses HTML.
        ''' </summary>
        ''' <remarks></remarks>
        HtmlOnly = &H7

        ''' <summary>
        ''' The message body encoding uses text and HTML.
        ''' </summary>
        ''' <remarks></remarks>
        TextAndHtml = &HB
    End Enum


    ''' <summary>
    ''' These two-bit values line up with the OneOffFlagBits Mac field when shifted left by 5.
    ''' UUEncode 1 gives 0x20, AppleSingle 2 gives 0x40, AppleDouble 3 gives 0x60, and BinHex 0 sets
    ''' no bit.
    ''' </summary>
    Public Enum MACEncoding As Byte
        BinHex = 0

        ''' <summary>
        ''' The attachment is uuencoded. This flag is only used with the MacIntosh and when the Messaging API (MAPI) is acting as a MIME gateway to internet networks.
        ''' </summary>
        ''' <remarks></remarks>
        UUEncode = 1


        ''' <summary>
        ''' The attachment is encoded with AppleSingle.
        ''' </summary>
        ''' <remarks></remarks>
        AppleSingle = 2

        ''' <summary>
        ''' The attachment is encoded with AppleDouble.
        ''' </summary>
        ''' <remarks></remarks>
        AppleDouble = 3
    End Enum

    ''' <summary>
    ''' On Contact Address Book (Exchange GAL) EIDs...<br/>
    ''' The type is located in the EID Region<br/>
    ''' The EMAIL is located in the Misc Region
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ContactAddressBookEntryIDTypes
        ''' <summary>
        ''' This type is related to wabUID.faLocalContainer.Guid in the registry
        ''' </summary>
        ''' <remarks></remarks>
        Root = &H1

        ''' <summary>
        ''' These two values can be differentiated with the registry on the computer doing the comparisons
        ''' </summary>
        ''' <remarks></remarks>
        SubRoot = &H2


        ''' <summary>
        ''' Contact Address Book is assumed to be an Exchange Store.<br/>
        ''' Assume the contact is a contact address book container such as the GAL.
        ''' </summary>
        ''' <remarks></remarks>
        Container = &H3

        ''' <summary>
        ''' Contact Address Book is assumed to be an Exchange Store.<br/>
        ''' Assume the contact is a user
        ''' </summary>
        ''' <remarks></remarks>
        User

        ''' <summary>
        ''' Contact Address Book is assumed to be an Exchange Store.
        ''' Assume the contact is a distribution list
        ''' </summary>
        ''' <remarks></remarks>
        DistList
    End Enum

#Region " Contact Address Book Specific Email Indexes "

    ''' <summary>
    ''' These are zero-based and the member value is the slot index. The e-mail slots are 0 to 2 and
    ''' the fax slots are 3 to 5, so FAX_1 is the fourth entry.
    ''' </summary>
    Public Enum ContactAddressBookEntryIDEmailIndex
        EMAIL_1 = 0
        EMAIL_2 = 1
        EMAIL_3 = 2
        FAX_1 = 3
        FAX_2 = 4
        FAX_3 = 5
    End Enum

#End Region


    ''' <summary>
    ''' Proper terminology: Private vs. Public MDB<br/>
    ''' The value of this field is taken from the rgbHex2 field in MapiUID structure
    ''' WHICH is a two-character hex value corresponding to an ASCII character<br/>
    ''' These resources state different things:<br/>
    ''' [R1]  0x34 indicates that this store is the mail delivery point.<br/>
    ''' [R2]  identifies the logon entry ID (see [18]).<br/>
    ''' [R3]  Unlike the logon entry ID, which uses the letter M to specify that this is a message store provider entry ID, the wrapped entry ID uses the letter W to denote it is a message store provider entry ID.<br/>
    ''' [R4]  Specifies this store as neither the mail delivery point nor the default store.<br/>
    ''' [P1]  Since EID version 4, byte X indicates a personal offline store. EID version 4 was introduced in Outlook 2000. In EID version 4, byte X is set to 2 for online mail stores. For a Microsoft® Exchange Server mailbox, this value is set to 0. For public folders, this value is set to 3.<br/>
    ''' [P2]  If byte X is set to 2, the back-end store provider sets X to indicate its store type. For example, the Exchange store provider sets X to 0 (private store) or 3 (public store).
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum StoreType As Int32
        ''' <summary>
        ''' Online mail store type is unknown or unassigned.
        ''' </summary>
        ''' <remarks></remarks>
        Unknown = 0

        ''' <summary>
        ''' The numbering differs from EntryIDStoreType. Here 1 is DelegateMailbox, but there 1 is
        ''' PersonalStore, and PersonalStore is 4 here. Map between the two by name, not by casting.
        ''' </summary>
        DelegateMailbox = 1

        ''' <summary>
        ''' Online mail store with EID version 4, which specifies the store type
        ''' Identifies the logon entry ID  
        ''' Specifies this store as the mail delivery point and default messaging location
        ''' Unlike the logon entry ID, which uses the letter M to specify this as a message store provider entry ID, the wrapped entry ID uses the letter W to denote it is a message store provider entry ID.
        ''' Specifies this store as the mail delivery point and default messaging location
        ''' </summary>
        ''' <remarks></remarks>
        PrimaryMailbox = 2

        ''' <summary>
        ''' Identifies the logon entry ID (see Logon EntryID).
        ''' Unlike the logon entry ID, which uses the letter M to specify this as a message store provider entry ID, the wrapped entry ID uses the letter W to denote it is a message store provider entry ID.
        ''' Public Folders
        ''' </summary>
        ''' <remarks></remarks>
        PublicFolders = 3

        ''' <summary>
        ''' The Personal Store is also used as the Offline Store and is a type different than <see cref="Private"/>
        ''' </summary>
        ''' <remarks></remarks>
        PersonalStore = 4

        ''' <summary>
        ''' Values 5 to 8 have no counterpart in EntryIDStoreType, which ends at 3.
        ''' </summary>
        Iris = 5

        ''' <summary>
        ''' Originally denoted as "Personal Store" on MSDN but this referes to Outlook Profile - Local Mailboxes (*.pst)
        ''' </summary>
        ''' <remarks></remarks>
        Local = 6

        ''' <summary>
        ''' Cached Exchange Mode Non-Configured Mailboxes
        ''' </summary>
        ''' <remarks></remarks>
        PersistedStore = 7


        ''' <summary>
        ''' This is for In-Place Archives.  Depending on wether this is the primary or secondary archive,
        ''' Only one archive store can be used at a time.
        ''' </summary>
        ''' <remarks></remarks>
        ArchiveMailbox = 8

    End Enum

End Namespace

Namespace MapiNET.EIDs

    ''' <summary>
    ''' Provides for an ability to retrieve the entryid type of a specific entryid if you have the byte array<br/>
    ''' This is how the Wrapped EntryID's stores type is first determined, but once it is determined to be an Exchange entryID, I've found that the first operation performed by an Exchange store provider is to break down the entryword's content type
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EntryIDTypes
        ''' <summary>
        ''' No type is found for the entryID.  This is entirely possible if it is isn't generated by a stock MSFT provider and is of a type that is undefined.
        ''' </summary>
        ''' <remarks></remarks>
        Unknown = 0

        ''' <summary>
        ''' pbHeaderData-&gt;abFiller is equal to all binary zeros.<br/>
        ''' This ID type is only permitted to contain the Null entryID which is usually a 3 byte array of {0:0:0}
        ''' </summary>
        ''' <remarks></remarks>
        [Null] = 1

        ''' <summary>
        ''' pbHeaderData-&gt;abFiller is not all binary zeros<br/>
        ''' This ID is usually a null terminated string {0}
        ''' </summary>
        ''' <remarks></remarks>
        NullZero = 2

        ''' <summary>
        ''' The actual data structure of this definition<br/>
        ''' pbHeaderData[0] == 0x1 (ab[0] == 1)<br/>
        ''' pbHeaderData[1] == 0x0 (ab[1] == 0)<br/>
        ''' pbHeaderData[2] == 0x0 (ab[2] == 0)<br/>
        ''' pbHeaderData[3] == 0x0 (ab[3] == 0)<br/>
        ''' But this is the usual interpretation of the EntryID<br/>
        ''' pbHeaderData-&gt;ab[0] - Flags1<br/>
        ''' pbHeaderData-&gt;ab[1] - Flags2<br/>
        ''' pbHeaderData-&gt;cb[2] - 0<br/>
        ''' pbHeaderData-&gt;cb[3] - 0<br/>
        ''' Once this is determined, you can use the euid.rgbHex2[0] value to determine the type of store provider<br/>
        ''' You can use the euid.rgbHex2[0] value to determine the type of store provider if this returns this enum value 
        ''' </summary>
        ''' <remarks></remarks>
        Store = 3

        ''' <summary>
        ''' This is simply an extension that goes beyond the capabilities of the WinMAPI interface.<br/>
        ''' This type of the EntryID can be used to interchange between the different MT GUIDs as well as retain its memory
        ''' when interchanging between different implementations of MAPI such as the CDO and ADO MAPI 
        ''' </summary>
        ''' <remarks></remarks>
        WrappedStore = 4


        ''' <summary>
        ''' This is an older type of some sort.<br/>
        ''' pbHeaderData[0] == 0x0 (PSTNodeTypes.INTERNAL)<br/>
        ''' pbHeaderData[1] == 0x2 (PSTNodeTypes.NORMAL_FOLDER)<br/>
        ''' pbHeaderData[2] == 0x23<br/>
        ''' pbHeaderData[3] == 0x53<br/>
        ''' This typically follows the ID Pattern of: <br/>
        ''' Structure Version where Type(2) is either 0 or 1 (V0 (PSTNodeTypes.INTERNAL) or V1 (PSTNodeTypes.NORMAL_FOLDER))<br/>
        ''' (The subversions follow some sort of muddled up ASCII to Hex pattern that gets a bit complex but can be read manually 
        ''' if actually needed)<br/>
        ''' pbHeaderData[ 0] == "V" (0x56)<br/>
        ''' pbHeaderData[ 1] == "1" (0x31)  (determines its actual version type in some fashion)<br/>
        ''' pbHeaderData[ 2] == "CFD3"<br/>
        ''' pbHeaderData[ 3] == "CFD3"<br/>
        ''' pbHeaderData[ 4] == "2"<br/>
        ''' pbHeaderData[ 5] == "3"<br/>
        ''' pbHeaderData[ 6] == "S"<br/>
        ''' pbHeaderData[ 7] == "S"<br/>
        ''' pbHeaderData[ 8] == "H"<br/>
        ''' pbHeaderData[ 9] == "E"<br/>
        ''' pbHeaderData[10] == "L"<br/>
        ''' pbHeaderData[11] == "L"<br/>
        ''' You can throw this code outside at any time you want.  Which is why I recalled inside the PersonalOutlook stores
        ''' that only the first two bytes really mattered in the ID.  Anything else was just gibberish, hence this bit of information 
        ''' I have decided to put here for the fun of it!<br/>
        ''' </summary>
        ''' <remarks>v1</remarks>
        PSTObject = 6

        ''' <summary>
        ''' No type is really known in MSDN about this ID.
        ''' </summary>
        ''' <remarks></remarks>
        ExchangeFolder = 5

        ''' <summary>
        ''' No type is really known in MSDN about this ID.
        ''' </summary>
        ''' <remarks></remarks>
        ExchangeMessage = 7


        ''' <summary>
        ''' API Documentation - Pairs with AddrEntryDisplayType Enum<br/>
        ''' This is the immediate contact/user object based ID<br/>
        ''' API Documentation - 'These entry IDs must have an address type that is defined in the registry by the 
        ''' service providers, and EntryType must be set to an enumerated value. These values must be determined 
        ''' by any service providers that support MAPI_DISTLIST type. Typical address types include FAX and SMTP. '
        ''' </summary>
        ''' <remarks></remarks>
        AddrEntry = 8

        ''' <summary>
        ''' API Documentation<br/>
        ''' An EntryID can have multiple, though more often than not it is just one address entryID per OneOffEntryID.<br/>
        ''' In this entry, abFlags[3] &amp; 0x80 == True<br/>
        ''' pbHeaderData[3]<br/>
        ''' A OneOfAbEntry can also be solely created this way<br/>
        ''' </summary>
        ''' <remarks></remarks>
        OneOffAddrEntry = 9

        ''' <summary>
        ''' This is the WAB based id<br/>
        ''' The SubRoot/Root is the Exchange Address Book/GAL Root
        ''' </summary>
        ''' <remarks></remarks>
        ContactAddressBook

        ''' <summary>
        ''' This is an OUTLOOK Specific ShortTerm ID created by an Exchange Store
        ''' </summary>
        ''' <remarks></remarks>
        ShortTermEntryID

        ''' <summary>
        ''' This is an EXCHANGE Specific ShortTerm ID created by the GAL
        ''' </summary>
        ''' <remarks></remarks>
        ExchangeShortTermEntryID

        ''' <summary>
        ''' An error object will be returned if the ID is not found and that error will either be uninterruptable or interruptable 
        ''' In the EntryID, the EntryType value can be casted to a PSTNodeTypes Enum and value and if the value is a VALUE_ERROR, 
        ''' it will carry the value with the VALUE_ERROR values also stored in EntryIDTypeCode.
        ''' </summary>
        ''' <remarks></remarks>
        [Error] = 13
    End Enum

End Namespace
