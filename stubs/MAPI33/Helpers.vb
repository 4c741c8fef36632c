' Stand-in for MAPI33's helper classes (MAPI33.Helpers, MAPI33.EDK): property get/set, profile and
' RPC-over-HTTP settings, messages to and from files, well-known folder and store entry IDs, folder
' permission lists and the in-memory message session, as 012 calls them.
Imports MAPI33.MapiTypes
Imports MAPI33.Storage

Namespace MAPI33.WellKnownValues
    <Flags()> Public Enum PR_MEMBER_RIGHTS
        None = 0
        ReadAny = 1
        Create = 2
        EditOwned = 8
        DeleteOwned = &H10
        EditAny = &H20
        DeleteAny = &H40
        CreateSubfolder = &H80
        Owner = &H100
        Contact = &H200
        Visible = &H400
        FreeBusySimple = &H800
        FreeBusyDetailed = &H1000
    End Enum
End Namespace

Namespace MAPI33.Helpers

    Public Class [Property]
        ''' <summary>The value of a tag in one row of table values (row, column), or Nothing.</summary>
        Public Shared Function FindProp(ByVal values As Value(,), ByVal row As Integer, ByVal tag As Tags) As Value
            If values Is Nothing Then Return Nothing
            For c = 0 To values.GetUpperBound(1)
                Dim v = values(row, c)
                If v IsNot Nothing AndAlso CUInt(v.PropTag) = CUInt(tag) Then Return v
            Next
            Return Nothing
        End Function
        ''' <summary>The value of a tag among the values of one object, or Nothing.</summary>
        Public Shared Function FindProp(ByVal values As Value(), ByVal tag As Tags) As Value
            If values Is Nothing Then Return Nothing
            Return values.FirstOrDefault(Function(v) v IsNot Nothing AndAlso CUInt(v.PropTag) = CUInt(tag))
        End Function
        Public Shared Function [Get](ByVal obj As __MAPI33__INTERNALS__.MAPIProp, ByVal tag As Tags, ByRef value As Value) As [Error]
            Dim values As Value() = Nothing
            Dim hr = obj.GetProps(New Tags() {tag}, 0, values)
            If TypeOf values(0) Is MapiTypes.MapiError Then Return DirectCast(values(0), MapiTypes.MapiError).Value
            value = values(0)
            Return hr
        End Function
        Public Shared Function [Get](ByVal obj As __MAPI33__INTERNALS__.MAPIProp, ByVal name As MAPINAMEID, ByRef value As Value) As [Error]
            Dim ids As Tags() = Nothing
            obj.GetIDsFromNames(New MAPINAMEID() {name}, 0, ids)
            If (CUInt(ids(0)) And &HFFFFUI) = &HAUI Then Return [Error].NotFound
            Dim v = obj.Lookup(CUInt(ids(0)))
            If v Is Nothing Then Return [Error].NotFound
            value = v
            Return [Error].Success
        End Function
        Public Shared Function [Set](ByVal obj As __MAPI33__INTERNALS__.MAPIProp, ByVal value As Value) As [Error]
            Return obj.SetProps(New Value() {value}, Nothing)
        End Function
        Public Shared Function [Set](ByVal obj As __MAPI33__INTERNALS__.MAPIProp, ByVal name As MAPINAMEID, ByVal value As Value) As [Error]
            value.NamedProp = name
            Return obj.SetProps(New Value() {value}, Nothing)
        End Function
        Public Shared Function Delete(ByVal obj As __MAPI33__INTERNALS__.MAPIProp, ByVal tag As Tags) As [Error]
            Return obj.DeleteProps(New Tags() {tag}, Nothing)
        End Function
    End Class

    Public Class Profile
        Public Shared Sub Delete(ByVal name As String)
            Dim hr = New IProfAdmin().DeleteProfile(name, 0)
            If hr <> [Error].Success Then Throw New InvalidOperationException("Failed to delete the profile '" & name & "': " & hr.ToString)
        End Sub

        ''' <summary>RPC-over-HTTP settings of a profile's Exchange service.</summary>
        Public Class RpcOnHttp
            Public Const PR_ROH_USE_ROH As Integer = 1
            Public Const PR_ROH_USE_SSL_ONLY As Integer = 2
            Public Const PR_ROH_ENABLE_MUTUAL_AUTH As Integer = 4
            Public Const PR_ROH_HTTP_FIRST_ON_FAST As Integer = 8
            Public Const PR_ROH_HTTP_FIRST_ON_SLOW As Integer = &H20
            Public Property ProxyServer As String
            Public Property ProxyServerPrincipalName As String
            Public Property HttpFirstOnFast As Boolean
            Public Property HttpFirstOnSlow As Boolean
            Public Property MutuallyAuthenticate As Boolean
            Public Property UseRpcOnHttpMode As Boolean
            Public Property UseSslOnly As Boolean
            Public Property ProxyAuthenticationFlags As Integer
            ''' <summary>Reads the settings from the profile's Exchange global section.</summary>
            Public Shared Function [Get](ByVal profileName As String) As RpcOnHttp
                Dim result As New RpcOnHttp
                For Each svc In Profiles.Services(profileName)
                    Dim g = Raw(svc.Props, Profiles.PR_EMSMDB_SECTION_UID)
                    If g Is Nothing Then Continue For
                    Dim sec = Profiles.LoadSection(profileName, New Guid(DirectCast(g, Byte())))
                    Dim flags = CInt(If(Raw(sec.Props, &H66230003UI), 0))
                    result.UseRpcOnHttpMode = (flags And PR_ROH_USE_ROH) <> 0
                    result.UseSslOnly = (flags And PR_ROH_USE_SSL_ONLY) <> 0
                    result.MutuallyAuthenticate = (flags And PR_ROH_ENABLE_MUTUAL_AUTH) <> 0
                    result.HttpFirstOnFast = (flags And PR_ROH_HTTP_FIRST_ON_FAST) <> 0
                    result.HttpFirstOnSlow = (flags And PR_ROH_HTTP_FIRST_ON_SLOW) <> 0
                    result.ProxyServer = CStr(If(Raw(sec.Props, &H6622001EUI), Raw(sec.Props, &H6622001FUI)))
                    result.ProxyServerPrincipalName = CStr(If(Raw(sec.Props, &H6625001EUI), Raw(sec.Props, &H6625001FUI)))
                    result.ProxyAuthenticationFlags = CInt(If(Raw(sec.Props, &H66270003UI), 0))
                Next
                Return result
            End Function
        End Class
    End Class

    ''' <summary>Messages to and from files. The stand-in writes its own record of the message (its
    ''' properties, recipients and attachments), not an Outlook compound file.</summary>
    Public Class Message
        Public Shared Sub ToMsgFile(ByVal message As IMessage, ByVal fileName As String)
            Save(fileName, message.Rec)
        End Sub
        Public Shared Sub FromMsgFile(ByVal message As IMessage, ByVal fileName As String)
            Dim rec = Load(fileName)
            If rec Is Nothing Then Throw New IO.FileNotFoundException("The message file was not found", fileName)
            For Each p In rec.Props
                If Not __MAPI33__INTERNALS__.MAPIProp.IdentityTags.Contains(p.Key) Then message.Props(p.Key) = p.Value
            Next
            message.Rec.Recipients = rec.Recipients
            message.Rec.Attachments = rec.Attachments
        End Sub
    End Class

    Public Class Utils
        ''' <summary>Windows logon impersonation is not available here: no context is returned.</summary>
        Public Shared Function Impersonate(ByVal domain As String, ByVal user As String, ByVal password As String, ByVal interactive As Boolean) As System.Security.Principal.WindowsImpersonationContext
            Return Nothing
        End Function
    End Class

End Namespace

Namespace MAPI33.Helpers.EntryIds

        ''' <summary>Entry IDs of the well-known folders, read from the store and its root folder.</summary>
        Public Class Folders
            <Flags()> Public Enum FLAGS
                None = 0
                CreateMissing = 1
                Repair = 2
            End Enum
            Private Shared Function FromStore(ByVal store As IMsgStore, ByVal tag As UInteger) As ENTRYID
                Dim v = store.Lookup(tag)
                If v Is Nothing Then
                    Dim root As IUnknown = Nothing, t As MAPI.TYPE
                    If store.OpenEntry(Nothing, Nothing, 0, t, root) = [Error].Success Then v = DirectCast(root, __MAPI33__INTERNALS__.MAPIProp).Lookup(tag)
                End If
                If v Is Nothing OrElse Not TypeOf v.Raw Is Byte() Then Return Nothing
                Return ENTRYID.Create(DirectCast(v.Raw, Byte()))
            End Function
            Public Shared Function AddrBook(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35EA0102UI)
            End Function
            Public Shared Function AddrBookForLocalSite(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35EB0102UI)
            End Function
            Public Shared Function CommonViews(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E60102UI)
            End Function
            Public Shared Function DeferredAction(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H36EE0102UI)
            End Function
            Public Shared Function DeletedItems(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E30102UI)
            End Function
            Public Shared Function Favorites(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H66300102UI)
            End Function
            Public Shared Function Finder(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E70102UI)
            End Function
            Public Shared Function FreeBusyForLocalSite(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H36E40102UI)
            End Function
            Public Shared Function MtsIn(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E80102UI)
            End Function
            Public Shared Function MtsOut(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E90102UI)
            End Function
            Public Shared Function NewsGroup(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H66250102UI)
            End Function
            Public Shared Function NonIpmSubtree(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H66200102UI)
            End Function
            Public Shared Function OfflineAddrBook(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35EC0102UI)
            End Function
            Public Shared Function Outbox(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E20102UI)
            End Function
            Public Shared Function ReminderOffline(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H36D50102UI)
            End Function
            Public Shared Function Schedule(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H661E0102UI)
            End Function
            Public Shared Function SchedulePlusFreeBusy(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H66220102UI)
            End Function
            Public Shared Function SentMail(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E40102UI)
            End Function
            Public Shared Function Views(ByVal store As IMsgStore) As ENTRYID
                Return FromStore(store, &H35E50102UI)
            End Function
            ''' <summary>Creates the standard folders a mailbox lacks under the top of its tree and
            ''' records their entry IDs on the store.</summary>
            Public Shared Function ValidateIPMSubtree(ByVal store As IMsgStore, ByVal flags As FLAGS, ByRef values As Value(), ByRef mapiError As MAPIERROR) As [Error]
                Dim ipm = store.Lookup(StoreFiles.PR_IPM_SUBTREE_ENTRYID)
                Dim top As IUnknown = Nothing, t As MAPI.TYPE
                If ipm Is Nothing OrElse store.OpenEntry(ENTRYID.Create(DirectCast(ipm.Raw, Byte())), Nothing, 0, t, top) <> [Error].Success Then Return [Error].NotFound
                Dim result As New List(Of Value)
                For Each f In New Object() {New Object() {&H35E30102UI, "Deleted Items"}, New Object() {&H35E40102UI, "Sent Items"}, New Object() {&H35E20102UI, "Outbox"}}
                    Dim tag = CUInt(f(0))
                    If store.Lookup(tag) Is Nothing Then
                        Dim folder As IMAPIFolder = Nothing
                        DirectCast(top, IMAPIFolder).CreateFolder(1, CStr(f(1)), "", Nothing, 1, folder)
                        store.Props(tag) = Value.Create(CType(tag, Tags), folder.Lookup(StoreFiles.PR_ENTRYID).Raw)
                    End If
                    result.Add(store.Lookup(tag))
                Next
                store.SaveChanges(0)
                values = result.ToArray
                Return [Error].Success
            End Function
        End Class

        ''' <summary>Entry IDs of the stores of a session.</summary>
        Public Class Stores
            Private Shared Function Find(ByVal session As IMAPISession, ByVal which As Func(Of Dictionary(Of UInteger, Value), Boolean)) As ENTRYID
                Dim row = session.StoreRows.FirstOrDefault(which)
                If row Is Nothing Then Return Nothing
                Return ENTRYID.Create(DirectCast(row(StoreFiles.PR_ENTRYID).Raw, Byte()))
            End Function
            Public Shared Function [Default](ByVal session As IMAPISession) As ENTRYID
                Return Find(session, Function(r) CBool(r(&H3400000BUI).Raw))
            End Function
            Public Shared Function [Private](ByVal session As IMAPISession) As ENTRYID
                Return Find(session, Function(r) DirectCast(r(&H34140102UI).Raw, Byte()).SequenceEqual(WellKnownValues.PR_MDB_PROVIDER.PrimaryUserGuid))
            End Function
            Public Shared Function [Public](ByVal session As IMAPISession) As ENTRYID
                Return Find(session, Function(r) DirectCast(r(&H34140102UI).Raw, Byte()).SequenceEqual(WellKnownValues.PR_MDB_PROVIDER.PublicGuid))
            End Function
            Public Shared Function Personal(ByVal session As IMAPISession) As ENTRYID
                Return Nothing
            End Function
        End Class

End Namespace

Namespace MAPI33.Helpers

    Public Class Acl
        ''' <summary>The rights of Default, Anonymous and each member (by X500 DN) of a folder's ACL.</summary>
        Public Class MapiAcl
            Public Property Anonymous As WellKnownValues.PR_MEMBER_RIGHTS
            Public Property [Default] As WellKnownValues.PR_MEMBER_RIGHTS
            Private ReadOnly Aces As New Dictionary(Of String, WellKnownValues.PR_MEMBER_RIGHTS)(StringComparer.OrdinalIgnoreCase)
            Public Property Ace(ByVal userDN As String) As WellKnownValues.PR_MEMBER_RIGHTS
                Get
                    Dim r As WellKnownValues.PR_MEMBER_RIGHTS
                    Aces.TryGetValue(userDN, r)
                    Return r
                End Get
                Set(ByVal value As WellKnownValues.PR_MEMBER_RIGHTS)
                    Aces(userDN) = value
                End Set
            End Property

            Private Shared Function Table(ByVal folder As IMAPIFolder) As IExchangeModifyTable
                Dim u As IUnknown = Nothing
                folder.OpenProperty(Tags.PR_ACL_TABLE, IExchangeModifyTable.IID, 0, 0, u)
                Return DirectCast(u, IExchangeModifyTable)
            End Function

            Private Shared Function Rows(ByVal folder As IMAPIFolder) As Value(,)
                Dim t As IMAPITable = Nothing
                Table(folder).GetTable(t)
                t.SetColumns(New Tags() {CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_ID, Tags), CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_ENTRYID, Tags), CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_RIGHTS, Tags)}, 0)
                Dim v As Value(,) = Nothing
                t.QueryRows(Integer.MaxValue, 0, v)
                Return v
            End Function

            Public Shared Function [Get](ByVal folder As IMAPIFolder) As MapiAcl
                Dim acl As New MapiAcl
                Dim v = Rows(folder)
                For i = 0 To v.GetUpperBound(0)
                    Dim id = CLng(v(i, 0).Raw), rights = CType(CInt(v(i, 2).Raw), WellKnownValues.PR_MEMBER_RIGHTS)
                    If id = 0 Then
                        acl.Default = rights
                    ElseIf id = -1 Then
                        acl.Anonymous = rights
                    Else
                        Dim eid = ENTRYID.Create(DirectCast(v(i, 1).Raw, Byte()))
                        If TypeOf eid Is Global.MAPI33.EntryIds.ABUSERPERMANENTENTRYID Then acl.Aces(DirectCast(eid, Global.MAPI33.EntryIds.ABUSERPERMANENTENTRYID).Addr) = rights
                    End If
                Next
                Return acl
            End Function

            ''' <summary>Writes Default, Anonymous and every member back to the folder's ACL.</summary>
            Public Sub [Set](ByVal folder As IMAPIFolder)
                Dim existing = Rows(folder)
                Dim entries As New List(Of ROWENTRY)
                For Each pair In New Object() {New Object() {0L, [Default]}, New Object() {-1L, Anonymous}}
                    Dim r As New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                    r.PropVals(0) = New MapiInt64(CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_ID, Tags), CLng(pair(0)))
                    r.PropVals(1) = New MapiInt32(CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_RIGHTS, Tags), CInt(pair(1)))
                    entries.Add(r)
                Next
                For Each entry In Aces
                    Dim eid = Global.MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(entry.Key)
                    Dim id As Long = 0
                    For i = 0 To existing.GetUpperBound(0)
                        If TypeOf existing(i, 1).Raw Is Byte() AndAlso DirectCast(existing(i, 1).Raw, Byte()).SequenceEqual(eid.ab) Then id = CLng(existing(i, 0).Raw)
                    Next
                    Dim r As ROWENTRY
                    If id > 0 Then
                        r = New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                        r.PropVals(0) = New MapiInt64(CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_ID, Tags), id)
                    Else
                        r = New ROWENTRY(ROWENTRY.FLAGS.ROW_ADD, 2)
                        r.PropVals(0) = New MapiBinary(CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_ENTRYID, Tags), eid.ab)
                    End If
                    r.PropVals(1) = New MapiInt32(CType(__MAPI33__INTERNALS__.ExchangeModifyTable.PR_MEMBER_RIGHTS, Tags), CInt(entry.Value))
                    entries.Add(r)
                Next
                Table(folder).ModifyTable(0, entries.ToArray)
            End Sub
        End Class
    End Class

End Namespace

Namespace MAPI33.EDK

    ''' <summary>Messages on a structured storage. Here the storage is only a holder: the message
    ''' lives in memory until it is saved elsewhere.</summary>
    Public Class STORAGE
        <Flags()> Public Enum FLAGS As UInteger
            MAPI_UNICODE = &H80000000UI
        End Enum
        Public Shared Function OpenIMsgSession(ByRef session As IntPtr) As [Error]
            session = New IntPtr(1)
            Return [Error].Success
        End Function
        Public Shared Function OpenIMsgOnIStg(ByVal session As IntPtr, ByVal storage As Object, ByVal flags As FLAGS, ByRef message As IMessage) As [Error]
            message = New IMessage(Nothing, New Record)
            Return [Error].Success
        End Function
        Public Shared Sub CloseIMsgSession(ByVal session As IntPtr)
        End Sub
        Public Shared Function WriteClassStg(ByVal storage As Object, ByVal clsid As Guid) As [Error]
            Return [Error].Success
        End Function
    End Class

End Namespace
