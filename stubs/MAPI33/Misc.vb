' Stand-in for MAPI33: restrictions, rule actions, notifications, well-known values, address-book entry
' IDs, the MAPI entry points and the interface types, as 012 calls them.
Imports MAPI33.MapiTypes

Namespace MAPI33.MapiRestrictions

    ''' <summary>A condition on the properties of a row; Matches evaluates it.</summary>
    <Serializable()> Public MustInherit Class Restriction
        Friend MustOverride Function Matches(ByVal getProp As Func(Of Tags, Value)) As Boolean
    End Class

    ''' <summary>Compares a string or binary property with a value (whole, substring or prefix).</summary>
    <Serializable()> Public Class Content
        Inherits Restriction
        <Flags()> Public Enum TYPES As UInteger
            FULLSTRING = 0
            SUBSTRING = 1
            PREFIX = 2
            IGNORECASE = &H10000
            IGNORENONSPACE = &H20000
            LOOSE = &H40000
        End Enum
        Public FuzzyLevel As TYPES
        Public PropTag As Tags
        Public Prop As Value
        Public Sub New(ByVal fuzzyLevel As TYPES, ByVal propTag As Tags, ByVal prop As Value)
            Me.FuzzyLevel = fuzzyLevel : Me.PropTag = propTag : Me.Prop = prop
        End Sub
        Friend Overrides Function Matches(ByVal getProp As Func(Of Tags, Value)) As Boolean
            Dim v = getProp(PropTag)
            If v Is Nothing OrElse TypeOf v Is MapiTypes.MapiError OrElse Prop Is Nothing Then Return False
            Dim have As String = If(TypeOf v.Raw Is Byte(), BitConverter.ToString(DirectCast(v.Raw, Byte())), v.ToString)
            Dim want As String = If(TypeOf Prop.Raw Is Byte(), BitConverter.ToString(DirectCast(Prop.Raw, Byte())), Prop.ToString)
            Dim cmp = If((FuzzyLevel And (TYPES.IGNORECASE Or TYPES.LOOSE)) <> 0, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            Select Case CUInt(FuzzyLevel) And &HFFFFUI
                Case TYPES.SUBSTRING : Return have.IndexOf(want, cmp) >= 0
                Case TYPES.PREFIX : Return have.StartsWith(want, cmp)
                Case Else : Return String.Equals(have, want, cmp)
            End Select
        End Function
    End Class

End Namespace

Namespace MAPI33.MapiRuleActions

    ''' <summary>The actions of a server-side rule, kept as they are given.</summary>
    <Serializable()> Public Class Actions
        Public Items As New List(Of Action)
        Public Sub New(ByVal ParamArray items As Action())
            Me.Items.AddRange(items)
        End Sub
    End Class

    <Serializable()> Public Class Action
        Public ActionType As Integer
        Public Flavor As Integer
        Public Data As Object
        Public Sub New(ByVal actionType As Integer, ByVal data As Object)
            Me.ActionType = actionType : Me.Data = data
        End Sub
    End Class

End Namespace

Namespace MAPI33.MapiNotifications

    Public MustInherit Class NOTIFICATION
    End Class

    Public Class CriticalError
        Inherits NOTIFICATION
        Public EntryID As ENTRYID
        Public MAPIError As MAPIERROR
        Public SCode As Integer
    End Class

    Public Class Extended
        Inherits NOTIFICATION
        Public [Event] As UInteger
        Public EventParameters As Byte()
    End Class

    Public Class NewMail
        Inherits NOTIFICATION
        Public EntryID As ENTRYID
        Public ParentID As ENTRYID
        Public MessageClass As String
        Public MessageFlags As WellKnownValues.PR_MESSAGE_FLAGS
    End Class

    Public Class [Object]
        Inherits NOTIFICATION
        Public Enum EventTypes
            ObjectCreated = 4
            ObjectDeleted = 8
            ObjectModified = &H10
            ObjectMoved = &H20
            ObjectCopied = &H40
        End Enum
        Public EventType As EventTypes
        Public EntryID As ENTRYID
        Public ObjType As MAPI.TYPE
        Public OldID As ENTRYID
        Public OldParentID As ENTRYID
        Public ParentID As ENTRYID
        Public Tags As Tags()
    End Class

    Public Class SearchComplete
        Inherits [Object]
    End Class

    Public Class StatusObjectModified
        Inherits NOTIFICATION
        Public EntryID As ENTRYID
        Public Values As Value()
    End Class

    Public Class TableModified
        Inherits NOTIFICATION
        Public Enum EventType
            TABLE_CHANGED = 1
            TABLE_ERROR = 2
            TABLE_ROW_ADDED = 3
            TABLE_ROW_DELETED = 4
            TABLE_ROW_MODIFIED = 5
            TABLE_SORT_DONE = 6
            TABLE_RESTRICT_DONE = 7
            TABLE_SETCOL_DONE = 8
            TABLE_RELOAD = 9
        End Enum
        Public TableEvent As EventType
        Public Result As [Error]
        Public Index As MapiInt32
        Public Prior As MapiInt32
        Public Row As MapiInt32
    End Class

End Namespace

Namespace MAPI33.WellKnownValues

    Public Class ProfileSections
        ''' <summary>The global section of a profile (pbGlobalProfileSectionGuid).</summary>
        Public Const [Global] As String = "C8B0DB13-05AA-1A10-9BB0-00AA002FC45A"
    End Class

    Public Class PR_MDB_PROVIDER
        Public Shared ReadOnly PrimaryUserGuid As Byte() = {&H54, &H94, &HA1, &HC0, &H29, &H7F, &H10, &H1B, &HA5, &H87, &H8, &H0, &H2B, &H2A, &H25, &H17}
        Public Shared ReadOnly PublicGuid As Byte() = {&H78, &HB2, &HFA, &H70, &HAF, &HF7, &H11, &HCD, &H9B, &HC8, &H0, &HAA, &H0, &H2F, &HC4, &H5A}
    End Class

    Public Class MAPINAMEIDGUIDS
        Public Const PS_MAPI As String = "00020328-0000-0000-C000-000000000046"
        Public Const PS_PUBLIC_STRINGS As String = "00020329-0000-0000-C000-000000000046"
        Public Const PS_ROUTING_EMAIL_ADDRESSES As String = "0002032A-0000-0000-C000-000000000046"
        Public Const PS_ROUTING_ADDRTYPE As String = "0002032B-0000-0000-C000-000000000046"
        Public Const PS_ROUTING_DISPLAY_NAME As String = "0002032C-0000-0000-C000-000000000046"
        Public Const PS_ROUTING_ENTRYID As String = "0002032D-0000-0000-C000-000000000046"
        Public Const PS_ROUTING_SEARCH_KEY As String = "0002032E-0000-0000-C000-000000000046"
    End Class

    <Flags()> Public Enum PR_MESSAGE_FLAGS
        MSGFLAG_READ = 1
        MSGFLAG_UNMODIFIED = 2
        MSGFLAG_SUBMIT = 4
        MSGFLAG_UNSENT = 8
        MSGFLAG_HASATTACH = &H10
        MSGFLAG_FROMME = &H20
        MSGFLAG_ASSOCIATED = &H40
        MSGFLAG_RESEND = &H80
    End Enum

    Public Enum PR_OBJECT_TYPE
        MAPI_STORE = 1
        MAPI_ADDRBOOK = 2
        MAPI_FOLDER = 3
        MAPI_ABCONT = 4
        MAPI_MESSAGE = 5
        MAPI_MAILUSER = 6
        MAPI_ATTACH = 7
        MAPI_DISTLIST = 8
        MAPI_PROFSECT = 9
        MAPI_STATUS = 10
        MAPI_SESSION = 11
    End Enum

    Public Enum PR_RESOURCE_TYPE
        MAPI_STORE_PROVIDER = 33
        MAPI_AB = 34
        MAPI_AB_PROVIDER = 35
        MAPI_TRANSPORT_PROVIDER = 36
        MAPI_SPOOLER = 37
        MAPI_PROFILE_PROVIDER = 38
        MAPI_SUBSYSTEM = 39
    End Enum

    <Flags()> Public Enum PR_STORE_SUPPORT_MASK
        STORE_ENTRYID_UNIQUE = 1
        STORE_READONLY = 2
        STORE_SEARCH_OK = 4
        STORE_MODIFY_OK = 8
        STORE_CREATE_OK = &H10
        STORE_ATTACH_OK = &H20
        STORE_OLE_OK = &H40
        STORE_SUBMIT_OK = &H80
        STORE_NOTIFY_OK = &H100
        STORE_MV_PROPS_OK = &H200
        STORE_CATEGORIZE_OK = &H400
        STORE_RTF_OK = &H800
        STORE_RESTRICTION_OK = &H1000
        STORE_SORT_OK = &H2000
        STORE_UNICODE_OK = &H40000
    End Enum

End Namespace

Namespace MAPI33.EntryIds

    ''' <summary>A permanent address-book entry ID of an Exchange user (MUIDEMSAB, type and X500 DN).</summary>
    <Serializable()> Public Class ABUSERPERMANENTENTRYID
        Inherits ENTRYID
        Friend Shared ReadOnly MUIDEMSAB As Byte() = {&HDC, &HA7, &H40, &HC8, &HC0, &H42, &H10, &H1A, &HB4, &HB9, &H8, &H0, &H2B, &H2F, &HE1, &H82}
        Friend Sub New(ByVal bytes As Byte())
            MyBase.New(bytes)
        End Sub
        Friend Shared Function Matches(ByVal bytes As Byte()) As Boolean
            If bytes.Length < 29 Then Return False
            For i = 0 To 15
                If bytes(4 + i) <> MUIDEMSAB(i) Then Return False
            Next
            Return True
        End Function
        ''' <summary>Builds the entry ID of the user with this X500 DN.</summary>
        Public Shared Function Create(ByVal userDN As String, Optional ByVal displayType As Integer = 0) As ABUSERPERMANENTENTRYID
            Dim b As New List(Of Byte)
            b.AddRange(New Byte() {0, 0, 0, 0})
            b.AddRange(MUIDEMSAB)
            b.AddRange(BitConverter.GetBytes(1))
            b.AddRange(BitConverter.GetBytes(displayType))
            b.AddRange(System.Text.Encoding.ASCII.GetBytes(userDN))
            b.Add(0)
            Return New ABUSERPERMANENTENTRYID(b.ToArray)
        End Function
        Public ReadOnly Property Addr As String
            Get
                Return System.Text.Encoding.ASCII.GetString(ab, 28, ab.Length - 28).TrimEnd(ChrW(0))
            End Get
        End Property
        Public ReadOnly Property Type As Integer
            Get
                Return BitConverter.ToInt32(ab, 24)
            End Get
        End Property
    End Class

End Namespace

Namespace MAPI33

    ''' <summary>The base of every MAPI object the stand-in hands out.</summary>
    Public MustInherit Class IUnknown
        Implements IDisposable
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Shared Function FromIMessage(ByVal message As IMessage) As IUnknown
            Return message
        End Function
    End Class

    ''' <summary>The MAPI identifiers of the providers whose entry IDs the callers build.</summary>
    Public Class MUIDS
        Public Shared ReadOnly EmsAb As Byte() = {&HDC, &HA7, &H40, &HC8, &HC0, &H42, &H10, &H1A, &HB4, &HB9, &H8, &H0, &H2B, &H2F, &HE1, &H82}
        Public Shared ReadOnly StoreWrap As Byte() = {&H38, &HA1, &HBB, &H10, &H5, &HE5, &H10, &H1A, &HA1, &HBB, &H8, &H0, &H2B, &H2A, &H56, &HC2}
    End Class

    Public Enum PropTypes As UInteger
        PT_UNSPECIFIED = 0
        PT_NULL = 1
        PT_I2 = 2
        PT_LONG = 3
        PT_ERROR = &HA
        PT_BOOLEAN = &HB
        PT_OBJECT = &HD
        PT_I8 = &H14
        PT_STRING8 = &H1E
        PT_UNICODE = &H1F
        PT_SYSTIME = &H40
        PT_CLSID = &H48
        PT_BINARY = &H102
        MV_FLAG = &H1000
    End Enum

    Public Interface IMAPIAdviseSink
        <Flags()> Enum EventTypes As UInteger
            CriticalError = 1
            NewMail = 2
            ObjectCreated = 4
            ObjectDeleted = 8
            ObjectModified = &H10
            ObjectMoved = &H20
            ObjectCopied = &H40
            SearchComplete = &H80
            TableModified = &H100
            StatusObjectModified = &H200
            Extended = &H80000000UI
        End Enum
        Function OnNotify(ByVal Notifications() As MapiNotifications.NOTIFICATION) As [Error]
    End Interface

    ''' <summary>The MAPI subsystem entry points: profile administration and logon.</summary>
    Public Class MAPI
        <Flags()> Public Enum FLAGS As UInteger
            MAPI_MODIFY = 1
            MAPI_BEST_ACCESS = &H10
            MAPI_FORCE_ACCESS = &H80000
        End Enum
        Public Enum TYPE
            Store = 1
            AddrBook = 2
            Folder = 3
            ABCont = 4
            Message = 5
            MailUser = 6
            Attach = 7
            DistList = 8
            ProfSect = 9
            Status = 10
            Session = 11
        End Enum
        Public Shared Function AdminProfiles(ByVal flags As Integer, ByRef profAdmin As IProfAdmin) As [Error]
            profAdmin = New IProfAdmin
            Return [Error].Success
        End Function
        ''' <summary>Logs on to a profile; fails when the profile does not exist.</summary>
        Public Shared Function LogonEx(ByVal windowHandle As IntPtr, ByVal profileName As String, ByVal password As String, ByVal flags As __MAPI33__INTERNALS__.MAPISession.FLAGS, ByRef session As IMAPISession) As [Error]
            If Not Storage.Profiles.Exists(profileName) Then Return [Error].LogonFailed
            session = New IMAPISession(profileName)
            Return [Error].Success
        End Function
    End Class

    Public Class IMAPIProp
        Inherits __MAPI33__INTERNALS__.MAPIProp
        Public Shared ReadOnly IID As New Guid("00020303-0000-0000-C000-000000000046")
    End Class
    Public Class IMessage
        Inherits __MAPI33__INTERNALS__.Message
        Public Shared ReadOnly IID As New Guid("00020307-0000-0000-C000-000000000046")
        Friend Sub New(ByVal store As Storage.StoreFiles, ByVal record As Storage.Record)
            MyBase.New(store, record)
        End Sub
        Public Shared Function FromIUnknown(ByVal obj As IUnknown) As IMessage
            Return DirectCast(obj, IMessage)
        End Function
    End Class
    Public Class IAttachment
        Inherits __MAPI33__INTERNALS__.Attach
        Friend Sub New(ByVal message As __MAPI33__INTERNALS__.Message, ByVal props As Dictionary(Of UInteger, Value))
            MyBase.New(message, props)
        End Sub
    End Class
    Public Class IMAPIFolder
        Inherits __MAPI33__INTERNALS__.MAPIFolder
        Friend Sub New(ByVal store As Storage.StoreFiles, ByVal record As Storage.Record)
            MyBase.New(store, record)
        End Sub
    End Class
    Public Class IMsgStore
        Inherits __MAPI33__INTERNALS__.MsgStore
        Friend Sub New(ByVal store As Storage.StoreFiles)
            MyBase.New(store)
        End Sub
    End Class
    Public Class IMAPISession
        Inherits __MAPI33__INTERNALS__.MAPISession
        Friend Sub New(ByVal profileName As String)
            MyBase.New(profileName)
        End Sub
    End Class
    Public Class IMAPITable
        Inherits __MAPI33__INTERNALS__.MAPITable
        Public Shared ReadOnly IID As New Guid("00020301-0000-0000-C000-000000000046")
        Friend Sub New(ByVal rows As IEnumerable(Of Dictionary(Of UInteger, Value)), ByVal columns As Tags())
            MyBase.New(rows, columns)
        End Sub
    End Class
    Public Class IProfAdmin
        Inherits __MAPI33__INTERNALS__.ProfAdmin
    End Class
    Public Class IMsgServiceAdmin
        Inherits __MAPI33__INTERNALS__.MsgServiceAdmin
        Friend Sub New(ByVal profileName As String)
            MyBase.New(profileName)
        End Sub
    End Class
    Public Class IProviderAdmin
        Inherits __MAPI33__INTERNALS__.ProviderAdmin
        Friend Sub New(ByVal profileName As String, ByVal serviceUid As Guid)
            MyBase.New(profileName, serviceUid)
        End Sub
    End Class
    Public Class IProfSect
        Inherits __MAPI33__INTERNALS__.ProfSect
        Friend Sub New(ByVal profileName As String, ByVal uid As Guid)
            MyBase.New(profileName, uid)
        End Sub
        ''' <summary>A native section pointer: there are none here, so no section.</summary>
        Public Shared Widening Operator CType(ByVal pointer As IntPtr) As IProfSect
            Return Nothing
        End Operator
    End Class
    Public Class IMailUser
        Inherits __MAPI33__INTERNALS__.MailUser
        Friend Sub New(ByVal props As Dictionary(Of UInteger, Value))
            MyBase.New(props)
        End Sub
    End Class
    Public Class IDistList
        Inherits __MAPI33__INTERNALS__.DistList
        Friend Sub New(ByVal props As Dictionary(Of UInteger, Value))
            MyBase.New(props)
        End Sub
    End Class
    Public Class IExchangeModifyTable
        Inherits __MAPI33__INTERNALS__.ExchangeModifyTable
        Public Shared ReadOnly IID As New Guid("2D734CB0-53FD-101B-B19D-08002B3056E3")
        Friend Sub New(ByVal owner As __MAPI33__INTERNALS__.MAPIProp, ByVal kind As UInteger)
            MyBase.New(owner, kind)
        End Sub
        Public Shared Function FromIUnknown(ByVal obj As IUnknown) As IExchangeModifyTable
            Return DirectCast(obj, IExchangeModifyTable)
        End Function
    End Class
    Public Class IExchangeManageStore4
        Inherits __MAPI33__INTERNALS__.ExchangeManageStore4
        Public Shared Function FromIMsgStore(ByVal store As IMsgStore) As IExchangeManageStore4
            Return New IExchangeManageStore4
        End Function
    End Class
    ''' <summary>A stream over one binary or string property of an object.</summary>
    Public Class IStream
        Inherits __MAPI33__INTERNALS__.Unknown
        Public Shared ReadOnly IID As New Guid("0000000C-0000-0000-C000-000000000046")
        Friend ReadOnly Owner As __MAPI33__INTERNALS__.MAPIProp
        Friend ReadOnly Tag As UInteger
        Friend ReadOnly Data As IO.MemoryStream
        Friend Sub New(ByVal owner As __MAPI33__INTERNALS__.MAPIProp, ByVal tag As UInteger, ByVal bytes As Byte())
            Me.Owner = owner : Me.Tag = tag
            Data = New IO.MemoryStream
            If bytes IsNot Nothing Then Data.Write(bytes, 0, bytes.Length) : Data.Position = 0
        End Sub
        Public Shared Function FromIUnknown(ByVal obj As IUnknown) As IStream
            Return DirectCast(obj, IStream)
        End Function
        Public Function Read(ByVal buffer As Byte(), ByVal count As Integer, ByRef read_ As Integer) As [Error]
            read_ = Data.Read(buffer, 0, count)
            Return [Error].Success
        End Function
        Public Function Write(ByVal buffer As Byte(), ByVal count As Integer, ByRef written As Integer) As [Error]
            Data.Write(buffer, 0, count) : written = count
            Return [Error].Success
        End Function
        ''' <summary>Writes the stream back into the property.</summary>
        Public Function Commit(ByVal flags As Integer) As [Error]
            Dim bytes = Data.ToArray
            Dim t = Tag And &HFFFFUI
            Dim v As Object = bytes
            If t = &H1FUI Then v = System.Text.Encoding.Unicode.GetString(bytes)
            If t = &H1EUI Then v = System.Text.Encoding.Default.GetString(bytes)
            Owner.Props(Tag) = Value.Create(CType(Tag, Tags), v)
            Return [Error].Success
        End Function
    End Class
    ''' <summary>A structured storage handed to the message helpers (not kept in a compound file here).</summary>
    Public Class IStorage
        Inherits __MAPI33__INTERNALS__.Unknown
        Public Shared Function FromIntPtr(ByVal pointer As IntPtr) As IStorage
            Return New IStorage
        End Function
        Public Function Commit(ByVal flags As Integer) As [Error]
            Return [Error].Success
        End Function
    End Class

End Namespace
