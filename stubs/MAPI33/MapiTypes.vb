' Stand-in for the MAPI33 Extended-MAPI wrapper: property tags, error codes, property values, entry IDs,
' names, rows, sort orders, restrictions, rule actions and notifications, as the callers use them.
' Written from the calls in 012; the MAPI constants are the published MAPI ones.
Imports System.Runtime.Serialization

Namespace MAPI33

    ''' <summary>Property tags the callers name; any other tag value passes through as a number.</summary>
    Public Enum Tags As UInteger
        PR_ADDITIONAL_REN_ENTRYIDS = &H36D81102UI
        PR_ADDITIONAL_REN_ENTRYIDS_EX = &H36D90102UI
        PR_ADDRESS_BOOK_ENTRYID = &H663B0102UI
        PR_ADDRTYPE = &H3002001EUI
        PR_CHANGE_KEY = &H65E20102UI
        PR_COMMENT_W = &H3004001FUI
        PR_CONTENT_CORRELATOR = &H00070102UI
        PR_DISPLAY_NAME = &H3001001EUI
        PR_DISPLAY_NAME_A = &H3001001EUI
        PR_DISPLAY_NAME_W = &H3001001FUI
        PR_DISPLAY_TYPE = &H39000003UI
        PR_DISPLAY_TYPE_EX = &H39050003UI
        PR_EMAIL_ADDRESS = &H3003001EUI
        PR_ENTRYID = &H0FFF0102UI
        PR_FOLDER_TYPE = &H36010003UI
        PR_HEADER_FOLDER_ENTRYID = &H3E0A0102UI
        PR_HTML = &H10130102UI
        PR_ICON = &H0FFD0102UI
        PR_IMPORTANCE = &H00170003UI
        PR_INSTANCE_KEY = &H0FF60102UI
        PR_INTERNET_ARTICLE_NUMBER = &H0E230003UI
        PR_INTERNET_CPID = &H3FDE0003UI
        PR_LONGTERM_ENTRYID_FROM_TABLE = &H66700102UI
        PR_MAPPING_SIGNATURE = &H0FF80102UI
        PR_MDB_PROVIDER = &H34140102UI
        PR_MEMBER_ID = &H66710014UI
        PR_MEMBER_NAME = &H6672001EUI
        PR_MEMBER_RIGHTS = &H66730003UI
        PR_MESSAGE_CLASS = &H001A001EUI
        PR_MESSAGE_CLASS_W = &H001A001FUI
        PR_MESSAGE_FLAGS = &H0E070003UI
        PR_MESSAGE_SIZE = &H0E080003UI
        PR_MESSAGE_SIZE_EXTENDED = &H0E080014UI
        PR_NT_SECURITY_DESCRIPTOR = &H0E270102UI
        PR_OBJECT_TYPE = &H0FFE0003UI
        PR_PARENT_ENTRYID = &H0E090102UI
        PR_PRIORITY = &H00260003UI
        PR_PROFILE_MAILBOX = &H660B001EUI
        PR_PROFILE_NAME_A = &H3D12001EUI
        PR_PROVIDER_UID = &H300C0102UI
        PR_RCVD_REPRESENTING_ADDRTYPE_W = &H0077001FUI
        PR_RCVD_REPRESENTING_EMAIL_ADDRESS_W = &H0078001FUI
        PR_RCVD_REPRESENTING_ENTRYID = &H00430102UI
        PR_RCVD_REPRESENTING_NAME_W = &H0044001FUI
        PR_RCVD_REPRESENTING_SEARCH_KEY = &H00520102UI
        PR_RECEIVED_BY_ADDRTYPE_W = &H0075001FUI
        PR_RECEIVED_BY_EMAIL_ADDRESS_W = &H0076001FUI
        PR_RECEIVED_BY_ENTRYID = &H003F0102UI
        PR_RECEIVED_BY_NAME_W = &H0040001FUI
        PR_RECEIVED_BY_SEARCH_KEY = &H00510102UI
        PR_RECIPIENT_TYPE = &H0C150003UI
        PR_RECORD_KEY = &H0FF90102UI
        PR_RESOURCE_FLAGS = &H30090003UI
        PR_RESOURCE_TYPE = &H3E030003UI
        PR_RIGHTS = &H66390003UI
        PR_ROWID = &H30000003UI
        PR_RULE_ID = &H66740014UI
        PR_RULE_LEVEL = &H66830003UI
        PR_RULE_NAME = &H6682001EUI
        PR_RULE_PROVIDER = &H6681001EUI
        PR_RULE_PROVIDER_DATA = &H66840102UI
        PR_RULE_SEQUENCE = &H66760003UI
        PR_RULE_STATE = &H66770003UI
        PR_RULE_USER_FLAGS = &H66780003UI
        PR_SEARCH_KEY = &H300B0102UI
        PR_SENDER_ADDRTYPE_W = &H0C1E001FUI
        PR_SENDER_EMAIL_ADDRESS_W = &H0C1F001FUI
        PR_SENDER_ENTRYID = &H0C190102UI
        PR_SENDER_NAME_W = &H0C1A001FUI
        PR_SENDER_SEARCH_KEY = &H0C1D0102UI
        PR_SENT_REPRESENTING_ADDRTYPE_W = &H0064001FUI
        PR_SENT_REPRESENTING_EMAIL_ADDRESS_W = &H0065001FUI
        PR_SENT_REPRESENTING_ENTRYID = &H00410102UI
        PR_SENT_REPRESENTING_NAME_W = &H0042001FUI
        PR_SENT_REPRESENTING_SEARCH_KEY = &H003B0102UI
        PR_SERVICE_NAME = &H3D09001EUI
        PR_SERVICE_NAME_A = &H3D09001EUI
        PR_SERVICE_NAME_W = &H3D09001FUI
        PR_SERVICE_UID = &H3D0C0102UI
        PR_STORE_ENTRYID = &H0FFB0102UI
        PR_STORE_RECORD_KEY = &H0FFA0102UI
        PR_STORE_SUPPORT_MASK = &H340D0003UI
        PR_SUBJECT_W = &H0037001FUI
        PR_TRUST_SENDER = &H0E790003UI
        PR_SUBJECT = &H0037001EUI
        PR_BODY = &H1000001EUI
        PR_BODY_W = &H1000001FUI
        PR_ATTACH_NUM = &H0E210003UI
        PR_ATTACH_DATA_BIN = &H37010102UI
        PR_ATTACH_FILENAME = &H3704001EUI
        PR_ATTACH_LONG_FILENAME = &H3707001EUI
        PR_ATTACH_METHOD = &H37050003UI
        PR_PROVIDER_DISPLAY = &H3006001EUI
        PR_IPM_SUBTREE_ENTRYID = &H35E00102UI
        PR_CONTENT_COUNT = &H36020003UI
        PR_FOLDER_CHILD_COUNT = &H66380003UI
        PR_CONTAINER_CLASS = &H3613001EUI
        PR_MAILBOX_OWNER_ENTRYID = &H661B0102UI
        PR_ACL_TABLE = &H3FE0000DUI
        PR_RULES_TABLE = &H3FE1000DUI
        PR_RULE_ACTIONS = &H668000FEUI
        PR_RULE_CONDITION = &H667900FDUI
        PR_ASSOCIATED_SIZE = &H66B40003UI
        PR_CHANGE_NUMBER = &H67A40014UI
        PR_CREATION_TIME = &H30070040UI
        PR_LAST_MODIFICATION_TIME = &H30080040UI
        PR_LEGACY_EXCHANGE_DN = &H6783001EUI
        PR_MESSAGE_ATTACHMENT_COUNT = &H0E6A0003UI
        PR_MESSAGE_RECIPIENT_COUNT = &H0E6B0003UI
        PR_MESSAGE_DELIVERY_TIME = &H0E060040UI
        PR_PROVIDER_SUBMIT_TIME = &H00480040UI
        PR_DEFAULT_STORE = &H3400000BUI
        PR_SUBFOLDERS = &H360A000BUI
        PT_STRING8 = &H1EUI
        PT_UNICODE = &H1FUI
        MV_FLAG = &H1000UI
        PR_PROVIDER_DISPLAY_A = &H3006001EUI
        PR_PROVIDER_DISPLAY_W = &H3006001FUI
        PR_PROVIDER_DLL_NAME_A = &H300A001EUI
        PR_PROVIDER_DLL_NAME_W = &H300A001FUI
        PR_AB_PROVIDERS = &H3D010102UI
        PR_FILTERING_HOOKS = &H3D080102UI
        PR_IDENTITY_ENTRYID = &H3E010102UI
        PR_PROFILE_AUTH_PACKAGE = &H66190003UI
        PR_PROFILE_CONFIG_FLAGS = &H66010003UI
        PR_PROFILE_CONNECT_FLAGS = &H66040003UI
        PR_PROFILE_HOME_SERVER = &H6602001EUI
        PR_PROFILE_HOME_SERVER_ADDRS = &H6613101EUI
        PR_PROFILE_HOME_SERVER_DN = &H6612001EUI
        PR_PROFILE_OFFLINE_INFO = &H66110102UI
        PR_PROFILE_OFFLINE_STORE_PATH = &H6610001EUI
        PR_PROFILE_TRANSPORT_FLAGS = &H66050003UI
        PR_PROFILE_UI_STATE = &H66060003UI
        PR_PROFILE_UNRESOLVED_NAME = &H6607001EUI
        PR_PROFILE_UNRESOLVED_SERVER = &H6608001EUI
        PR_PROFILE_USER = &H6603001EUI
        PR_PROFILE_VERSION = &H66000003UI
        PR_SERVICES = &H3D0E0102UI
        PR_SERVICE_DLL_NAME = &H3D0A001EUI
        PR_SERVICE_ENTRY_NAME = &H3D0B001EUI
        PR_SERVICE_EXTRA_UIDS = &H3D0D0102UI
        PR_SERVICE_SUPPORT_FILES = &H3D0F101EUI
        PR_STORE_PROVIDERS = &H3D000102UI
        PR_TRANSPORT_PROVIDERS = &H3D020102UI
    End Enum

    Public Enum TagTypes As UInteger
        Unspecified = &H0UI
        Null = &H1UI
        Int16 = &H2UI
        Int32 = &H3UI
        Float = &H4UI
        [Double] = &H5UI
        Currency = &H6UI
        AppTime = &H7UI
        [Error] = &HAUI
        [Boolean] = &HBUI
        [Object] = &HDUI
        Int64 = &H14UI
        String8 = &H1EUI
        Unicode = &H1FUI
        SysTime = &H40UI
        ClsId = &H48UI
        Restriction = &HFDUI
        Actions = &HFEUI
        Binary = &H102UI
    End Enum

    ''' <summary>MAPI result codes (unsigned, as MAPI reports them).</summary>
    Public Enum [Error] As UInteger
        Success = 0
        NoError = 0
        ErrorsReturned = &H40380UI
        NotFound = &H8004010FUI
        CallFailed = &H80004005UI
        NoSupport = &H80040102UI
        InvalidParameter = &H80070057UI
        NotEnoughMemory = &H8007000EUI
        NotEnoughDisk = &H8004010DUI
        NoAccess = &H80070005UI
        LogonFailed = &H80040111UI
        Collision = &H80040604UI
        ObjectDeleted = &H8004010AUI
        InvalidEntryId = &H80040107UI
        UnknownEntryId = &H80040201UI
        NotInitialized = &H80040605UI
    End Enum

    Public Enum MAPI_OPEN_HELPER As UInteger
        MAPI_MODIFY = &H1UI
        MAPI_BEST_ACCESS = &H10UI
    End Enum

    ''' <summary>A property identified by name (a GUID and a number or a string).</summary>
    <Serializable()> Public MustInherit Class MAPINAMEID
        Public guid As Guid
        Public type As TagTypes
        Friend MustOverride ReadOnly Property Key As String
    End Class

    <Serializable()> Public Class MAPINAMEIDInt
        Inherits MAPINAMEID
        Public id As Integer
        Public Sub New(ByVal guid As Guid, ByVal id As Integer, Optional ByVal type As TagTypes = TagTypes.Unspecified)
            Me.guid = guid : Me.id = id : Me.type = type
        End Sub
        Friend Overrides ReadOnly Property Key As String
            Get
                Return guid.ToString("N") & "#" & id.ToString("X")
            End Get
        End Property
    End Class

    <Serializable()> Public Class MAPINAMEIDString
        Inherits MAPINAMEID
        Public name As String
        Public Sub New(ByVal guid As Guid, ByVal name As String)
            Me.guid = guid : Me.name = name
        End Sub
        Friend Overrides ReadOnly Property Key As String
            Get
                Return guid.ToString("N") & "$" & name
            End Get
        End Property
    End Class

    Public Structure SPropProblem
        Public Index As Integer
        Public Tag As Tags
        Public Scode As [Error]
    End Structure

    Public Class MAPIERROR
        Public Version As Integer
        Public [Error] As String
        Public Component As String
        Public LowLevelError As Integer
        Public Context As Integer
    End Class

    ''' <summary>An entry ID: the bytes that name a store, folder, message or address entry.</summary>
    <Serializable()> Public Class ENTRYID
        Public ab As Byte()
        Protected Sub New(ByVal bytes As Byte())
            ab = bytes
        End Sub
        Public Shared Function Create(ByVal bytes As Byte()) As ENTRYID
            If bytes Is Nothing Then Return Nothing
            If EntryIds.ABUSERPERMANENTENTRYID.Matches(bytes) Then Return New EntryIds.ABUSERPERMANENTENTRYID(bytes)
            Return New ENTRYID(bytes)
        End Function
        Public Shared Function Create(ByVal value As MapiTypes.Value) As ENTRYID
            If value Is Nothing Then Return Nothing
            Return Create(TryCast(value.Raw, Byte()))
        End Function
        Public Shared Function Create(ByVal hex As String) As ENTRYID
            If hex Is Nothing Then Return Nothing
            Dim bytes(hex.Length \ 2 - 1) As Byte
            For i = 0 To bytes.Length - 1
                bytes(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            Return Create(bytes)
        End Function
        Public ReadOnly Property Length As Integer
            Get
                Return ab.Length
            End Get
        End Property
        ''' <summary>The first flag byte (128 marks a short-term entry ID).</summary>
        Public ReadOnly Property Flag As Byte
            Get
                Return If(ab.Length > 0, ab(0), CByte(0))
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return BitConverter.ToString(ab).Replace("-", "")
        End Function
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other = TryCast(obj, ENTRYID)
            Return other IsNot Nothing AndAlso other.ToString = ToString()
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return ToString.GetHashCode
        End Function
        Public Shared Widening Operator CType(ByVal value As ENTRYID) As Byte()
            If value Is Nothing Then Return Nothing
            Return value.ab
        End Operator
    End Class

    ''' <summary>A row of an address list or recipient table (its property values).</summary>
    Public Class ADRENTRY
        Public PropVals As MapiTypes.Value()
        Public Sub New(ByVal count As Integer)
            PropVals = New MapiTypes.Value(count - 1) {}
        End Sub
    End Class

    ''' <summary>A row to add, change or remove in a modify table (ACL, rules).</summary>
    Public Class ROWENTRY
        Public Enum FLAGS As UInteger
            ROW_ADD = 1
            ROW_MODIFY = 2
            ROW_REMOVE = 4
            ROW_EMPTY = 5
        End Enum
        Public RowFlags As FLAGS
        Public PropVals As MapiTypes.Value()
        Public Sub New(ByVal flags As FLAGS, ByVal count As Integer)
            RowFlags = flags
            PropVals = New MapiTypes.Value(count - 1) {}
        End Sub
    End Class

    <Serializable()> Public Class SortOrder
        Public Enum TYPE
            Ascending = 0
            Descending = 1
        End Enum
        Public Tag As Tags
        Public Order As TYPE
    End Class

    <Serializable()> Public Class SortOrderSet
        Public Segments As SortOrder()
        Public Sub New(ByVal count As Integer)
            Segments = New SortOrder(count - 1) {}
        End Sub
    End Class

End Namespace

Namespace MAPI33.MapiTypes

    ''' <summary>A property value: its tag and a typed value in the subclasses.</summary>
    <Serializable()> Public MustInherit Class Value
        Private _tag As Tags
        Friend NamedProp As MAPINAMEID
        Public Property PropTag As Tags
            Get
                Return _tag
            End Get
            Set(ByVal v As Tags)
                _tag = v
            End Set
        End Property
        Protected Sub New(ByVal tag As Tags)
            _tag = tag
        End Sub
        Friend MustOverride ReadOnly Property Raw As Object
        Public Overrides Function ToString() As String
            Return If(Raw Is Nothing, "", Raw.ToString)
        End Function

        ''' <summary>Builds the value class that fits the type part of the tag.</summary>
        Public Shared Function Create(ByVal tag As Tags, ByVal value As Object) As Value
            Dim t As UInteger = CUInt(tag) And &HFFFFUI
            If TypeOf value Is Value Then value = DirectCast(value, Value).Raw
            If value IsNot Nothing AndAlso value.GetType.FullName = "MAPI33.ENTRYID" OrElse TypeOf value Is ENTRYID Then value = DirectCast(value, ENTRYID).ab
            Select Case t
                Case &H2UI : Return New MapiInt16(tag, CShort(If(value, 0S)))
                Case &H3UI : Return New MapiInt32(tag, CInt(If(value, 0)))
                Case &H4UI : Return New MapiSingle(tag, CSng(If(value, 0.0F)))
                Case &H5UI : Return New MapiDouble(tag, CDbl(If(value, 0.0R)))
                Case &H6UI : Return New MapiCurrency(tag, CLng(If(value, 0L)))
                Case &H7UI : Return New MapiAppTime(tag, CDate(If(value, Date.MinValue)))
                Case &HAUI : Return New MapiError(tag, CType(CUInt(If(value, 0UI)), [Error]))
                Case &HBUI : Return New MapiBoolean(tag, CBool(If(value, False)))
                Case &HDUI : Return New MapiObject(tag, value)
                Case &H14UI : Return New MapiInt64(tag, CLng(If(value, 0L)))
                Case &H1EUI : Return New MapiString(tag, If(value Is Nothing, Nothing, value.ToString))
                Case &H1FUI : Return New MapiUnicode(tag, If(value Is Nothing, Nothing, value.ToString))
                Case &H40UI : Return New MapiSysTime(tag, CDate(If(value, Date.MinValue)))
                Case &H48UI : Return New MapiGuid(tag, If(TypeOf value Is Byte(), New Guid(DirectCast(value, Byte())), CType(If(value, Guid.Empty), Guid)))
                Case &HFDUI : Return New MapiRestriction(tag, DirectCast(value, MapiRestrictions.Restriction))
                Case &HFEUI : Return New MapiActions(tag, DirectCast(value, MapiRuleActions.Actions))
                Case &H102UI : Return New MapiBinary(tag, DirectCast(value, Byte()))
                Case &H1002UI : Return New MapiInt16Array(tag, DirectCast(value, Short()))
                Case &H1003UI : Return New MapiInt32Array(tag, DirectCast(value, Integer()))
                Case &H1014UI : Return New MapiInt64Array(tag, DirectCast(value, Long()))
                Case &H101EUI : Return New MapiStringArray(tag, DirectCast(value, String()))
                Case &H101FUI : Return New MapiUnicodeArray(tag, DirectCast(value, String()))
                Case &H1048UI : Return New MapiGuidArray(tag, DirectCast(value, Guid()))
                Case &H1102UI : Return New MapiBinaryArray(tag, DirectCast(value, Byte()()))
                Case &H1UI : Return New MapiNull(tag)
                Case Else : Return New MapiUnspecified(tag, value)
            End Select
        End Function

        ''' <summary>A value for a named property; its tag is found when it is set on an object.</summary>
        Public Shared Function Create(ByVal name As MAPINAMEID, ByVal value As Object) As Value
            Dim type As TagTypes = TagTypes.Unspecified
            If TypeOf name Is MAPINAMEIDInt Then type = DirectCast(name, MAPINAMEIDInt).type
            If TypeOf value Is Value Then value = DirectCast(value, Value).Raw
            If value IsNot Nothing AndAlso value.GetType.GetProperty("Value") IsNot Nothing AndAlso value.GetType.Name = "PropertyClass" Then value = value.GetType.GetProperty("Value").GetValue(value, Nothing)
            If type = TagTypes.Unspecified Then type = TypeOfRaw(value)
            Dim v = Create(CType(CUInt(type), Tags), value)
            v.NamedProp = name
            Return v
        End Function

        Friend Shared Function TypeOfRaw(ByVal value As Object) As TagTypes
            If TypeOf value Is String Then Return TagTypes.Unicode
            If TypeOf value Is Integer Then Return TagTypes.Int32
            If TypeOf value Is Long Then Return TagTypes.Int64
            If TypeOf value Is Short Then Return TagTypes.Int16
            If TypeOf value Is Boolean Then Return TagTypes.Boolean
            If TypeOf value Is Date Then Return TagTypes.SysTime
            If TypeOf value Is Double Then Return TagTypes.Double
            If TypeOf value Is Guid Then Return TagTypes.ClsId
            If TypeOf value Is Byte() Then Return TagTypes.Binary
            If TypeOf value Is String() Then Return CType(&H101FUI, TagTypes)
            Return TagTypes.Binary
        End Function
    End Class

    <Serializable()> Public Class MapiInt16
        Inherits Value
        Public Value As Short
        Public Sub New(ByVal tag As Tags, ByVal value As Short)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiInt32
        Inherits Value
        Public Value As Integer
        Public Sub New(ByVal tag As Tags, ByVal value As Integer)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiSingle
        Inherits Value
        Public Value As Single
        Public Sub New(ByVal tag As Tags, ByVal value As Single)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiDouble
        Inherits Value
        Public Value As Double
        Public Sub New(ByVal tag As Tags, ByVal value As Double)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiCurrency
        Inherits Value
        Public Value As Long
        Public Sub New(ByVal tag As Tags, ByVal value As Long)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiAppTime
        Inherits Value
        Public Value As Date
        Public Sub New(ByVal tag As Tags, ByVal value As Date)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiError
        Inherits Value
        Public Value As [Error]
        Public Sub New(ByVal tag As Tags, ByVal value As [Error])
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiBoolean
        Inherits Value
        Public Value As Boolean
        Public Sub New(ByVal tag As Tags, ByVal value As Boolean)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiObject
        Inherits Value
        Public Value As Object
        Public Sub New(ByVal tag As Tags, ByVal value As Object)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiInt64
        Inherits Value
        Public Value As Long
        Public Sub New(ByVal tag As Tags, ByVal value As Long)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiString
        Inherits Value
        Public Value As String
        Public Sub New(ByVal tag As Tags, ByVal value As String)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiUnicode
        Inherits Value
        Public Value As String
        Public Sub New(ByVal tag As Tags, ByVal value As String)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiSysTime
        Inherits Value
        Public Value As Date
        Public Sub New(ByVal tag As Tags, ByVal value As Date)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiGuid
        Inherits Value
        Public Value As Guid
        Public Sub New(ByVal tag As Tags, ByVal value As Guid)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiRestriction
        Inherits Value
        Public Value As MapiRestrictions.Restriction
        Public Sub New(ByVal tag As Tags, ByVal value As MapiRestrictions.Restriction)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiActions
        Inherits Value
        Public Value As MapiRuleActions.Actions
        Public Sub New(ByVal tag As Tags, ByVal value As MapiRuleActions.Actions)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiBinary
        Inherits Value
        Public Value As Byte()
        Public Sub New(ByVal tag As Tags, ByVal value As Byte())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiInt16Array
        Inherits Value
        Public Value As Short()
        Public Sub New(ByVal tag As Tags, ByVal value As Short())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiInt32Array
        Inherits Value
        Public Value As Integer()
        Public Sub New(ByVal tag As Tags, ByVal value As Integer())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiInt64Array
        Inherits Value
        Public Value As Long()
        Public Sub New(ByVal tag As Tags, ByVal value As Long())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiStringArray
        Inherits Value
        Public Value As String()
        Public Sub New(ByVal tag As Tags, ByVal value As String())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiUnicodeArray
        Inherits Value
        Public Value As String()
        Public Sub New(ByVal tag As Tags, ByVal value As String())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiGuidArray
        Inherits Value
        Public Value As Guid()
        Public Sub New(ByVal tag As Tags, ByVal value As Guid())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiBinaryArray
        Inherits Value
        Public Value As Byte()()
        Public Sub New(ByVal tag As Tags, ByVal value As Byte()())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiDoubleArray
        Inherits Value
        Public Value As Double()
        Public Sub New(ByVal tag As Tags, ByVal value As Double())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiSingleArray
        Inherits Value
        Public Value As Single()
        Public Sub New(ByVal tag As Tags, ByVal value As Single())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiFileEa
        Inherits Value
        Public Value As Byte()
        Public Sub New(ByVal tag As Tags, ByVal value As Byte())
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiFileHandle
        Inherits Value
        Public Value As IntPtr
        Public Sub New(ByVal tag As Tags, ByVal value As IntPtr)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiUnspecified
        Inherits Value
        Public Value As Object
        Public Sub New(ByVal tag As Tags, ByVal value As Object)
            MyBase.New(tag)
            Me.Value = value
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    <Serializable()> Public Class MapiNull
        Inherits Value
        Public Sub New()
            MyBase.New(0)
        End Sub
        Public Sub New(ByVal tag As Tags)
            MyBase.New(tag)
        End Sub
        Friend Overrides ReadOnly Property Raw As Object
            Get
                Return Nothing
            End Get
        End Property
    End Class

End Namespace
