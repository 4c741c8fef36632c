' Gives readable names to 32-bit MAPI property tags so callers can pass a tag by name instead of a
' bare number. Every value's low word is either &H0102, the binary type, or &H1102, its
' multi-valued form. Each member has an explicit value, so the order of declaration never changes
' any number. The PR_ and ptag families overlap, and many names share one value. The enum
' therefore maps a name to a number reliably, but a number back to a name only loosely.
Namespace Ellerix.CommonClasses.Exchange
''' <summary>
''' Long is the underlying type because several tags need the full unsigned 32-bit range. For
''' example, &amp;H80450102L is 2152005890, which is above Integer.MaxValue (2147483647). An
''' Integer-based enum could hold that bit pattern only as a negative number.
''' </summary>
Public Enum BinaryTags As Long
    ''' <summary>
    ''' A MAPI property tag packs a 16-bit property ID into its high word and a 16-bit type into its
    ''' low word. For this member, &amp;H780E0102 &gt;&gt; 16 gives the ID &amp;H780E, and
    ''' &amp;H780E0102 And &amp;HFFFF gives the type &amp;H0102. Every value here is positive in a
    ''' Long, so the right shift brings in no sign bits.
    ''' </summary>
    PR_1_LINKED_MESSAGE_ENTRYID = &H780E0102
    PR_2_LINKED_MESSAGE_ENTRYID = &H78100102
    PR_ACTIVE_USER_ENTRYID = &H66520102
    ''' <summary>
    ''' The low word &amp;H1102 is the binary type &amp;H0102 with the MAPI multi-valued bit
    ''' &amp;H1000 set. It marks a tag whose value is an array of binary values rather than one.
    ''' PR_IPM_JUNK_ENTRYID and one more member below have the same &amp;H36D81102, so all three
    ''' compare equal.
    ''' </summary>
    PR_ADDITIONAL_REN_ENTRYIDS = &H36D81102
    PR_ADDITIONAL_REN_ENTRYIDS_EX = &H36D90102
    PR_ADDRESS_BOOK_ENTRYID = &H663B0102
    PR_ADDRBOOK_FOR_LOCAL_SITE_ENTRYID = &H66260102
    PR_AGENT_FOLDER_ENTRYID = &H78310102
    PR_AGENT_STORE_ENTRYID = &H780F0102
    PR_COMMON_VIEWS_ENTRYID = &H35E60102
    PR_CONFLICT_ENTRYID = &H3FF00102
    PR_CONTACT_ENTRYIDS = &H3A531102
    PR_CREATOR_ENTRYID = &H3FF90102
    PR_DAM_ORIGINAL_ENTRYID = &H66460102
    PR_DAM_STORE_ENTRYID = &H65C00102
    PR_DEFAULT_VIEW_ENTRYID = &H36160102
    PR_DELEGATES_ENTRYIDS = &H68451102
    PR_EMSMDB_SECTION_UID = &H3D150102
    PR_EFORMS_FOR_LOCALE_ENTRYID = &H66240102
    PR_EFORMS_REGISTRY_ENTRYID = &H66210102
    ''' <summary>
    ''' PR_ENTRYID, PR_MEMBER_ENTRYID, ptagEntryId and ptagMemberEntryId all equal &amp;H0FFF0102.
    ''' The ptag forms are written &amp;HFFF0102, which is the same number, because leading zeros in
    ''' a hex literal add nothing. When several names share a value, ToString and [Enum].GetName
    ''' return one of them, and .NET does not promise which. Code must not rely on getting a
    ''' particular name back.
    ''' </summary>
    PR_ENTRYID = &H0FFF0102
    PR_EVENTS_ROOT_FOLDER_ENTRYID = &H667A0102
    PR_FINDER_ENTRYID = &H35E70102
    PR_FREE_BUSY_FOR_LOCAL_SITE_ENTRYID = &H66250102
    PR_FREEBUSY_ENTRYIDS = &H36E41102
    PR_GW_MTSIN_ENTRYID = &H66280102
    PR_GW_MTSOUT_ENTRYID = &H66290102
    PR_HEADER_FOLDER_ENTRYID = &H3E0A0102
    PR_IDENTITY_ENTRYID = &H3E010102
    PR_IPM_APPOINTMENT_ENTRYID = &H36D00102
    PR_IPM_CONTACT_ENTRYID = &H36D10102
    PR_IPM_DAF_ENTRYID = &H661F0102
    PR_IPM_DRAFTS_ENTRYID = &H36D70102
    PR_IPM_FAVORITES_ENTRYID = &H66300102
    PR_IPM_INBOX_ENTRYID = &H35E80102
    PR_IPM_JOURNAL_ENTRYID = &H36D20102
    PR_IPM_JUNK_ENTRYID = &H36D81102
    PR_IPM_NOTE_ENTRYID = &H36D30102
    PR_IPM_OUTBOX_ENTRYID = &H35E20102
    PR_IPM_PUBLIC_FOLDERS_ENTRYID = &H66310102
    PR_IPM_SENTMAIL_ENTRYID = &H35E40102
    PR_IPM_SUBTREE_ENTRYID = &H35E00102
    PR_IPM_TASK_ENTRYID = &H36D40102
    PR_IPM_WASTEBASKET_ENTRYID = &H35E30102
    PR_LAST_MODIFIER_ENTRYID = &H3FFB0102
    PR_LONGTERM_ENTRYID_FROM_TABLE = &H66700102
    PR_MAILBOX_OWNER_ENTRYID = &H661B0102
    PR_MEMBER_ENTRYID = &H0FFF0102
    PR_MOVE_TO_FOLDER_ENTRYID = &H3FF40102
    PR_MOVE_TO_STORE_ENTRYID = &H3FF30102
    PR_NEWSGROUP_ROOT_FOLDER_ENTRYID = &H668C0102
    PR_NNTP_ARTICLE_FOLDER_ENTRYID = &H668A0102
    PR_NNTP_CONTROL_FOLDER_ENTRYID = &H668B0102
    ''' <summary>
    ''' PR_INTERNET_BODY_STRUCTURE and ptagNonIPMSubtreeFolder hold this same &amp;H66200102. In a
    ''' Select Case that lists two equal members in separate Case clauses, only the first matching
    ''' clause ever runs. Equal members belong in one clause.
    ''' </summary>
    PR_NON_IPM_SUBTREE_ENTRYID = &H66200102
    PR_OFFLINE_ADDRBOOK_ENTRYID = &H66230102
    PR_OFFLINE_MESSAGE_ENTRYID = &H66270102
    PR_ORIG_ENTRYID = &H300F0102
    PR_ORIGINAL_AUTHOR_ENTRYID = &H004C0102
    PR_ORIGINAL_ENTRYID = &H3A120102
    PR_ORIGINAL_SENDER_ENTRYID = &H005B0102
    PR_ORIGINAL_SENT_REPRESENTING_ENTRYID = &H005E0102
    PR_ORIGINALLY_INTENDED_RECIP_ENTRYID = &H10120102
    PR_ORIGINATOR_ENTRYID = &H665E0102
    PR_OUTLOOK_2003_ENTRYIDS = &H36D81102
    PR_OWN_STORE_ENTRYID = &H3E060102
    PR_PARENT_ENTRYID = &H0E090102
    PR_PUBLIC_FOLDER_ENTRYID = &H663C0102
    PR_RCVD_REPRESENTING_ENTRYID = &H00430102
    PR_READ_RECEIPT_ENTRYID = &H00460102
    PR_RECEIVED_BY_ENTRYID = &H003F0102
    ''' <summary>
    ''' PR_REM_OFFLINE_ENTRYID and PR_REMINDERS_OFFLINE_ENTRYID both equal &amp;H36D60102, and the
    ''' two ONLINE members below both equal &amp;H36D50102. [Enum].Parse accepts either spelling and
    ''' yields the same value. Turning that parsed value back into text may print the other
    ''' spelling.
    ''' </summary>
    PR_REM_OFFLINE_ENTRYID = &H36D60102
    PR_REM_ONLINE_ENTRYID = &H36D50102
    PR_REMINDERS_OFFLINE_ENTRYID = &H36D60102
    PR_REMINDERS_ONLINE_ENTRYID = &H36D50102
    ''' <summary>
    ''' ptagReportDestEntryId and ptagReportDestinationEntryId, near the end of the enum, hold this
    ''' same &amp;H66650102. A tag taken from any of the three names passes an equality test against
    ''' the others.
    ''' </summary>
    PR_REPORT_DESTINATION_ENTRYID = &H66650102
    PR_REPORT_ENTRYID = &H00450102
    PR_RULE_FOLDER_ENTRYID = &H66510102
    PR_SCHEDULE_FOLDER_ENTRYID = &H661E0102
    PR_SENDER_ENTRYID = &H0C190102
    PR_SENT_REPRESENTING_ENTRYID = &H00410102
    PR_SENTMAIL_ENTRYID = &H0E0A0102
    PR_SPLUS_FREE_BUSY_ENTRYID = &H66220102
    PR_STORE_ENTRYID = &H0FFB0102
    PR_SYS_CONFIG_FOLDER_ENTRYID = &H66360102
    PR_TARGET_ENTRYID = &H30100102
    PR_USER_ENTRYID = &H66190102
    PR_VIEWS_ENTRYID = &H35E50102
    PR_AB_DEFAULT_DIR = &H3D060102
    PR_AB_DEFAULT_PAB = &H3D070102
    PR_AB_PROVIDER_ID = &H36150102
    PR_AB_PROVIDERS = &H3D010102
    PR_AB_SEARCH_PATH = &H3D051102
    PR_AB_SEARCH_PATH_UPDATE = &H3D110102
    PR_ACL_DATA = &H3FE00102
    PR_ADMIN_MDB_GUID = &H66FF0102
    PR_ADMIN_SECURITY_DESCRIPTOR = &H3D210102
    PR_AGE_LIMIT = &H0E670102
    PR_AGENT_OWNER = &H780A0102
    PR_ALTERNATE_RECIPIENT = &H3A010102
    PR_ATTACH_ADDITIONAL_INFO = &H370F0102
    PR_ATTACH_DATA_BIN = &H37010102
    PR_ATTACH_ENCODING = &H37020102
    PR_ATTACH_NETSCAPE_MAC_INFO = &H37150102
    PR_ATTACH_RENDERING = &H37090102
    PR_ATTACH_TAG = &H370A0102
    PR_ATTACH_VIRUS_SCAN_INFO = &H0E960102
    PR_ATTACHMENT_X400_PARAMETERS = &H37000102
    PR_AUTHORIZING_USERS = &H00030102
    PR_BACKFILL_ID = &H66EB0102
    PR_BILATERAL_INFO = &H3FDC0102
    PR_CATALOG = &H0E5B0102
    ''' <summary>
    ''' The sixteen PR_CFG_SCHED_SESS members step the ID by one from &amp;H6700 through &amp;H670F.
    ''' The suffix character matches the lowest hex digit of the ID, so PR_CFG_SCHED_SESS_A is
    ''' &amp;H670A0102 and PR_CFG_SCHED_SESS_F is &amp;H670F0102.
    ''' </summary>
    PR_CFG_SCHED_SESS_0 = &H67000102
    PR_CFG_SCHED_SESS_1 = &H67010102
    PR_CFG_SCHED_SESS_2 = &H67020102
    PR_CFG_SCHED_SESS_3 = &H67030102
    PR_CFG_SCHED_SESS_4 = &H67040102
    PR_CFG_SCHED_SESS_5 = &H67050102
    PR_CFG_SCHED_SESS_6 = &H67060102
    ''' <summary>
    ''' This member's &amp;H67070102 is also the value of PR_USER_GUID and ptagMailboxDSGuid. A
    ''' lookup from this number to a name may return any of the three.
    ''' </summary>
    PR_CFG_SCHED_SESS_7 = &H67070102
    PR_CFG_SCHED_SESS_8 = &H67080102
    PR_CFG_SCHED_SESS_9 = &H67090102
    PR_CFG_SCHED_SESS_A = &H670A0102
    PR_CFG_SCHED_SESS_B = &H670B0102
    PR_CFG_SCHED_SESS_C = &H670C0102
    PR_CFG_SCHED_SESS_D = &H670D0102
    PR_CFG_SCHED_SESS_E = &H670E0102
    PR_CFG_SCHED_SESS_F = &H670F0102
    PR_CHANGE_KEY = &H65E20102
    PR_CLIENT_ACTIONS = &H66450102
    PR_CLIENT_IP = &H67240102
    PR_CLIENT_IPMASK = &H67250102
    PR_CLIENT_MACADDRESS = &H67260102
    PR_CLIENT_RPCERRORS = &H672B0102
    PR_CN_EXPORT = &H67590102
    PR_CN_MAX = &H66ED0102
    PR_CN_MIN = &H66EC0102
    ''' <summary>
    ''' PR_CN_MV_EXPORT (&amp;H675B1102) and ptagCnMvExport (&amp;H675B0102) share the ID &amp;H675B
    ''' but differ in the type word, so they are not equal. [Enum].IsDefined finds each only by its
    ''' exact value. To match either form, code must compare (tag &gt;&gt; 16) And &amp;HFFFF, which
    ''' gives &amp;H675B for both.
    ''' </summary>
    PR_CN_MV_EXPORT = &H675B1102
    PR_CNSET = &H66E80102
    PR_CNSET_FAI = &H66E90102
    PR_CONFLICT_MSG_KEY = &H3FCA0102
    PR_CONTENT_CONFIDENTIALITY_ALGORITHM_ID = &H00060102
    PR_CONTENT_CORRELATOR = &H00070102
    ''' <summary>
    ''' &amp;HC000102 is written without its leading zero and is the same number as &amp;H0C000102:
    ''' ID &amp;H0C00, type &amp;H0102. The same short form appears elsewhere, as in &amp;H710102,
    ''' which is the ID &amp;H0071 with the binary type.
    ''' </summary>
    PR_CONTENT_INTEGRITY_CHECK = &HC000102
    PR_CONTENT_SEARCH_KEY = &H66660102
    PR_CONTROL_ID = &H3F070102
    PR_CONTROL_STRUCTURE = &H3F010102
    PR_CONVERSATION_INDEX = &H710102
    PR_CONVERSATION_KEY = &H000B0102
    PR_CONVERSION_EITS = &H000C0102
    PR_CONVERTED_EITS = &H000E0102
    PR_CORRELATE_MTSID = &H0E0D0102
    PR_CREATOR_SID = &H0E580102
    ''' <summary>
    ''' PR_CREATOR_TOKEN shares &amp;H67830102 with PR_USER_SID, ptagCreatorToken and ptagUserSid,
    ''' so four names stand for one number.
    ''' </summary>
    PR_CREATOR_TOKEN = &H67830102
    PR_DAM_ORIG_MSG_SVREID = &H65C10102
    PR_DAV_TRANSFER_SECURITY_DESCRIPTOR = &HE840102
    PR_DEF_CREATE_DL = &H36110102
    PR_DEF_CREATE_MAILUSER = &H36120102
    PR_DEFAULT_ROUTING_DIALUP = &H01090102
    PR_DELEGATION = &H007E0102
    PR_DELIVERY_ROUTING_DIALUP = &H01070102
    PR_DIALUP_NAMES = &H016D0102
    PR_DL_EXPANSION_HISTORY = &H00130102
    PR_DMS_SECURITY_PROTOCOL = &H3DF11102
    ''' <summary>
    ''' PR_ELC_AUTOCOPY_TAG and PR_ELC_MOVEDATE hold the same values as PR_MSG_FOLDER_TEMPLATE_RES_7
    ''' and PR_MSG_FOLDER_TEMPLATE_RES_8, &amp;H67160102 and &amp;H67170102.
    ''' ptagMsgFolderTemplateRes7 and ptagMsgFolderTemplateRes8 repeat them again.
    ''' </summary>
    PR_ELC_AUTOCOPY_TAG = &H67160102
    PR_ELC_MOVEDATE = &H67170102
    ''' <summary>
    ''' From here through PR_EMS_AB_X509_CERT every value starts at &amp;H8 or above, which is why
    ''' each carries the L suffix. In VB, an eight-digit hex literal without a suffix is read as an
    ''' Integer bit pattern. &amp;H80450102 alone would be -2142961406 and would be sign-extended
    ''' into the Long. With L it stays 2152005890, the unsigned number the tag bits describe.
    ''' </summary>
    PR_EMS_AB_ACTIVATION_SCHEDULE = &H80450102L
    PR_EMS_AB_ADDRESS_ENTRY_DISPLAY_TABLE = &H80170102L
    PR_EMS_AB_ADDRESS_ENTRY_DISPLAY_TABLE_MSDOS = &H80470102L
    PR_EMS_AB_ADDRESS_SYNTAX = &H80180102L
    PR_EMS_AB_ANCESTOR_ID = &H80500102L
    PR_EMS_AB_ASSOC_NT_ACCOUNT = &H80270102L
    ''' <summary>
    ''' These values exceed Integer.MaxValue. Converting one with CInt or CType to Integer throws
    ''' OverflowException under VB's default integer overflow checking. Where a signed 32-bit value
    ''' is required, only a bit-level reinterpretation keeps the same 32 bits.
    ''' </summary>
    PR_EMS_AB_ATTRIBUTE_CERTIFICATE = &H8C451102L
    PR_EMS_AB_AUTHORITY_REVOCATION_LIST = &H80261102L
    PR_EMS_AB_AUTHORIZED_PASSWORD = &H80550102L
    PR_EMS_AB_AUTHORIZED_PASSWORD_CONFIRM = &H81920102L
    PR_EMS_AB_BUSINESS_ROLES = &H80230102L
    PR_EMS_AB_CA_CERTIFICATE = &H80031102L
    PR_EMS_AB_CERTIFICATE_CHAIN_V3 = &H8C270102L
    PR_EMS_AB_CERTIFICATE_REVOCATION_LIST = &H80160102L
    PR_EMS_AB_CERTIFICATE_REVOCATION_LIST_V1 = &H8C290102L
    PR_EMS_AB_CERTIFICATE_REVOCATION_LIST_V3 = &H8C280102L
    PR_EMS_AB_COMPROMISED_KEY_LIST = &H81C40102L
    PR_EMS_AB_CONNECTION_LIST_FILTER = &H81800102L
    PR_EMS_AB_CONTROL_MSG_FOLDER_ID = &H81880102L
    PR_EMS_AB_CONTROL_MSG_RULES = &H818A0102L
    PR_EMS_AB_CROSS_CERTIFICATE_CRL = &H8C301102L
    PR_EMS_AB_CROSS_CERTIFICATE_PAIR = &H80251102L
    PR_EMS_AB_DELIV_EITS = &H806B1102L
    PR_EMS_AB_DELIV_EXT_CONT_TYPES = &H806C1102L
    PR_EMS_AB_DELTA_REVOCATION_LIST = &H8C461102L
    PR_EMS_AB_DL_MEMBER_RULE = &H80741102L
    PR_EMS_AB_DSA_SIGNATURE = &H80770102L
    PR_EMS_AB_EXTENSION_DATA = &H80A81102L
    PR_EMS_AB_FACSIMILE_TELEPHONE_NUMBER = &H80AB1102L
    PR_EMS_AB_FILE_VERSION = &H80AC0102L
    PR_EMS_AB_FORM_DATA = &H8C650102L
    PR_EMS_AB_GATEWAY_ROUTING_TREE = &H80B30102L
    PR_EMS_AB_HELP_DATA16 = &H803A0102L
    PR_EMS_AB_HELP_DATA32 = &H80100102L
    PR_EMS_AB_HTTP_PUB_PF = &H819E1102L
    PR_EMS_AB_INCOMING_PASSWORD = &H81AF0102L
    PR_EMS_AB_INVOCATION_ID = &H80BF0102L
    PR_EMS_AB_KCC_STATUS = &H80C21102L
    PR_EMS_AB_MAXIMUM_OBJECT_ID = &H81690102L
    PR_EMS_AB_MIME_TYPES = &H8C1C0102L
    PR_EMS_AB_MONITORING_AVAILABILITY_WINDOW = &H80DF0102L
    PR_EMS_AB_MONITORING_ESCALATION_PROCEDURE = &H80E21102L
    PR_EMS_AB_N_ADDRESS = &H80F10102L
    PR_EMS_AB_NEWSGROUP_LIST = &H81960102L
    PR_EMS_AB_NT_SECURITY_DESCRIPTOR = &H80130102L
    PR_EMS_AB_OBJECT_GUID = &H8C6D0102L
    PR_EMS_AB_OFF_LINE_AB_SCHEDULE = &H80F90102L
    PR_EMS_AB_OM_OBJECT_CLASS = &H80FD0102L
    PR_EMS_AB_ORIGINAL_DISPLAY_TABLE = &H81030102L
    PR_EMS_AB_ORIGINAL_DISPLAY_TABLE_MSDOS = &H81040102L
    PR_EMS_AB_OUTBOUND_HOST = &H818D0102L
    PR_EMS_AB_P_SELECTOR = &H81060102L
    PR_EMS_AB_P_SELECTOR_INBOUND = &H81070102L
    PR_EMS_AB_PER_MSG_DIALOG_DISPLAY_TABLE = &H81080102L
    PR_EMS_AB_PER_RECIP_DIALOG_DISPLAY_TABLE = &H81090102L
    PR_EMS_AB_PERIOD_REP_SYNC_TIMES = &H810A0102L
    PR_EMS_AB_POSTAL_ADDRESS = &H810C1102L
    PR_EMS_AB_QUOTA_NOTIFICATION_SCHEDULE = &H81110102L
    PR_EMS_AB_RAS_PASSWORD = &H81AE0102L
    PR_EMS_AB_REGISTERED_ADDRESS = &H81191102L
    PR_EMS_AB_REPLICATION_SIGNATURE = &H8C6E0102L
    PR_EMS_AB_ROOT_NEWSGROUPS_FOLDER_ID = &H81B20102L
    PR_EMS_AB_S_SELECTOR = &H812B0102L
    PR_EMS_AB_S_SELECTOR_INBOUND = &H812C0102L
    PR_EMS_AB_SEARCH_GUIDE = &H812E1102L
    PR_EMS_AB_SECURITY_POLICY = &H8C471102L
    PR_EMS_AB_SECURITY_PROTOCOL = &H80371102L
    PR_EMS_AB_SITE_FOLDER_GUID = &H81660102L
    PR_EMS_AB_SUPPORTED_ALGORITHMS = &H8C550102L
    PR_EMS_AB_SUPPORTED_APPLICATION_CONTEXT = &H813D1102L
    PR_EMS_AB_T_SELECTOR = &H81400102L
    PR_EMS_AB_T_SELECTOR_INBOUND = &H81410102L
    ''' <summary>
    ''' PR_EMS_AB_TAGGED_X509_CERT and PR_EMS_AB_X509_CERT both equal &amp;H8C6A1102L, a
    ''' multi-valued binary tag.
    ''' </summary>
    PR_EMS_AB_TAGGED_X509_CERT = &H8C6A1102L
    PR_EMS_AB_TELETEX_TERMINAL_IDENTIFIER = &H81431102L
    PR_EMS_AB_UNMERGED_ATTRIBUTES = &H8C6F1102L
    PR_EMS_AB_USER_PASSWORD = &H81531102L
    PR_EMS_AB_VIEW_DEFINITION = &H8C1B1102L
    PR_EMS_AB_VOICE_MAIL_FLAGS = &H8C401102L
    PR_EMS_AB_VOICE_MAIL_RECORDED_NAME = &H8C3E0102L
    PR_EMS_AB_VOICE_MAIL_SYSTEM_GUID = &H8C3B0102L
    PR_EMS_AB_X25_CALL_USER_DATA_INCOMING = &H81590102L
    PR_EMS_AB_X25_CALL_USER_DATA_OUTGOING = &H815A0102L
    PR_EMS_AB_X25_FACILITIES_DATA_INCOMING = &H815B0102L
    PR_EMS_AB_X25_FACILITIES_DATA_OUTGOING = &H815C0102L
    PR_EMS_AB_X25_LEASED_LINE_PORT = &H815D0102L
    PR_EMS_AB_X400_ATTACHMENT_TYPE = &H81600102L
    PR_EMS_AB_X500_ACCESS_CONTROL_LIST = &H81620102L
    PR_EMS_AB_X509_CERT = &H8C6A1102L
    PR_EXSMTP_XEXCH50_RESERVED2 = &H406F0102
    PR_EXTENDED_ACL_DATA = &H3FFE0102
    PR_EXTENDED_FOLDER_FLAGS = &H36DA0102
    PR_EXTENDED_RULE_ACTIONS = &H0E990102
    PR_EXTENDED_RULE_CONDITION = &H0E9A0102
    PR_FAV_DEL_SUBS = &H7D080102
    PR_FAV_GUID_MAP = &H7D050102
    PR_FAV_KNOWN_DELS_OLD = &H7D060102
    PR_FAV_KNOWN_SUBS = &H7D040102
    PR_FAV_PARENT_SOURCE_KEY = &H7D020102
    PR_FAV_PUBLIC_SOURCE_KEY = &H7C020102
    ''' <summary>
    ''' PR_FID_MID, PR_FID_VID and ptagFidVidGlobal are one value, &amp;H664C0102, so none of them
    ''' can be told apart at run time.
    ''' </summary>
    PR_FID_MID = &H664C0102
    PR_FID_VID = &H664C0102
    PR_FILTERING_HOOKS = &H3D080102
    PR_FOLDER_WEBVIEWINFO = &H36DF0102
    PR_FOLDER_XVIEWINFO_E = &H36E00102
    PR_FOREIGN_ID = &H66670102
    PR_FOREIGN_REPORT_ID = &H66680102
    PR_FOREIGN_SUBJECT_ID = &H66690102
    PR_FREEBUSY_ALL_EVENTS = &H68501102
    PR_FREEBUSY_BUSY_EVENTS = &H68541102
    PR_FREEBUSY_OOF_EVENTS = &H68561102
    PR_FREEBUSY_TENTATIVE_EVENTS = &H68521102
    PR_GET_PROPS_EXCLUDE_PROP_ID_LIST = &H667E0102
    PR_HTML = &H10130102
    PR_ICON = &H0FFD0102
    PR_ICS_CHANGE_KEY = &H66550102
    PR_ICS_STREAM = &H71030102
    PR_IDENTITY_SEARCH_KEY = &H3E050102
    PR_IFS_INTERNAL_DATA = &H10C80102
    PR_IMPLIED_RESTRICTIONS = &H667F1102
    PR_INSTANCE_KEY = &H0FF60102
    PR_INTERNAL_POST_REPLY = &H3FD50102
    PR_INTERNAL_TRACE_INFO = &H666A0102
    PR_INTERNET_BODY_STRUCTURE = &H66200102
    PR_INTERNET_BODYPART_CONTENT = &H662E0102
    PR_INTERNET_CONTENT = &H66590102
    PR_INTERNET_FREE_DOC_INFO = &H67200102
    PR_INTERNET_MESSAGE_INFO = &H66C70102
    PR_INTERNET_PARSE_STATE = &H66C60102
    PR_INTERNET_SENT_REPRESENTING_NAME = &H40690102
    PR_INTERNET_SUBJECT = &H40680102
    PR_IPM_ID = &H00180102
    PR_IPM_OUTBOX_SEARCH_KEY = &H34110102
    PR_IPM_SENTMAIL_SEARCH_KEY = &H34130102
    PR_IPM_SUBTREE_SEARCH_KEY = &H34100102
    PR_IPM_WASTEBASKET_SEARCH_KEY = &H34120102
    PR_JOURNAL_RECIPIENT_LIST = &H406C0102
    PR_LAST_CN_BROADCAST = &H66E70102
    PR_LAST_CONFLICT = &H3FC90102
    PR_LAST_MODIFIER_SID = &H0E590102
    PR_LAST_SHORT_CN_BROADCAST = &H66F40102
    PR_LOCAL_N_ADDRESS = &H3DD80102
    PR_LOCAL_P_SELECTOR = &H3DD50102
    PR_LOCAL_S_SELECTOR = &H3DD60102
    PR_LOCAL_T_SELECTOR = &H3DD70102
    PR_LOCK_ENLISTMENT_CONTEXT = &H38040102
    PR_LOCK_GLID = &H380B0102
    PR_LOCK_TRANSIENT_ID = &H38070102
    PR_LTID = &H67580102
    PR_MAILBOX_NAME = &H3DE10102
    PR_MAPPING_SIGNATURE = &H0FF80102
    PR_MDB_PROVIDER = &H34140102
    PR_MERGE_MIDSET_DELETED = &H0E7A0102
    PR_MESSAGE_BIFINFO = &H406A0102
    PR_MESSAGE_DELIVERY_ID = &H001B0102
    PR_MESSAGE_SECURITY_LABEL = &H1E0102
    ''' <summary>
    ''' &amp;H470102 is the ID &amp;H0047 with the binary type. PR_MTS_ID, PR_MTS_REPORT_ID,
    ''' ptagMessageSubmissionId, ptagMTSID and ptagMTSReportId carry the same number, six names in
    ''' all.
    ''' </summary>
    PR_MESSAGE_SUBMISSION_ID = &H470102
    PR_MESSAGE_SUBMISSION_ID_FROM_CLIENT = &H402C0102
    PR_MESSAGE_TOKEN = &H0C030102
    PR_MFI_CERTIFICATE = &H3DF20102
    ''' <summary>
    ''' Names that read as a pair across the two families do not always hold the same number.
    ''' PR_MIDSET_DELETED is &amp;H66F80102, while ptagMidsetDeleted is &amp;H67920102. Mapping
    ''' between the families must go by value, not by similar spelling.
    ''' </summary>
    PR_MIDSET_DELETED = &H66F80102
    PR_MINI_ICON = &H0FFC0102
    PR_MM_EXEMPTED_ADDRESSES = &H70150102
    PR_MS_PROVIDER_UID = &H3DDF0102
    PR_MSG_FOLDER_TEMPLATE_RES_7 = &H67160102
    PR_MSG_FOLDER_TEMPLATE_RES_8 = &H67170102
    PR_MSG_FOLDER_TEMPLATE_RES_9 = &H67180102
    PR_MSGTRACKING_ORG_GUID = &H406B0102
    PR_MTS_ID = &H470102
    PR_MTS_REPORT_ID = &H470102
    PR_MTS_SUBJECT_ID = &H66630102
    PR_NEW_FX_FOLDER = &H40110102
    PR_NEWSFEED_INFO = &H66A60102
    PR_NON_XMT_SECURITY_ROLE_1 = &H0E7C0102
    PR_NON_XMT_SECURITY_ROLE_2 = &H0E7D0102
    PR_NON_XMT_SECURITY_ROLE_3 = &H0E7E0102
    PR_NON_XMT_SECURITY_ROLE_4 = &H0E7F0102
    PR_NON_XMT_SECURITY_ROLE_5 = &H0E800102
    PR_NON_XMT_SECURITY_ROLE_6 = &H0E810102
    PR_NON_XMT_SECURITY_ROLE_7 = &H0E820102
    PR_NON_XMT_SECURITY_ROLE_8 = &H0E830102
    PR_NT_SECURITY_DESCRIPTOR = &H0E270102
    PR_OBSOLETED_IPMS = &H001F0102
    PR_OFFLINE_RETRIEVE_FILTER = &H67270102
    PR_OFFLINE_RETRIEVE_FILTER_VALUES = &H67280102
    PR_ORADDRESS = &H3DE20102
    PR_ORIGIN_CHECK = &H00270102
    PR_ORIGIN_ID = &H664D0102
    PR_ORIGINAL_AUTHOR_SEARCH_KEY = &H00560102
    PR_ORIGINAL_AUTHOR_SID = &H0E550102
    PR_ORIGINAL_EITS = &H00210102
    PR_ORIGINAL_SEARCH_KEY = &H3A140102
    PR_ORIGINAL_SENDER_SEARCH_KEY = &H005C0102
    PR_ORIGINAL_SENDER_SID = &H0E4F0102
    PR_ORIGINAL_SENT_REPRESENTING_SEARCH_KEY = &H005F0102
    PR_ORIGINAL_SENT_REPRESENTING_SID = &H0E500102
    PR_ORIGINALLY_INTENDED_RECIPIENT_NAME = &H00200102
    PR_ORIGINATING_MTA_CERTIFICATE = &H0E250102
    PR_ORIGINATOR_AND_DL_EXPANSION_HISTORY = &H10020102
    PR_ORIGINATOR_CERTIFICATE = &H00220102
    PR_ORIGINATOR_REQUESTED_ALTERNATE_RECIPIENT = &H0C090102
    PR_ORIGINATOR_RETURN_ADDRESS = &H00240102
    PR_ORIGINATOR_SEARCH_KEY = &H40610102
    PR_ORIGINATOR_SID = &H0E530102
    PR_OST_OSTID = &H7C040102
    PR_P1_CONTENT = &H11000102
    PR_P1_CONTENT_TYPE = &H11010102
    PR_P7_PASSWORD = &H3DE80102
    PR_PACKED_NAME_PROPS = &H361C0102
    PR_PARENT_KEY = &H00250102
    PR_PARENT_SOURCE_KEY = &H65E10102
    PR_PCL_EXPORT = &H675A0102
    PR_PERSONAL_FREEBUSY = &H686C0102
    PR_PF_CONTACTS_GUID = &H0E600102
    PR_PF_PROXY = &H671D0102
    PR_PF_REPLICA_MDB = &H406D0102
    PR_PHYSICAL_FORWARDING_ADDRESS = &H0C0D0102
    PR_PHYSICAL_RENDITION_ATTRIBUTES = &H0C100102
    PR_PKM_INTERNAL_DATA = &H3F940102
    PR_PKM_LAST_UNAPPROVED_VID = &H3F910102
    PR_POST_FOLDER_ENTRIES = &H103B0102
    PR_POST_REPLY_FOLDER_ENTRIES = &H103D0102
    PR_PREDECESSOR_CHANGE_LIST = &H65E30102
    PR_PRIMARY_CAPABILITY = &H39040102
    PR_PROFILE_ADDR_INFO = &H66870102
    PR_PROFILE_OFFLINE_INFO = &H66110102
    PR_PROFILE_OPTIONS_DATA = &H66890102
    ''' <summary>
    ''' &amp;H67F00102 is shared with ptagACLMemberCreate, ptagOFListDiscACL and ptagPropNameGuid,
    ''' four names in all.
    ''' </summary>
    PR_PROFILE_SECURE_MAILBOX = &H67F00102
    ''' <summary>
    ''' PR_PROFILE_SERVER_FULL_VERSION equals PR_ADDRESS_BOOK_ENTRYID and ptagAddressBookEntryId at
    ''' &amp;H663B0102. A value-to-name lookup on this number can return any of the three.
    ''' </summary>
    PR_PROFILE_SERVER_FULL_VERSION = &H663B0102
    PR_PROMOTE_PROP_ID_LIST = &H666B0102
    PR_PROOF_OF_DELIVERY = &H0C110102
    PR_PROOF_OF_SUBMISSION = &H0E260102
    PR_PROVIDER_ITEMID = &H0EA30102
    PR_PROVIDER_PARENT_ITEMID = &H0EA40102
    PR_PROVIDER_UID = &H300C0102
    PR_RAS_DATA = &H01370102
    PR_RCVD_REPRESENTING_SEARCH_KEY = &H00520102
    PR_RCVD_REPRESENTING_SID = &H0E570102
    PR_READ_RECEIPT_SEARCH_KEY = &H00530102
    PR_READ_RECEIPT_SID = &H0E510102
    PR_RECEIVED_BY_SEARCH_KEY = &H00510102
    PR_RECEIVED_BY_SID = &H0E560102
    PR_RECIPIENT_CERTIFICATE = &H0C130102
    PR_RECIPIENT_DATA_EXTERNAL = &H3FB00102
    PR_RECORD_KEY = &H0FF90102
    PR_REDIRECTION_HISTORY = &H002C0102
    PR_RELATED_IPMS = &H002D0102
    PR_REMOTE_P_SELECTOR = &H3DD90102
    PR_REMOTE_S_SELECTOR = &H3DDA0102
    PR_REMOTE_SERVER = &H3DE90102
    PR_REMOTE_T_SELECTOR = &H3DDB0102
    PR_REPL_CHANGES = &H3FD20102
    PR_REPL_HEADER = &H3FD00102
    PR_REPL_RGM = &H3FD30102
    PR_REPL_STATUS = &H3FD10102
    PR_REPLICA_LIST = &H66980102
    PR_REPLICATION_SCHEDULE = &H66910102
    PR_REPLY_RECIPIENT_ENTRIES = &H4F0102
    PR_REPLY_TEMPLATE_ID = &H65C20102
    PR_REPORT_DESTINATION_SEARCH_KEY = &H40640102
    PR_REPORT_DESTINATION_SID = &H0E540102
    PR_REPORT_SEARCH_KEY = &H00540102
    PR_REPORT_SID = &H0E520102
    PR_REPORT_TAG = &H00310102
    PR_REPORTING_DL_NAME = &H10030102
    PR_REPORTING_MTA_CERTIFICATE = &H10040102
    PR_RESERVE_RANGE_OF_IDS = &H0E7B0102
    PR_RMI = &H3FD40102
    PR_RMQ_STATUS = &H66EE0102
    PR_RTF_COMPRESSED = &H10090102
    PR_RULE_IDS = &H66750102
    PR_RULE_MSG_ACTIONS = &H65EF0102
    PR_RULE_MSG_CONDITION = &H65F00102
    PR_RULE_MSG_PROVIDER_DATA = &H65EE0102
    PR_RULE_PROVIDER_DATA = &H66840102
    PR_RULE_TRIGGER_HISTORY = &H3FF20102
    PR_RULES_DATA = &H3FE10102
    PR_SCRIPT_LAST_MOD_BY = &H71090102
    PR_SEARCH_KEY = &H300B0102
    PR_SECURE_CONNECTIONS = &H01710102
    PR_SENDER_SEARCH_KEY = &HC1D0102
    PR_SENDER_SID = &H0E4D0102
    PR_SENT_REPRESENTING_SEARCH_KEY = &H003B0102
    PR_SENT_REPRESENTING_SID = &H0E4E0102
    PR_SERVICE_EXTRA_UIDS = &H3D0D0102
    PR_SERVICE_UID = &H3D0C0102
    PR_SERVICES = &H3D0E0102
    PR_SHORT_BACKFILL_ID = &H66F70102
    PR_SHORT_CN_MAX = &H66F60102
    PR_SHORT_CN_MIN = &H66F50102
    PR_SHORT_CNSET = &H66F20102
    PR_SHORT_CNSET_FAI = &H66F30102
    PR_SHORT_MIDSET_DELETED = &H66F90102
    PR_SMTP_TEMP_TBL_DATA = &H10C00102
    PR_SMTP_TEMP_TBL_DATA_3 = &H10C20102
    PR_SOURCE_KEY = &H65E00102
    PR_STORE_PROVIDERS = &H3D000102
    PR_STORE_RECORD_KEY = &H0FFA0102
    PR_SUBJECT_IPM = &H00380102
    PR_SUBJECT_TRACE_INFO = &H66610102
    PR_SYNCEVENT_SUPPRESS_GUID = &H38800102
    PR_TEMPLATEID = &H39020102
    PR_TEST_LINE_SPEED = &H662B0102
    PR_TNEF_CORRELATION_KEY = &H7F0102
    PR_TNEF_WORK_STREAM = &H7CD90102
    PR_TRACE_INFO = &H66600102
    PR_TRANSPORT_MMP_INFO = &H406E0102
    PR_TRANSPORT_PROVIDERS = &H3D020102
    PR_URL_DATA = &H66350102
    PR_URL_MIME = &H66340102
    PR_URL_MIME_BODY = &H66330102
    PR_URL_MIME_HEADER = &H66320102
    ''' <summary>
    ''' PR_URL_VIEW has the same value, &amp;H66360102, as PR_SYS_CONFIG_FOLDER_ENTRYID and
    ''' ptagSysConfigFolder.
    ''' </summary>
    PR_URL_VIEW = &H66360102
    PR_USER_CERTIFICATE = &H3A220102
    PR_USER_GUID = &H67070102
    PR_USER_SID = &H67830102
    PR_USER_X509_CERTIFICATE = &H3A701102
    PR_VD_BINARY = &H70010102
    PR_VD_LINK_TO = &H70040102
    PR_VD_VIEW_FOLDER = &H70050102
    PR_VERSION_OP_DATA = &H3F860102
    PR_WIN32_SECURITY_DESCRIPTOR = &H3D220102
    PR_X400_CONTENT_TYPE = &H003C0102
    PR_XMT_SECURITY_ROLE_1 = &H3D250102
    PR_XMT_SECURITY_ROLE_2 = &H3D260102
    PR_XMT_SECURITY_ROLE_3 = &H3D270102
    PR_XMT_SECURITY_ROLE_4 = &H3D280102
    PR_XMT_SECURITY_ROLE_5 = &H3D290102
    PR_XMT_SECURITY_ROLE_6 = &H3D2A0102
    PR_XMT_SECURITY_ROLE_7 = &H3D2B0102
    PR_XMT_SECURITY_ROLE_8 = &H3D2C0102
    PR_XORG_TRANSPORT_MMP_INFO = &H40780102
    ''' <summary>
    ''' The ptag family starts here. Many of its members repeat a PR_ value exactly, as ptagACLData
    ''' does with PR_ACL_DATA at &amp;H3FE00102, so a value from either family compares equal to its
    ''' counterpart. Others have no PR_ twin. ptagACLID, for instance, shares &amp;H677D0102 only
    ''' with ptagNewsfeedsSeen.
    ''' </summary>
    ptagACLData = &H3FE00102
    ptagACLID = &H677D0102
    ptagACLListData = &H67CA0102
    ptagACLMemberCreate = &H67F00102
    ptagACLMemberData = &H67CD0102
    ptagACLMemberMentioned = &H67F10102
    ptagACLMemberVisible = &H67EE0102
    ptagActiveUserEntryId = &H66520102
    ptagAddressBookEntryId = &H663B0102
    ptagAdminNTSD = &H3D210102
    ptagAMID = &H67CC0102
    ptagAQContext = &H680A0102
    ptagArticleIndexFolder = &H668A0102
    ptagAttachDataBin = &H37010102
    ptagAttachProptagArray = &H67C00102
    ptagAttachRendering = &H37090102
    ptagAttachVirusScanInfo = &H0E960102
    ptagBackfill = &H67D80102
    ptagBilateralInfo = &H3FDC0102
    ptagCatalog = &H0E5B0102
    ptagCategColumns = &H678B0102
    ptagCategFIDs = &H678A0102
    ptagCategVisibleIDs = &H678C0102
    ptagCDODeferredDelete = &H36240102
    ptagCDODeferredModify = &H36250102
    ptagCDOExpansionStatus = &H36200102
    ptagCDOExpTable = &H36220102
    ptagCDOFBCMonth1 = &H36280102
    ptagCDOFBCMonth10 = &H36310102
    ptagCDOFBCMonth11 = &H36320102
    ptagCDOFBCMonth12 = &H36330102
    ptagCDOFBCMonth13 = &H36340102
    ptagCDOFBCMonth14 = &H36350102
    ptagCDOFBCMonth15 = &H36360102
    ptagCDOFBCMonth16 = &H36370102
    ptagCDOFBCMonth17 = &H36380102
    ptagCDOFBCMonth18 = &H36390102
    ptagCDOFBCMonth19 = &H363A0102
    ptagCDOFBCMonth2 = &H36290102
    ptagCDOFBCMonth20 = &H363B0102
    ptagCDOFBCMonth21 = &H363C0102
    ptagCDOFBCMonth22 = &H363D0102
    ptagCDOFBCMonth23 = &H363E0102
    ptagCDOFBCMonth24 = &H363F0102
    ptagCDOFBCMonth3 = &H362A0102
    ptagCDOFBCMonth4 = &H362B0102
    ptagCDOFBCMonth5 = &H362C0102
    ptagCDOFBCMonth6 = &H362D0102
    ptagCDOFBCMonth7 = &H362E0102
    ptagCDOFBCMonth8 = &H362F0102
    ptagCDOFBCMonth9 = &H36300102
    ptagCDOFBCMonthes = &H36260102
    ptagCDOFBCReserved = &H36270102
    ptagCDOOORTable = &H36230102
    ptagCDORMTable = &H36210102
    ptagClientActions = &H66450102
    ptagCnExport = &H67590102
    ptagCnLastSent = &H67D90102
    ptagCnlMaxExpired = &H67970102
    ptagCnMvExport = &H675B0102
    ''' <summary>
    ''' ptagCnsetBackfill and ptagCnsetSeen both equal &amp;H67960102. ptagCnsetBackfillFAI and
    ''' ptagCnsetSeenFAI both equal &amp;H67DA0102.
    ''' </summary>
    ptagCnsetBackfill = &H67960102
    ptagCnsetBackfillFAI = &H67DA0102
    ptagCnsetIn = &H67940102
    ptagCnsetRead = &H67D20102
    ptagCnsetSeen = &H67960102
    ptagCnsetSeenFAI = &H67DA0102
    ptagConflictEntryId = &H3FF00102
    ptagConflictMsgKey = &H3FCA0102
    ptagContentCorrelator = &H00070102
    ptagContentSearchKey = &H66660102
    ptagConversationIndex = &H710102
    ptagConversationKey = &H000B0102
    ptagCreatorCAI = &H67BD0102
    ptagCreatorEntryId = &H3FF90102
    ptagCreatorGuid = &H0E4B0102
    ptagCreatorSid = &H0E580102
    ptagCreatorToken = &H67830102
    ptagDamOrgMsgEntryId = &H66460102
    ptagDamOrgMsgGidSvrEID = &H36420102
    ptagDamOrigMsgSvrEID = &H65C10102
    ptagDamStoreEntryId = &H65C00102
    ptagDavNTSD = &HE840102
    ptagDefaultViewEntryId = &H36160102
    ''' <summary>
    ''' ptagDNmdb and ptagGUIDmdb share &amp;H67E00102.
    ''' </summary>
    ptagDNmdb = &H67E00102
    ''' <summary>
    ''' ptagDomain and ptagMidsetDeletedRules share &amp;H67680102.
    ''' </summary>
    ptagDomain = &H67680102
    ptagEformsRegistryFolder = &H66210102
    ptagEntryId = &HFFF0102
    ''' <summary>
    ''' &amp;H68070102 is the value of ptagEventCounter, ptagEventWMEventCounter and ptagUnlockMsg.
    ''' </summary>
    ptagEventCounter = &H68070102
    ptagEventData = &H67C80102
    ptagEventFidRoot = &H68120102
    ''' <summary>
    ''' Five members hold &amp;H676A0102: ptagEventMailboxGuid, ptagEventWMMailboxDSGuid, ptagGUID,
    ''' ptagMdbDsGuid and ptagUserGUID.
    ''' </summary>
    ptagEventMailboxGuid = &H676A0102
    ptagEventsRootFolder = &H667A0102
    ptagEventWMConsumerGuid = &H68160102
    ptagEventWMEventCounter = &H68070102
    ptagEventWMMailboxDSGuid = &H676A0102
    ptagExtendedACLData = &H3FFE0102
    ptagFAIMsgFolderPropTagArray = &H67FF0102
    ptagFIDC = &H67660102
    ptagFIDMIDBlob = &H67850102
    ptagFidVidGlobal = &H664C0102
    ptagFolderCDN = &H678D0102
    ptagFolderMessages = &H67E60102
    ptagFolderProps = &H67E40102
    ptagFolderPropTagArray = &H677E0102
    ptagFreeBusyNTSD = &H0F000102
    ptagGBID = &H3F8C0102
    ptagGDefVID = &H3F960102
    ptagGDID = &H3F8A0102
    ptagGetPropsExcludePropIdList = &H667E0102
    ptagGLID = &H380B0102
    ''' <summary>
    ''' &amp;H67610102 is the value of five members: ptagGlobalCounter, ptagReplicaListR, ptagRte,
    ''' ptagSenderMdbGuid and ptagSortOrder. ptagGlobalGUID and ptagGlobalPerUserGUID likewise equal
    ''' ptagReplicaListRC and ptagReplicaListRGUB.
    ''' </summary>
    ptagGlobalCounter = &H67610102
    ptagGlobalGUID = &H67620102
    ptagGlobalPerUserGUID = &H67630102
    ptagGUID = &H676A0102
    ptagGUIDmdb = &H67E00102
    ptagGVID = &H3F890102
    ptagHtml = &H10130102
    ptagIcon = &H0FFD0102
    ptagICSChangeKey = &H66550102
    ptagICSGid = &H3D2E0102
    ptagIdentityEntryId = &H3E010102
    ptagIdentitySearchKey = &H3E050102
    ptagIdsetDeleted = &H67E50102
    ptagIdsetRead = &H402D0102
    ptagIdsetUnread = &H402E0102
    ptagIFSInternalData = &H10C80102
    ptagImapCachedBodystructure = &H676D0102
    ptagImapCachedEnvelope = &H676C0102
    ptagImapCachedMsgsize = &H10F00102
    ''' <summary>
    ''' ptagImpliedRestrictions uses the multi-valued low word &amp;H1102 and equals
    ''' PR_IMPLIED_RESTRICTIONS.
    ''' </summary>
    ptagImpliedRestrictions = &H667F1102
    ptagIncrSyncGroupInfo = &H407B0102
    ptagInetNewsgroupsBinary = &H10360102
    ptagInstanceID = &H67B00102
    ptagInstanceKey = &HFF60102
    ptagInternalPostReply = &H3FD50102
    ptagInternetContent = &H66590102
    ptagInternetFreeDocInfo = &H67200102
    ptagInternetMessageInfo = &H66C70102
    ptagInternetParseState = &H66C60102
    ptagInternetSentRepresentingName = &H40690102
    ptagInternetSubject = &H40680102
    ptagIntTraceInfo = &H666A0102
    ptagIPMCommonViewsFolder = &H35E60102
    ptagIPMDafFolder = &H661F0102
    ptagIPMFinderFolder = &H35E70102
    ptagIPMOutboxFolder = &H35E20102
    ptagIPMSentmailFolder = &H35E40102
    ptagIPMShortcutsFolder = &H66300102
    ptagIPMSubtreeFolder = &H35E00102
    ptagIPMViewsFolder = &H35E50102
    ptagIPMWastebasketFolder = &H35E30102
    ptagLastConflict = &H3FC90102
    ptagLastModifierCAI = &H67BE0102
    ptagLastModifierEntryId = &H3FFB0102
    ptagLastModifierGuid = &H0E4C0102
    ptagLastModifierSid = &H0E590102
    ptagLISRulesData = &H36400102
    ptagLISSD = &H65F90102
    ptagLocaleEformsRegistryFolder = &H66240102
    ptagLocallyDelivered = &H67450102
    ptagLocalRepCounter = &H67FC0102
    ptagLocalSiteAddrBookFolder = &H66260102
    ptagLocalSiteFreeBusyFolder = &H66250102
    ptagLocalXPostList = &H65FE0102
    ptagLocalXref = &H67860102
    ptagLockEnlistmentContext = &H38040102
    ptagLockTransientID = &H38070102
    ptagLongtermEntryId = &H66700102
    ptagLtid = &H67580102
    ptagMailboxDSGuid = &H67070102
    ptagMailboxOwnerEntryId = &H661B0102
    ptagMapiEntryIdGUID = &H676C0102
    ptagMappingSignature = &HFF80102
    ptagMasterInid = &H67760102
    ptagMdbDsGuid = &H676A0102
    ptagMdbDsGuidHistroyList = &H67750102
    ptagMdbProvider = &H34140102
    ptagMemberEntryId = &HFFF0102
    ptagMergeMidsetDeleted = &H0E7A0102
    ptagMessageSubmissionId = &H470102
    ptagMessageSubmissionIdFromClient = &H402C0102
    ptagMidsetDeleted = &H67920102
    ptagMidsetDeletedExport = &H675C0102
    ptagMidsetDeletedRules = &H67680102
    ptagMidsetExpired = &H67930102
    ptagMidsetExpiredExtended = &H68040102
    ptagMidsetTombstones = &H67980102
    ptagMiniIcon = &H0FFC0102
    ptagMoveToFolderEid = &H3FF40102
    ptagMoveToStoreEid = &H3FF30102
    ptagMsgAttachlist = &H67B30102
    ptagMsgFolderPropTagArray = &H677F0102
    ptagMsgFolderTemplateRes7 = &H67160102
    ptagMsgFolderTemplateRes8 = &H67170102
    ptagMsgFolderTemplateRes9 = &H67180102
    ptagMsgPropList = &H678F0102
    ptagMsgPropListFAI = &H67900102
    ptagMsgPropTagArray = &H67B20102
    ptagMsgRecipientData = &H67B40102
    ptagMTSID = &H470102
    ptagMTSInFolder = &H66280102
    ptagMTSOutFolder = &H66290102
    ptagMTSReportId = &H470102
    ptagMTSSubjectId = &H66630102
    ptagMvcnsetInConflict = &H67950102
    ptagNamedPropExpSrc = &H67F30102
    ptagNewFXFolder = &H40110102
    ptagNewsfeedAcl = &H66A60102
    ptagNewsfeedsSeen = &H677D0102
    ptagNewsgroupRootFolder = &H668C0102
    ptagNntpControlFolder = &H668B0102
    ptagNonIPMSubtreeFolder = &H66200102
    ptagNonXmtSecurityRole1 = &H0E7C0102
    ptagNonXmtSecurityRole2 = &H0E7D0102
    ptagNonXmtSecurityRole3 = &H0E7E0102
    ptagNonXmtSecurityRole4 = &H0E7F0102
    ptagNonXmtSecurityRole5 = &H0E800102
    ptagNonXmtSecurityRole6 = &H0E810102
    ptagNonXmtSecurityRole7 = &H0E820102
    ptagNonXmtSecurityRole8 = &H0E830102
    ptagNTSD = &H0E270102
    ptagNTUserSid = &H66A00102
    ptagOfflineAddrBookFolder = &H66230102
    ptagOFLData = &H680D0102
    ptagOFLIndex = &H680C0102
    ptagOFListDiscACL = &H67F00102
    ptagOFListGroup = &H67EE0102
    ptagOFListOwner = &H67EC0102
    ptagOFListSysACL = &H67F20102
    ptagOFLMasterID = &H68090102
    ptagOrgName = &H67F90102
    ptagOriginalAuthorCAI = &H67FA0102
    ptagOriginalAuthorEntryId = &H004C0102
    ptagOriginalAuthorGuid = &H0E480102
    ptagOriginalAuthorSearchKey = &H00560102
    ptagOriginalAuthorSid = &H0E550102
    ptagOriginalEntryId = &H3A120102
    ptagOriginallyIntendedRecip = &H10120102
    ptagOriginallyIntendedRecipName = &H00200102
    ptagOriginalSearchKey = &H3A140102
    ptagOriginalSenderCAI = &H67B70102
    ptagOriginalSenderEntryId = &H005B0102
    ptagOriginalSenderGuid = &H0E420102
    ptagOriginalSenderSearchKey = &H005C0102
    ptagOriginalSenderSid = &H0E4F0102
    ptagOriginalSentRepresentingCAI = &H67B80102
    ptagOriginalSentRepresentingEntryId = &H005E0102
    ptagOriginalSentRepresentingGuid = &H0E430102
    ptagOriginalSentRepresentingSearchKey = &H005F0102
    ptagOriginalSentRepresentingSid = &H0E500102
    ptagOriginatorCAI = &H67F80102
    ptagOriginatorEntryId = &H665E0102
    ptagOriginatorGuid = &H0E460102
    ptagOriginatorRequestedAlternateRecipient = &H0C090102
    ptagOriginatorSearchKey = &H40610102
    ptagOriginatorSid = &H0E530102
    ptagOriginId = &H664D0102
    ptagOwnStoreEntryId = &H3E060102
    ptagP1Content = &H11000102
    ptagP1ContentType = &H11010102
    ptagPackedNamedProps = &H361C0102
    ptagParentEntryId = &HE090102
    ptagParentKey = &H00250102
    ptagParentXfid = &H65E10102
    ptagPcl = &H67A50102
    ptagPclExport = &H675A0102
    ptagPerInstanceExpiryInfo = &H678D0102
    ptagPFContactsGuid = &H0E600102
    ptagPFProxy = &H671D0102
    ptagPKMInternalData = &H3F940102
    ptagPKMLastUnapprovedVID = &H3F910102
    ptagPop3Last = &H67540102
    ptagPostReplyFolderEntries = &H103D0102
    ptagProfileAddrInfo = &H66870102
    ptagProfileOptionsData = &H66890102
    ptagPromotePropIdList = &H666B0102
    ptagPropGroupMappings = &H67340102
    ptagPropNameGuid = &H67F00102
    ptagProvisionedFolderGuid = &H672E0102
    ptagRcvdByCAI = &H67B90102
    ptagRcvdByEntryId = &H003F0102
    ptagRcvdByGuid = &H0E490102
    ptagRcvdBySearchKey = &H00510102
    ptagRcvdBySid = &H0E560102
    ptagRcvdRepresentingCAI = &H67BA0102
    ptagRcvdRepresentingEntryId = &H00430102
    ptagRcvdRepresentingGuid = &H0E4A0102
    ptagRcvdRepresentingSearchKey = &H00520102
    ptagRcvdRepresentingSid = &H0E570102
    ptagReadCnNew = &H67FE0102
    ptagReadReceiptCAI = &H67BB0102
    ptagReadReceiptEntryId = &H00460102
    ptagReadReceiptGuid = &H0E440102
    ptagReadReceiptSearchKey = &H00530102
    ptagReadReceiptSid = &H0E510102
    ptagRecipientCAI = &H0E5A0102
    ptagRecipientDataExternal = &H3FB00102
    ptagRecordKey = &HFF90102
    ptagRecursiveSearchFIDs = &H67860102
    ptagRenPropTagArray = &H67810102
    ptagReplChanges = &H3FD20102
    ptagReplHeader = &H3FD00102
    ptagReplHeaderTwo = &H3FC00102
    ptagReplicaChangeNumber = &H3FC80102
    ptagReplicaGuid = &H67D00102
    ptagReplicaList = &H66980102
    ptagReplicaListR = &H67610102
    ptagReplicaListRC = &H67620102
    ''' <summary>
    ''' ptagReplicaListRCGUB shares &amp;H67600102 with ptagRsd. Each of its neighbouring
    ''' ptagReplicaList members also shares its value with at least one other member.
    ''' </summary>
    ptagReplicaListRCGUB = &H67600102
    ptagReplicaListRGUB = &H67630102
    ptagReplicationTib = &H66910102
    ptagReplPrivate = &H3FC90102
    ptagReplReserved1 = &H3FF00102
    ptagReplRgm = &H3FD30102
    ptagReplSearchFolderProps = &H3FC70102
    ''' <summary>
    ''' ptagReplServerInfo, ptagConversationIndex and PR_CONVERSATION_INDEX are all &amp;H710102.
    ''' </summary>
    ptagReplServerInfo = &H710102
    ptagReplStatus = &H3FD10102
    ptagReplyRecipientEntries = &H4F0102
    ptagReplyTemplateId = &H65C20102
    ptagReportCAI = &H67BC0102
    ptagReportDestEntryId = &H66650102
    ''' <summary>
    ''' ptagReportDestinationCAI shares &amp;H67F90102 with ptagOrgName. ptagOriginalAuthorCAI
    ''' shares &amp;H67FA0102 with ptagSiteName.
    ''' </summary>
    ptagReportDestinationCAI = &H67F90102
    ptagReportDestinationEntryId = &H66650102
    ptagReportDestinationGuid = &H0E470102
    ptagReportDestinationSearchKey = &H40640102
    ptagReportDestinationSid = &H0E540102
    ptagReportEntryId = &H00450102
    ptagReportGuid = &H0E450102
    ptagReportingDLName = &H10030102
    ptagReportSearchKey = &H00540102
    ptagReportSid = &H0E520102
    ptagReportTag = &H00310102
    ptagReserveRangeOfIds = &H0E7B0102
    ptagRgszDNResponders = &H67EB0102
    ptagRmi = &H3FD40102
    ptagRsd = &H67600102
    ptagRte = &H67610102
    ptagRTFCompressed = &H10090102
    ptagRuleFolderEntryId = &H66510102
    ptagRuleFolderGidSvrEID = &H36430102
    ptagRuleIds = &H66750102
    ptagRuleMsgActions = &H65EF0102
    ptagRuleMsgActionsOld = &H66800102
    ptagRuleMsgCondition = &H65F00102
    ptagRuleMsgConditionOld = &H66790102
    ptagRuleMsgProviderData = &H65EE0102
    ptagRuleProviderData = &H66840102
    ptagRulesData = &H3FE10102
    ptagRuleTriggerHistory = &H3FF20102
    ptagScheduleFolder = &H661E0102
    ptagScopeFIDs = &H67120102
    ptagSearchBacklinks = &H67870102
    ptagSearchedFIDs = &H67C50102
    ptagSearchFIDs = &H67850102
    ptagSearchGUID = &H67CE0102
    ptagSearchKey = &H300B0102
    ptagSearchRestriction = &H67840102
    ptagSecondUpgradeList = &H67D30102
    ptagSenderCAI = &H67B50102
    ptagSenderEntryId = &H0C190102
    ptagSenderGuid = &H0E400102
    ptagSenderMdbGuid = &H67610102
    ptagSenderReplid = &H67E70102
    ptagSenderSearchKey = &HC1D0102
    ptagSenderSid = &H0E4D0102
    ptagSentMailEntryId = &H0E0A0102
    ptagSentMailSvrEIDBin = &H65F70102
    ptagSentRepresentingCAI = &H67B60102
    ptagSentRepresentingEntryId = &H410102
    ptagSentRepresentingGuid = &H0E410102
    ptagSentRepresentingSearchKey = &H003B0102
    ptagSentRepresentingSid = &H0E4E0102
    ''' <summary>
    ''' ptagServerName shares &amp;H67FF0102 with ptagFAIMsgFolderPropTagArray.
    ''' </summary>
    ptagServerName = &H67FF0102
    ptagSiteName = &H67FA0102
    ptagSMTPTempTblData = &H10C00102
    ptagSMTPTempTblData3 = &H10C20102
    ptagSoftDeletes = &H40210102
    ptagSortOrder = &H67610102
    ptagSourceEntryId = &H67A80102
    ptagSplusFreeBusyFolder = &H66220102
    ptagSRCHID = &H67C30102
    ptagSRD = &H3FC80102
    ptagStoreEntryId = &HFFB0102
    ptagStoreRecordKey = &HFFA0102
    ptagSubjectTraceInfo = &H66610102
    ptagSyncEventSuppressGuid = &H38800102
    ptagSysConfigFolder = &H66360102
    ptagTargetEntryId = &H30100102
    ptagTestLineSpeed = &H662B0102
    ''' <summary>
    ''' ptagTibArray and ptagUpgradeList both hold &amp;H67DB0102.
    ''' </summary>
    ptagTibArray = &H67DB0102
    ptagTraceInfo = &H66600102
    ptagUnlockMsg = &H68070102
    ptagUpgradeList = &H67DB0102
    ptagUserCertificate = &H3A220102
    ptagUserConfigurationDictionary = &H7C070102
    ptagUserConfigurationStream = &H7C090102
    ptagUserConfigurationXmlStream = &H7C080102
    ptagUserEntryId = &H66190102
    ptagUserGUID = &H676A0102
    ptagUserSid = &H67830102
    ptagVersionOpData = &H3F860102
    ptagVirusScannerStamp = &H0E960102
    ptagWin32NTSD = &H3D220102
    ''' <summary>
    ''' ptagXcn equals PR_CHANGE_KEY at &amp;H65E20102. ptagXpcl below equals
    ''' PR_PREDECESSOR_CHANGE_LIST at &amp;H65E30102.
    ''' </summary>
    ptagXcn = &H65E20102
    ''' <summary>
    ''' ptagXfid and ptagXmid are the same value, &amp;H65E00102, which is also PR_SOURCE_KEY.
    ''' </summary>
    ptagXfid = &H65E00102
    ptagXmid = &H65E00102
    ptagXmtSecurityRole1 = &H3D250102
    ptagXmtSecurityRole2 = &H3D260102
    ptagXmtSecurityRole3 = &H3D270102
    ptagXmtSecurityRole4 = &H3D280102
    ptagXmtSecurityRole5 = &H3D290102
    ptagXmtSecurityRole6 = &H3D2A0102
    ptagXmtSecurityRole7 = &H3D2B0102
    ptagXmtSecurityRole8 = &H3D2C0102
    ptagXpcl = &H65E30102
    ptagXPostList = &H65F80102
    ''' <summary>
    ''' ptagXref shares &amp;H67850102 with ptagFIDMIDBlob and ptagSearchFIDs. ptagXrefString shares
    ''' &amp;H67860102 with ptagLocalXref and ptagRecursiveSearchFIDs.
    ''' </summary>
    ptagXref = &H67850102
    ptagXrefString = &H67860102
    ''' <summary>
    ''' A member added after this one without a value would get the previous value plus one,
    ''' &amp;H3F950103. Its low word would then no longer be a binary type. Every new member needs
    ''' its own explicit value.
    ''' </summary>
    ptagXVID = &H3F950102
End Enum
End Namespace
