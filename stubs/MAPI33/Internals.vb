' Stand-in for MAPI33's object classes (namespace __MAPI33__INTERNALS__): properties, folders,
' messages, attachments, stores, sessions, tables, profile administration and the Exchange modify
' tables (ACL and rules), working over the files of MAPI33.Storage.
Imports MAPI33
Imports MAPI33.MapiTypes
Imports MAPI33.Storage

Namespace __MAPI33__INTERNALS__

    Public Class Unknown
        Inherits MAPI33.IUnknown
        ''' <summary>There is no native COM object behind the stand-in.</summary>
        Public ReadOnly Property NATIVEOBJECT As IntPtr
            Get
                Return IntPtr.Zero
            End Get
        End Property
    End Class

    ''' <summary>An object with properties; subclasses decide where SaveChanges writes them.</summary>
    Public Class MAPIProp
        Inherits Unknown
        <Flags()> Public Enum FLAGS As Integer
            None = 0
            Modify = 1
            KeepOpenReadOnly = 1
            Create = 2
            Commit = 2
            KeepOpenReadWrite = 2
            ForceSave = 4
            Unicode = &H80000000
        End Enum
        Friend Props As New Dictionary(Of UInteger, Value)

        Friend Overridable Function Persist() As [Error]
            Return [Error].Success
        End Function

        ''' <summary>Called after SetProps and DeleteProps; profile sections save at once.</summary>
        Friend Overridable Sub Changed()
        End Sub

        Private Shared Function Missing(ByVal tag As UInteger) As Value
            Return New MapiTypes.MapiError(CType((tag And &HFFFF0000UI) Or &HAUI, Tags), [Error].NotFound)
        End Function

        Friend Function Lookup(ByVal tag As UInteger) As Value
            Dim v As Value = Nothing
            If Props.TryGetValue(tag, v) Then Return v
            ' A string tag finds the other string width, as MAPI converts them.
            Dim t = tag And &HFFFFUI
            If t = &H1EUI OrElse t = &H1FUI Then
                Dim other = (tag And &HFFFF0000UI) Or If(t = &H1EUI, &H1FUI, &H1EUI)
                If Props.TryGetValue(other, v) Then Return Value.Create(CType(tag, Tags), v.Raw)
            End If
            If t = 0 Then
                For Each k In Props.Keys
                    If (k >> 16) = (tag >> 16) Then Return Props(k)
                Next
            End If
            Return Nothing
        End Function

        Public Function GetProps(ByVal tags As Tags(), ByVal flags As Object, ByRef values As Value()) As [Error]
            If tags Is Nothing Then
                values = Props.Values.ToArray
                Return [Error].Success
            End If
            Dim result = [Error].Success
            values = New Value(tags.Length - 1) {}
            For i = 0 To tags.Length - 1
                values(i) = Lookup(CUInt(tags(i)))
                If values(i) Is Nothing Then values(i) = Missing(CUInt(tags(i))) : result = [Error].ErrorsReturned
            Next
            Return result
        End Function

        Public Function SetProps(ByVal values As Value(), ByRef problems As SPropProblem()) As [Error]
            problems = Nothing
            For Each v In values
                If v Is Nothing Then Continue For
                Dim tag = CUInt(v.PropTag)
                If v.NamedProp IsNot Nothing Then
                    tag = (NamedPropID(v.NamedProp.Key, True) << 16) Or (tag And &HFFFFUI)
                    v.PropTag = CType(tag, Tags)
                End If
                If (tag And &HFFFFUI) = &H1EUI Then
                    Props.Remove((tag And &HFFFF0000UI) Or &H1FUI)
                ElseIf (tag And &HFFFFUI) = &H1FUI Then
                    Props.Remove((tag And &HFFFF0000UI) Or &H1EUI)
                End If
                Props(tag) = v
            Next
            Changed()
            Return [Error].Success
        End Function

        Public Function DeleteProps(ByVal tags As Tags(), ByRef problems As SPropProblem()) As [Error]
            problems = New SPropProblem() {}
            If tags Is Nothing Then Return [Error].Success
            Dim found = False
            For Each t In tags
                Dim v = Lookup(CUInt(t))
                If v IsNot Nothing Then Props.Remove(CUInt(v.PropTag)) : found = True
            Next
            Changed()
            Return If(found OrElse tags.Length <> 1, [Error].Success, [Error].NotFound)
        End Function

        Public Function GetPropList(ByVal flags As Object, ByRef tags As Tags()) As [Error]
            tags = Props.Keys.Select(Function(k) CType(k, Tags)).ToArray
            Return [Error].Success
        End Function

        Public Overridable Function OpenProperty(ByVal tag As Tags, ByVal iid As Guid, ByVal options As Object, ByVal flags As Object, ByRef obj As IUnknown) As [Error]
            If iid = IStream.IID Then
                Dim v = Lookup(CUInt(tag))
                If v Is Nothing AndAlso (Flg(flags) And 2UI) = 0 Then Return [Error].NotFound
                Dim bytes As Byte() = Nothing
                If v IsNot Nothing Then
                    If TypeOf v.Raw Is Byte() Then bytes = DirectCast(v.Raw, Byte())
                    If TypeOf v.Raw Is String Then bytes = If((CUInt(tag) And &HFFFFUI) = &H1FUI, System.Text.Encoding.Unicode, System.Text.Encoding.Default).GetBytes(DirectCast(v.Raw, String))
                End If
                obj = New IStream(Me, CUInt(tag), bytes)
                Return [Error].Success
            End If
            Return [Error].NoSupport
        End Function

        Public Function GetIDsFromNames(ByVal names As MAPINAMEID(), ByVal flags As Object, ByRef tags As Tags()) As [Error]
            Dim create = (Flg(flags) And 2UI) <> 0
            If names Is Nothing Then
                tags = NameMap.Values.Select(Function(id) CType(id << 16, Tags)).ToArray
                Return [Error].Success
            End If
            Dim result = [Error].Success
            tags = New Tags(names.Length - 1) {}
            For i = 0 To names.Length - 1
                Dim id = NamedPropID(names(i).Key, create)
                If id = 0 Then
                    tags(i) = CType(&HAUI, Tags) : result = [Error].ErrorsReturned
                Else
                    tags(i) = CType(id << 16, Tags)
                End If
            Next
            Return result
        End Function

        Public Function GetNamesFromIDs(ByRef tags As Tags(), ByVal propSetGuid As Object, ByVal flags As Object, ByRef names As MAPINAMEID()) As [Error]
            Dim map = NameMap()
            If tags Is Nothing Then tags = map.Values.Select(Function(id) CType(id << 16, Tags)).ToArray
            names = New MAPINAMEID(tags.Length - 1) {}
            For i = 0 To tags.Length - 1
                Dim id = CUInt(tags(i)) >> 16
                Dim key = map.FirstOrDefault(Function(p) p.Value = id).Key
                If key Is Nothing Then Continue For
                Dim g = Guid.ParseExact(key.Substring(0, 32), "N")
                If key(32) = "#"c Then
                    names(i) = New MAPINAMEIDInt(g, Convert.ToInt32(key.Substring(33), 16))
                Else
                    names(i) = New MAPINAMEIDString(g, key.Substring(33))
                End If
            Next
            Return [Error].Success
        End Function

        ''' <summary>Properties that belong to the object itself and are never copied.</summary>
        Friend Shared ReadOnly IdentityTags As UInteger() = {StoreFiles.PR_ENTRYID, StoreFiles.PR_PARENT_ENTRYID, StoreFiles.PR_STORE_ENTRYID, StoreFiles.PR_RECORD_KEY, StoreFiles.PR_OBJECT_TYPE}

        Public Function CopyTo(ByVal excludeIIDs As Object, ByVal excludeProps As Tags(), ByVal uiParam As Object, ByVal progress As Object, ByVal iid As Guid, ByVal destination As Object, ByVal flags As Object, ByRef problems As SPropProblem()) As [Error]
            problems = New SPropProblem() {}
            Dim dest = TryCast(destination, MAPIProp)
            If dest Is Nothing Then Return [Error].InvalidParameter
            Dim excluded As New HashSet(Of UInteger)(IdentityTags)
            If excludeProps IsNot Nothing Then
                For Each t In excludeProps
                    excluded.Add(CUInt(t))
                    excluded.Add((CUInt(t) And &HFFFF0000UI) Or If((CUInt(t) And &HFFFFUI) = &H1EUI, &H1FUI, If((CUInt(t) And &HFFFFUI) = &H1FUI, &H1EUI, CUInt(t) And &HFFFFUI)))
                Next
            End If
            For Each p In Props
                If Not excluded.Contains(p.Key) Then dest.Props(p.Key) = p.Value
            Next
            Dim src = TryCast(Me, Message), dst = TryCast(dest, Message)
            If src IsNot Nothing AndAlso dst IsNot Nothing Then
                dst.Rec.Recipients = src.Rec.Clone.Recipients
                dst.Rec.Attachments = src.Rec.Clone.Attachments
            End If
            Return [Error].Success
        End Function

        Public Function SaveChanges(Optional ByVal flags As Object = Nothing) As [Error]
            Return Persist()
        End Function
    End Class

    ''' <summary>A folder or other container that has contents and a hierarchy.</summary>
    Public Class MAPIContainer
        Inherits MAPIProp
        <Flags()> Public Enum FLAGS As UInteger
            Modify = 1
            Deferred = 8
            BestAccess = &H10
            Associated = &H40
            ConvenientDepth = 1
            Unicode = &H80000000UI
        End Enum
        Public Overridable Function GetContentsTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(New List(Of Dictionary(Of UInteger, Value)), Nothing)
            Return [Error].Success
        End Function
        Public Overridable Function GetHierarchyTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(New List(Of Dictionary(Of UInteger, Value)), Nothing)
            Return [Error].Success
        End Function
        Public Overridable Function OpenEntry(ByVal eid As ENTRYID, ByVal iid As Object, ByVal flags As Object, ByRef objType As MAPI.TYPE, ByRef obj As IUnknown) As [Error]
            Return [Error].NotFound
        End Function
    End Class

    ''' <summary>Opens a folder or message of a store by its entry ID.</summary>
    Friend Module Opener
        ''' <summary>Flags as callers pass them (any integer or enum), as unsigned bits.</summary>
        Friend Function Flg(ByVal flags As Object) As UInteger
            If flags Is Nothing Then Return 0UI
            Return CUInt(Convert.ToInt64(flags) And &HFFFFFFFFL)
        End Function
        Friend Function OpenInStore(ByVal store As StoreFiles, ByVal eid As ENTRYID, ByRef objType As MAPI.TYPE, ByRef obj As IUnknown) As [Error]
            Dim counter = If(eid Is Nothing, 1L, store.CounterOf(eid.ab))
            If counter < 0 Then Return [Error].InvalidEntryId
            Dim rec = store.LoadObject(counter)
            If rec Is Nothing Then Return [Error].NotFound
            If CInt(Raw(rec.Props, StoreFiles.PR_OBJECT_TYPE)) = StoreFiles.FolderObject Then
                objType = MAPI.TYPE.Folder
                obj = New IMAPIFolder(store, rec)
            Else
                objType = MAPI.TYPE.Message
                obj = New IMessage(store, rec)
            End If
            Return [Error].Success
        End Function
    End Module

    Public Class MAPIFolder
        Inherits MAPIContainer
        <Flags()> Public Enum FLAGS As UInteger
            MoveMessage = 1
            MessageDialog = 2
            OpenIfExists = 1
            DelMessages = 8
            DelSubfolders = 4
            Associated = &H40
            AssociatedMessages = &H40
            Unicode = &H80000000UI
        End Enum
        Public Enum MSGSTATUS As UInteger
            Highlighted = 1
            Tagged = 2
            Hidden = 4
            DelMarked = 8
        End Enum
        Friend ReadOnly Store As StoreFiles
        Friend Rec As Record

        Friend Sub New(ByVal store As StoreFiles, ByVal rec As Record)
            Me.Store = store : Me.Rec = rec : Me.Props = rec.Props
            Put(Props, &H340D0003UI, &H40000 Or &H3FFF)
        End Sub

        Friend Overrides Function Persist() As [Error]
            Put(Props, &H30080040UI, Date.UtcNow)
            Store.SaveObject(Rec)
            Return [Error].Success
        End Function

        Private Function Row(ByVal r As Record) As Dictionary(Of UInteger, Value)
            Dim d As New Dictionary(Of UInteger, Value)(r.Props)
            Dim eid = Raw(r.Props, StoreFiles.PR_ENTRYID)
            Put(d, &H10160102UI, eid)
            Put(d, &HFF60102UI, eid)
            Put(d, &H66700102UI, eid)
            If CInt(Raw(r.Props, StoreFiles.PR_OBJECT_TYPE)) = StoreFiles.FolderObject Then
                Put(d, &H36020003UI, Store.Children(r.Counter, StoreFiles.MessageObject).Count)
                Put(d, &H360A000BUI, Store.Children(r.Counter, StoreFiles.FolderObject).Count > 0)
            Else
                Put(d, &HE080003UI, r.Props.Values.Sum(Function(v) If(v.Raw Is Nothing, 0, If(TypeOf v.Raw Is Byte(), DirectCast(v.Raw, Byte()).Length, v.Raw.ToString.Length * 2))))
                Put(d, &HE1B000BUI, r.Attachments.Count > 0)
            End If
            Return d
        End Function

        ''' <summary>The contents rows, read from the store each time they are enumerated.</summary>
        Private Iterator Function ContentsRows(ByVal associated As Boolean) As IEnumerable(Of Dictionary(Of UInteger, Value))
            For Each r In Store.Children(Rec.Counter, StoreFiles.MessageObject)
                If CBool(If(Raw(r.Props, StoreFiles.PR_ASSOCIATED), False)) = associated Then Yield Row(r)
            Next
        End Function

        Public Overrides Function GetContentsTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            Dim associated = (Flg(flags) And &H40UI) <> 0
            table = New IMAPITable(ContentsRows(associated), New Tags() {CType(StoreFiles.PR_ENTRYID, Tags), CType(&H37001FUI, Tags), CType(&H1A001FUI, Tags)})
            Return [Error].Success
        End Function

        Public Overrides Function GetHierarchyTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            Dim rows As New List(Of Dictionary(Of UInteger, Value))
            Dim deep = (Flg(flags) And 1UI) <> 0
            AddChildren(Rec.Counter, 1, deep, rows)
            table = New IMAPITable(rows, New Tags() {CType(StoreFiles.PR_ENTRYID, Tags), CType(StoreFiles.PR_DISPLAY_NAME, Tags)})
            Return [Error].Success
        End Function

        Private Sub AddChildren(ByVal counter As Long, ByVal depth As Integer, ByVal deep As Boolean, ByVal rows As List(Of Dictionary(Of UInteger, Value)))
            For Each child In Store.Children(counter, StoreFiles.FolderObject)
                Dim d = Row(child)
                Put(d, &H30050003UI, depth)
                ' The store root's table gives short-term entry IDs; the long-term one stays in
                ' PR_LONGTERM_ENTRYID_FROM_TABLE.
                If Not Props.ContainsKey(StoreFiles.PR_PARENT_ENTRYID) Then Put(d, StoreFiles.PR_ENTRYID, Store.ShortTermFolderEntryID(child.Counter))
                rows.Add(d)
                If deep Then AddChildren(child.Counter, depth + 1, deep, rows)
            Next
        End Sub

        Public Overrides Function OpenEntry(ByVal eid As ENTRYID, ByVal iid As Object, ByVal flags As Object, ByRef objType As MAPI.TYPE, ByRef obj As IUnknown) As [Error]
            If eid Is Nothing Then objType = MAPI.TYPE.Folder : obj = Me : Return [Error].Success
            Return OpenInStore(Store, eid, objType, obj)
        End Function

        Public Function CreateMessage(ByVal iid As Object, ByVal flags As Object, ByRef message As IMessage) As [Error]
            message = New IMessage(Store, Store.NewMessageRecord(Rec.Counter, (Flg(flags) And &H40UI) <> 0))
            Return [Error].Success
        End Function

        Public Function CreateFolder(ByVal folderType As Integer, ByVal name As String, ByVal comment As String, ByVal iid As Object, ByVal flags As Object, ByRef folder As IMAPIFolder) As [Error]
            Dim existing = Store.Children(Rec.Counter, StoreFiles.FolderObject).FirstOrDefault(Function(r) String.Equals(CStr(Raw(r.Props, StoreFiles.PR_DISPLAY_NAME)), name, StringComparison.OrdinalIgnoreCase))
            If existing IsNot Nothing Then
                If (Flg(flags) And 1UI) = 0 Then Return [Error].Collision
                folder = New IMAPIFolder(Store, existing)
                Return [Error].Success
            End If
            Dim created = Store.NewFolderRecord(Rec.Counter, name)
            If Not String.IsNullOrEmpty(comment) Then Put(created.Props, &H3004001FUI, comment)
            Put(created.Props, &H36010003UI, folderType)
            Store.SaveObject(created)
            folder = New IMAPIFolder(Store, created)
            Return [Error].Success
        End Function

        Public Function DeleteFolder(ByVal eid As ENTRYID, ByVal uiParam As Object, ByVal progress As Object, ByVal flags As Object) As [Error]
            Dim counter = Store.CounterOf(eid.ab)
            If Store.LoadObject(counter) Is Nothing Then Return [Error].NotFound
            DeleteTree(counter)
            Return [Error].Success
        End Function

        Private Sub DeleteTree(ByVal counter As Long)
            For Each m In Store.Children(counter, StoreFiles.MessageObject)
                Store.DeleteObject(m.Counter)
            Next
            For Each f In Store.Children(counter, StoreFiles.FolderObject)
                DeleteTree(f.Counter)
            Next
            Store.DeleteObject(counter)
        End Sub

        Public Function DeleteMessages(ByVal eids As ENTRYID(), ByVal uiParam As Object, ByVal progress As Object, ByVal flags As Object) As [Error]
            Dim result = [Error].Success
            For Each eid In eids
                Dim c = Store.CounterOf(eid.ab)
                If c < 0 OrElse Store.LoadObject(c) Is Nothing Then result = [Error].ErrorsReturned : Continue For
                Store.DeleteObject(c)
            Next
            Return result
        End Function

        ''' <summary>Copies (or moves) messages into another folder, of this store or another.</summary>
        Public Function CopyMessages(ByVal eids As ENTRYID(), ByVal iid As Object, ByVal destination As Object, ByVal uiParam As Object, ByVal progress As Object, ByVal flags As Object) As [Error]
            Dim dest = TryCast(destination, MAPIFolder)
            If dest Is Nothing Then Return [Error].InvalidParameter
            For Each eid In eids
                Dim c = Store.CounterOf(eid.ab)
                Dim src = If(c < 0, Nothing, Store.LoadObject(c))
                If src Is Nothing Then Return [Error].NotFound
                Dim copy = dest.Store.NewMessageRecord(dest.Rec.Counter, CBool(If(Raw(src.Props, StoreFiles.PR_ASSOCIATED), False)))
                For Each p In src.Props
                    If Not IdentityTags.Contains(p.Key) Then copy.Props(p.Key) = p.Value
                Next
                copy.Recipients = src.Clone.Recipients
                copy.Attachments = src.Clone.Attachments
                dest.Store.SaveObject(copy)
                If (Flg(flags) And 1UI) <> 0 Then Store.DeleteObject(c)
            Next
            Return [Error].Success
        End Function

        Public Function GetMessageStatus(ByVal eid As ENTRYID, ByRef status As MSGSTATUS) As [Error]
            Dim c = Store.CounterOf(eid.ab)
            If c < 0 OrElse Store.LoadObject(c) Is Nothing Then Return [Error].NotFound
            status = 0
            Return [Error].Success
        End Function


        Public Overrides Function OpenProperty(ByVal tag As Tags, ByVal iid As Guid, ByVal options As Object, ByVal flags As Object, ByRef obj As IUnknown) As [Error]
            If iid = IExchangeModifyTable.IID AndAlso (CUInt(tag) = CUInt(Tags.PR_ACL_TABLE) OrElse CUInt(tag) = CUInt(Tags.PR_RULES_TABLE)) Then
                obj = New IExchangeModifyTable(Me, CUInt(tag))
                Return [Error].Success
            End If
            Return MyBase.OpenProperty(tag, iid, options, flags, obj)
        End Function
    End Class

    Public Class Message
        Inherits MAPIProp
        <Flags()> Public Enum FLAGS As UInteger
            MAPI_MODIFY = 1
            MAPI_DEFERRED_ERRORS = 8
            MAPI_BEST_ACCESS = &H10
        End Enum
        Friend ReadOnly Store As StoreFiles
        Friend Rec As Record
        Public Const PR_ROWID As UInteger = &H30000003UI
        Public Const PR_ATTACH_NUM As UInteger = &HE210003UI

        Friend Sub New(ByVal store As StoreFiles, ByVal rec As Record)
            Me.Store = store : Me.Rec = rec : Me.Props = rec.Props
            Put(Props, &H340D0003UI, &H40000 Or &H3FFF)
        End Sub

        Friend Overrides Function Persist() As [Error]
            If Store Is Nothing Then Return [Error].Success
            Put(Props, &H30080040UI, Date.UtcNow)
            Put(Props, &HE1B000BUI, Rec.Attachments.Count > 0)
            Store.SaveObject(Rec)
            Return [Error].Success
        End Function

        Public Function GetRecipientTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Rec.Recipients, Nothing)
            Return [Error].Success
        End Function

        ''' <summary>Adds (2), modifies (4) or removes (8) recipient rows, by PR_ROWID; 0 replaces all.</summary>
        Public Function ModifyRecipients(ByVal flags As Integer, ByVal entries As ADRENTRY()) As [Error]
            If flags = 0 Then Rec.Recipients.Clear()
            For Each e In entries
                Dim d As New Dictionary(Of UInteger, Value)
                For Each v In e.PropVals
                    If v IsNot Nothing Then d(CUInt(v.PropTag)) = v
                Next
                Dim rowId = If(d.ContainsKey(PR_ROWID), CInt(d(PR_ROWID).Raw), -1)
                Dim existing = Rec.Recipients.FirstOrDefault(Function(r) r.ContainsKey(PR_ROWID) AndAlso CInt(r(PR_ROWID).Raw) = rowId)
                Select Case flags
                    Case 8
                        If existing Is Nothing Then Return [Error].NotFound
                        Rec.Recipients.Remove(existing)
                    Case 4
                        If existing Is Nothing Then Return [Error].NotFound
                        For Each p In d : existing(p.Key) = p.Value : Next
                    Case Else
                        Put(d, PR_ROWID, CInt(Rec.NextRowId))
                        Rec.NextRowId += 1
                        Rec.Recipients.Add(d)
                End Select
            Next
            Return [Error].Success
        End Function

        Public Function GetAttachmentTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Rec.Attachments, New Tags() {CType(PR_ATTACH_NUM, Tags)})
            Return [Error].Success
        End Function

        Public Function OpenAttach(ByVal number As Integer, ByVal iid As Object, ByVal flags As Object, ByRef attach As IAttachment) As [Error]
            Dim a = Rec.Attachments.FirstOrDefault(Function(r) CInt(r(PR_ATTACH_NUM).Raw) = number)
            If a Is Nothing Then Return [Error].NotFound
            attach = New IAttachment(Me, a)
            Return [Error].Success
        End Function

        Public Function CreateAttach(ByVal iid As Object, ByVal flags As Object, ByRef number As Integer, ByRef attach As IAttachment) As [Error]
            Dim a As New Dictionary(Of UInteger, Value)
            number = CInt(Rec.NextRowId)
            Rec.NextRowId += 1
            Put(a, PR_ATTACH_NUM, number)
            Put(a, StoreFiles.PR_OBJECT_TYPE, 7)
            Rec.Attachments.Add(a)
            attach = New IAttachment(Me, a)
            Return [Error].Success
        End Function

        Public Function DeleteAttach(ByVal number As UInteger, ByVal uiParam As Object, ByVal progress As Object, ByVal flags As Object) As [Error]
            Dim a = Rec.Attachments.FirstOrDefault(Function(r) CInt(r(PR_ATTACH_NUM).Raw) = CInt(number))
            If a Is Nothing Then Return [Error].NotFound
            Rec.Attachments.Remove(a)
            Return [Error].Success
        End Function

        ''' <summary>There is no transport: a submitted message is marked sent and stays where it is.</summary>
        Public Function SubmitMessage(ByVal flags As Object) As [Error]
            Put(Props, StoreFiles.PR_MESSAGE_FLAGS, CInt(If(Raw(Props, StoreFiles.PR_MESSAGE_FLAGS), 0)) And Not 8 Or 4)
            Return Persist()
        End Function
    End Class

    Public Class Attach
        Inherits MAPIProp
        Private ReadOnly Owner As Message
        Friend Sub New(ByVal owner As Message, ByVal props As Dictionary(Of UInteger, Value))
            Me.Owner = owner : Me.Props = props
        End Sub
        ''' <summary>An attachment is written with its message.</summary>
        Friend Overrides Function Persist() As [Error]
            Return [Error].Success
        End Function
    End Class

    Public Class MsgStore
        Inherits MAPIProp
        <Flags()> Public Enum FLAGS As UInteger
            Modify = 1
            LogoffNoWait = 1
            LogoffOrderly = 2
            BestAccess = &H10
        End Enum
        Friend ReadOnly Store As StoreFiles
        Private ReadOnly Sinks As New Dictionary(Of UInteger, IMAPIAdviseSink)

        Friend Sub New(ByVal store As StoreFiles)
            Me.Store = store : Me.Props = store.StoreRecord.Props
        End Sub
        Friend Overrides Function Persist() As [Error]
            Store.SaveStore()
            Return [Error].Success
        End Function
        Public Function OpenEntry(ByVal eid As ENTRYID, ByVal iid As Object, ByVal flags As Object, ByRef objType As MAPI.TYPE, ByRef obj As IUnknown) As [Error]
            Return OpenInStore(Store, eid, objType, obj)
        End Function
        Public Function CompareEntryIDs(ByVal id1 As ENTRYID, ByVal id2 As ENTRYID, ByRef result As Boolean) As [Error]
            result = id1 IsNot Nothing AndAlso id2 IsNot Nothing AndAlso Store.CounterOf(id1.ab) = Store.CounterOf(id2.ab) AndAlso Store.CounterOf(id1.ab) > 0
            Return [Error].Success
        End Function
        Public Function Advise(ByVal eid As ENTRYID, ByVal eventMask As Object, ByVal sink As IMAPIAdviseSink, ByRef connection As UInteger) As [Error]
            connection = CUInt(Sinks.Count + 1)
            Sinks(connection) = sink
            Return [Error].Success
        End Function
        Public Function Unadvise(ByVal connection As UInteger) As [Error]
            Return If(Sinks.Remove(connection), [Error].Success, [Error].NotFound)
        End Function
        ''' <summary>The receive folder of a message class, the longest matching class prefix.</summary>
        Public Function GetReceiveFolder(ByVal messageClass As String, ByVal flags As Object, ByRef eid As ENTRYID, ByRef explicitClass As String) As [Error]
            Dim best = Store.StoreRecord.Rows.Where(Function(r) (messageClass & ".").StartsWith(CStr(r(&H1A001FUI).Raw) & ".", StringComparison.OrdinalIgnoreCase)).
                OrderByDescending(Function(r) CStr(r(&H1A001FUI).Raw).Length).FirstOrDefault
            If best Is Nothing Then Return [Error].NotFound
            eid = ENTRYID.Create(DirectCast(best(StoreFiles.PR_ENTRYID).Raw, Byte()))
            explicitClass = CStr(best(&H1A001FUI).Raw)
            Return [Error].Success
        End Function
        Public Function GetReceiveFolderTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Store.StoreRecord.Rows, Nothing)
            Return [Error].Success
        End Function
        Public Function StoreLogoff(ByRef flags As FLAGS) As [Error]
            Return [Error].Success
        End Function
    End Class

    ''' <summary>A logon to a profile: its stores are those of the profile's store providers.</summary>
    Public Class MAPISession
        Inherits Unknown
        <Flags()> Public Enum FLAGS As UInteger
            LogonUI = 1
            NewSession = 2
            AllowOthers = 8
            NoDialog = 8
            ExplicitProfile = &H10
            BestAccess = &H10
            Extended = &H20
            ForceDownload = &H1000
            NoMail = &H8000
            Unicode = &H80000000UI
        End Enum
        Friend ReadOnly ProfileName As String
        Friend Sub New(ByVal profileName As String)
            Me.ProfileName = profileName
        End Sub

        Friend Function StoreRows() As List(Of Dictionary(Of UInteger, Value))
            Dim rows As New List(Of Dictionary(Of UInteger, Value))
            For Each svc In Profiles.Services(ProfileName)
                Dim svcUid = New Guid(DirectCast(Raw(svc.Props, Profiles.PR_SERVICE_UID), Byte()))
                Dim globalUid = Raw(svc.Props, Profiles.PR_EMSMDB_SECTION_UID)
                Dim globalSec = If(globalUid Is Nothing, Nothing, Profiles.LoadSection(ProfileName, New Guid(DirectCast(globalUid, Byte()))))
                If globalSec Is Nothing Then Continue For
                ' The mailbox DN (PR_PROFILE_USER) and home server (PR_PROFILE_HOME_SERVER), in
                ' either string width.
                Dim dn = CStr(If(Raw(globalSec.Props, &H6603001EUI), Raw(globalSec.Props, &H6603001FUI)))
                Dim server = CStr(If(Raw(globalSec.Props, &H6602001EUI), If(Raw(globalSec.Props, &H6602001FUI), "")))
                If String.IsNullOrEmpty(dn) Then Continue For
                For Each prov In Profiles.Providers(ProfileName, svcUid)
                    Dim ptype = CInt(If(Raw(prov.Props, Profiles.PR_PROFILE_TYPE), 0))
                    If ptype <> 1 AndAlso ptype <> 3 Then Continue For
                    Dim files = StoreFiles.Open(If(ptype = 3, "/o=Public", dn), server, ptype = 3)
                    Dim d As New Dictionary(Of UInteger, Value)
                    Put(d, &H3400000BUI, ptype = 1)
                    Put(d, &H3001001EUI, CStr(Raw(files.StoreRecord.Props, StoreFiles.PR_DISPLAY_NAME)))
                    Put(d, &H3006001EUI, CStr(Raw(prov.Props, Profiles.PR_DISPLAY_NAME)))
                    Put(d, StoreFiles.PR_ENTRYID, files.StoreEntryID)
                    Put(d, StoreFiles.PR_OBJECT_TYPE, 1)
                    Put(d, Profiles.PR_RESOURCE_TYPE, 33)
                    Put(d, &H34140102UI, Raw(files.StoreRecord.Props, &H34140102UI))
                    Put(d, StoreFiles.PR_RECORD_KEY, files.StoreGuid.ToByteArray)
                    rows.Add(d)
                Next
            Next
            Return rows
        End Function

        Public Function GetMsgStoresTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(StoreRows(), Nothing)
            Return [Error].Success
        End Function

        Public Function OpenMsgStore(ByVal uiParam As Object, ByVal eid As ENTRYID, ByVal iid As Object, ByVal flags As Object, ByRef store As IMsgStore) As [Error]
            Dim files = If(eid Is Nothing, Nothing, StoreFiles.FromStoreEntryID(eid.ab))
            If files Is Nothing Then Return [Error].InvalidEntryId
            store = New IMsgStore(files)
            Return [Error].Success
        End Function

        ''' <summary>Opens a store, folder, message or address entry by its entry ID.</summary>
        Public Function OpenEntry(ByVal eid As ENTRYID, ByVal iid As Object, ByVal flags As Object, ByRef objType As MAPI.TYPE, ByRef obj As IUnknown) As [Error]
            If TypeOf eid Is EntryIds.ABUSERPERMANENTENTRYID Then
                Dim dn = DirectCast(eid, EntryIds.ABUSERPERMANENTENTRYID).Addr
                Dim d As New Dictionary(Of UInteger, Value)
                Put(d, StoreFiles.PR_ENTRYID, eid.ab)
                Put(d, &H3003001FUI, dn)
                Put(d, &H3002001FUI, "EX")
                Put(d, &H3001001FUI, dn.Substring(dn.LastIndexOf("="c) + 1))
                Put(d, StoreFiles.PR_OBJECT_TYPE, 6)
                Put(d, &H39000003UI, 0)
                Using md5 = System.Security.Cryptography.MD5.Create
                    Put(d, &H8C6D0102UI, md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(dn.ToUpperInvariant)))
                End Using
                objType = MAPI.TYPE.MailUser
                obj = New IMailUser(d)
                Return [Error].Success
            End If
            For Each row In StoreRows()
                Dim files = StoreFiles.FromStoreEntryID(DirectCast(row(StoreFiles.PR_ENTRYID).Raw, Byte()))
                If files.StoreEntryID.SequenceEqual(eid.ab) Then objType = MAPI.TYPE.Store : obj = New IMsgStore(files) : Return [Error].Success
                If files.CounterOf(eid.ab) >= 0 Then Return OpenInStore(files, eid, objType, obj)
            Next
            Return [Error].NotFound
        End Function

        Public Function Logoff(ByVal uiParam As Object, ByVal flags As Object, ByVal reserved As Object) As [Error]
            Return [Error].Success
        End Function
    End Class

    ''' <summary>A table of rows: columns, restriction, sort order and a cursor.</summary>
    Public Class MAPITable
        Inherits Unknown
        ' The rows are read again from their source at each query, so the table follows its
        ' folder as MAPI's tables do (a message made after it was opened is seen).
        Private ReadOnly Source As IEnumerable(Of Dictionary(Of UInteger, Value))
        Private AllRows As List(Of Dictionary(Of UInteger, Value))
        Private View As List(Of Dictionary(Of UInteger, Value))
        Private Columns As Tags()
        Private Restriction As MapiRestrictions.Restriction
        Private Sort As SortOrderSet
        Private Cursor As Integer

        Friend Sub New(ByVal rows As IEnumerable(Of Dictionary(Of UInteger, Value)), ByVal columns As Tags())
            Source = rows
            Me.Columns = columns
            Rebuild()
        End Sub

        Private Shared Function GetValue(ByVal row As Dictionary(Of UInteger, Value), ByVal tag As Tags) As Value
            Dim v As Value = Nothing
            If row.TryGetValue(CUInt(tag), v) Then Return v
            Dim t = CUInt(tag) And &HFFFFUI
            If t = &H1EUI OrElse t = &H1FUI Then
                If row.TryGetValue((CUInt(tag) And &HFFFF0000UI) Or If(t = &H1EUI, &H1FUI, &H1EUI), v) Then Return Value.Create(tag, v.Raw)
            End If
            Return Nothing
        End Function

        Private Sub Rebuild()
            AllRows = Source.ToList
            Dim q = AllRows.AsEnumerable
            If Restriction IsNot Nothing Then q = q.Where(Function(r) Restriction.Matches(Function(t) GetValue(r, t)))
            If Sort IsNot Nothing AndAlso Sort.Segments.Length > 0 Then
                Dim ordered As IOrderedEnumerable(Of Dictionary(Of UInteger, Value)) = Nothing
                For Each s In Sort.Segments
                    Dim tag = s.Tag
                    Dim key As Func(Of Dictionary(Of UInteger, Value), Object) = Function(r) If(GetValue(r, tag) Is Nothing, Nothing, GetValue(r, tag).Raw)
                    If ordered Is Nothing Then
                        ordered = If(s.Order = SortOrder.TYPE.Descending, q.OrderByDescending(key, Comparer(Of Object).Default), q.OrderBy(key, Comparer(Of Object).Default))
                    Else
                        ordered = If(s.Order = SortOrder.TYPE.Descending, ordered.ThenByDescending(key, Comparer(Of Object).Default), ordered.ThenBy(key, Comparer(Of Object).Default))
                    End If
                Next
                q = ordered
            End If
            View = q.ToList
        End Sub

        Private Function ColumnsNow() As Tags()
            If Columns IsNot Nothing Then Return Columns
            Dim all As New List(Of UInteger)
            For Each r In AllRows
                For Each k In r.Keys
                    If Not all.Contains(k) Then all.Add(k)
                Next
            Next
            Return all.Select(Function(k) CType(k, Tags)).ToArray
        End Function

        Public Function SetColumns(ByVal tags As Tags(), ByVal flags As Object) As [Error]
            Columns = tags
            Return [Error].Success
        End Function
        Public Function QueryColumns(ByVal flags As Object, ByRef tags As Tags()) As [Error]
            tags = ColumnsNow()
            Return [Error].Success
        End Function
        Public Function SortTable(ByVal sortSet As SortOrderSet, ByVal flags As Object) As [Error]
            Sort = sortSet : Rebuild() : Cursor = 0
            Return [Error].Success
        End Function
        Public Function Restrict(ByVal restriction As MapiRestrictions.Restriction, ByVal flags As Object) As [Error]
            Me.Restriction = restriction : Rebuild() : Cursor = 0
            Return [Error].Success
        End Function
        Public Function SeekRow(ByVal bookmark As Object, ByVal rowCount As Integer, ByRef sought As Object) As [Error]
            Rebuild()
            Cursor = Math.Max(0, Math.Min(View.Count, If(CInt(If(bookmark, 0)) = 2, View.Count, If(CInt(If(bookmark, 0)) = 1, Cursor, 0)) + rowCount))
            sought = rowCount
            Return [Error].Success
        End Function
        Public Function GetRowCount(ByRef count As Integer) As [Error]
            Rebuild()
            count = View.Count
            Return [Error].Success
        End Function
        ''' <summary>Reads up to count rows from the cursor as values(row, column); missing values are
        ''' error values of the column's tag.</summary>
        Public Function QueryRows(ByVal count As Integer, ByVal flags As Object, ByRef rows As Value(,)) As [Error]
            Rebuild()
            Dim cols = ColumnsNow()
            Dim n = Math.Max(0, Math.Min(count, View.Count - Cursor))
            rows = New Value(n - 1, cols.Length - 1) {}
            For i = 0 To n - 1
                For c = 0 To cols.Length - 1
                    Dim v = GetValue(View(Cursor + i), cols(c))
                    rows(i, c) = If(v, New MapiTypes.MapiError(CType((CUInt(cols(c)) And &HFFFF0000UI) Or &HAUI, Tags), [Error].NotFound))
                Next
            Next
            Cursor += n
            Return [Error].Success
        End Function
    End Class

    Public Class ProfAdmin
        Inherits Unknown
        Public Function CreateProfile(ByVal name As String, ByVal password As String, ByVal uiParam As Object, ByVal flags As Object) As [Error]
            If String.IsNullOrEmpty(name) Then Return [Error].InvalidParameter
            If Profiles.Exists(name) Then Return [Error].NoAccess
            IO.Directory.CreateDirectory(Profiles.Folder(name))
            Dim globalSection As New Record
            Put(globalSection.Props, Profiles.PR_PROFILE_NAME, name)
            Profiles.SaveSection(name, New Guid(WellKnownValues.ProfileSections.Global), globalSection)
            Return [Error].Success
        End Function
        Public Function DeleteProfile(ByVal name As String, ByVal flags As Object) As [Error]
            If Not Profiles.Exists(name) Then Return [Error].NotFound
            IO.Directory.Delete(Profiles.Folder(name), True)
            Return [Error].Success
        End Function
        Public Function GetProfileTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Profiles.Names.Select(Function(n)
                                                             Dim d As New Dictionary(Of UInteger, Value)
                                                             Put(d, &H3001001EUI, n)
                                                             Return d
                                                         End Function), New Tags() {CType(&H3001001EUI, Tags)})
            Return [Error].Success
        End Function
        Public Function AdminServices(ByVal name As String, ByVal password As String, ByVal uiParam As Object, ByVal flags As Object, ByRef admin As IMsgServiceAdmin) As [Error]
            If Not Profiles.Exists(name) Then Return [Error].NotFound
            admin = New IMsgServiceAdmin(name)
            Return [Error].Success
        End Function
    End Class

    Public Class MsgServiceAdmin
        Inherits Unknown
        <Flags()> Public Enum FLAGS As UInteger
            MAPI_MODIFY = 1
            SERVICE_UI_ALWAYS = 2
            SERVICE_UI_ALLOWED = &H10
            MAPI_FORCE_ACCESS = &H80000
        End Enum
        Friend ReadOnly ProfileName As String
        Friend Sub New(ByVal profileName As String)
            Me.ProfileName = profileName
        End Sub
        Public Function CreateMsgService(ByVal service As String, ByVal displayName As String, ByVal uiParam As Object, ByVal flags As Object) As [Error]
            Profiles.AddService(ProfileName, service, displayName)
            Return [Error].Success
        End Function
        Public Function GetMsgServiceTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Profiles.Services(ProfileName).Select(Function(r) r.Props), New Tags() {CType(Profiles.PR_SERVICE_UID, Tags), CType(Profiles.PR_SERVICE_NAME, Tags)})
            Return [Error].Success
        End Function
        ''' <summary>Opens (or, to modify, creates) a section of the profile.</summary>
        Public Function OpenProfileSection(ByVal uid As Guid, ByVal iid As Object, ByVal flags As Object, ByRef section As IProfSect) As [Error]
            If Profiles.LoadSection(ProfileName, uid) Is Nothing AndAlso (Flg(flags) And 1UI) = 0 Then Return [Error].NotFound
            section = New IProfSect(ProfileName, uid)
            Return [Error].Success
        End Function
        Public Function AdminProviders(ByVal uid As Guid, ByVal flags As Object, ByRef admin As IProviderAdmin) As [Error]
            If Profiles.LoadSection(ProfileName, uid) Is Nothing Then Return [Error].NotFound
            admin = New IProviderAdmin(ProfileName, uid)
            Return [Error].Success
        End Function
        ''' <summary>Configures a service: its properties go to the service section (no dialog here).</summary>
        Public Function ConfigureMsgService(ByVal uid As Guid, ByVal uiParam As Object, ByVal flags As Object, ByVal props As Value()) As [Error]
            Dim rec = Profiles.LoadSection(ProfileName, uid)
            If rec Is Nothing Then Return [Error].NotFound
            If props IsNot Nothing Then
                For Each v In props
                    rec.Props(CUInt(v.PropTag)) = v
                Next
            End If
            Profiles.SaveSection(ProfileName, uid, rec)
            Return [Error].Success
        End Function
    End Class

    Public Class ProviderAdmin
        Inherits Unknown
        <Flags()> Public Enum FLAGS As UInteger
            MAPI_MODIFY = 1
            MAPI_FORCE_ACCESS = &H80000
        End Enum
        Private ReadOnly ProfileName As String
        Private ReadOnly ServiceUid As Guid
        Friend Sub New(ByVal profileName As String, ByVal serviceUid As Guid)
            Me.ProfileName = profileName : Me.ServiceUid = serviceUid
        End Sub
        Public Function GetProviderTable(ByVal flags As Object, ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Profiles.Providers(ProfileName, ServiceUid).Select(Function(r) r.Props), New Tags() {CType(Profiles.PR_PROVIDER_UID, Tags)})
            Return [Error].Success
        End Function
        Public Function CreateProvider(ByVal name As String, ByVal props As Value(), ByVal uiParam As Object, ByVal flags As Object, ByRef uid As Guid) As [Error]
            Dim rec = Profiles.AddProvider(ProfileName, ServiceUid, name, 33)
            uid = New Guid(DirectCast(Raw(rec.Props, Profiles.PR_PROVIDER_UID), Byte()))
            If props IsNot Nothing Then
                For Each v In props
                    rec.Props(CUInt(v.PropTag)) = v
                Next
                Profiles.SaveSection(ProfileName, uid, rec)
            End If
            Return [Error].Success
        End Function
        Public Function DeleteProvider(ByVal uid As Guid) As [Error]
            Dim f = Profiles.SectionFile(ProfileName, uid)
            If Not IO.File.Exists(f) Then Return [Error].NotFound
            IO.File.Delete(f)
            Return [Error].Success
        End Function
        Public Function OpenProfileSection(ByVal uid As Guid, ByVal iid As Object, ByVal flags As Object, ByRef section As IProfSect) As [Error]
            If Profiles.LoadSection(ProfileName, uid) Is Nothing AndAlso (Flg(flags) And 1UI) = 0 Then Return [Error].NotFound
            section = New IProfSect(ProfileName, uid)
            Return [Error].Success
        End Function
    End Class

    ''' <summary>A profile section: its properties are saved to the section file.</summary>
    Public Class ProfSect
        Inherits MAPIProp
        Private ReadOnly ProfileName As String
        Private ReadOnly Uid As Guid
        Private ReadOnly Rec As Record
        Friend Sub New(ByVal profileName As String, ByVal uid As Guid)
            Me.ProfileName = profileName : Me.Uid = uid
            Rec = If(Profiles.LoadSection(profileName, uid), New Record)
            Props = Rec.Props
        End Sub
        Friend Overrides Function Persist() As [Error]
            Profiles.SaveSection(ProfileName, Uid, Rec)
            Return [Error].Success
        End Function
        ''' <summary>As in MAPI, a change to a profile section is kept at once.</summary>
        Friend Overrides Sub Changed()
            Persist()
        End Sub
    End Class

    ''' <summary>An address-book entry, built from its entry ID (there is no directory behind it).</summary>
    Public Class MailUser
        Inherits MAPIProp
        Friend Sub New(ByVal props As Dictionary(Of UInteger, Value))
            Me.Props = props
        End Sub
    End Class

    Public Class DistList
        Inherits MAPIContainer
        Friend Sub New(ByVal props As Dictionary(Of UInteger, Value))
            Me.Props = props
        End Sub
    End Class

    ''' <summary>The ACL or rules table of a folder, read with GetTable and changed with ModifyTable.</summary>
    Public Class ExchangeModifyTable
        Inherits Unknown
        <Flags()> Public Enum FLAGS As UInteger
            ROWLIST_REPLACE = 1
            RECONCILE_ENTRIES = 1
        End Enum
        Public Const PR_MEMBER_ID As UInteger = &H66710014UI
        Public Const PR_MEMBER_ENTRYID As UInteger = &HFFF0102UI
        Public Const PR_MEMBER_RIGHTS As UInteger = &H66730003UI
        Public Const PR_MEMBER_NAME As UInteger = &H6672001FUI
        Public Const PR_RULE_ID As UInteger = &H66740014UI
        Private ReadOnly Folder As MAPIFolder
        Private ReadOnly IsAcl As Boolean

        Friend Sub New(ByVal owner As MAPIProp, ByVal kind As UInteger)
            Folder = DirectCast(owner, MAPIFolder)
            IsAcl = (kind = CUInt(Tags.PR_ACL_TABLE))
        End Sub

        Private ReadOnly Property Rows As List(Of Dictionary(Of UInteger, Value))
            Get
                Dim rec = If(Folder.Store.LoadObject(Folder.Rec.Counter), Folder.Rec)
                Folder.Rec.Rows = rec.Rows : Folder.Rec.RulesRows = rec.RulesRows : Folder.Rec.NextRowId = Math.Max(Folder.Rec.NextRowId, rec.NextRowId)
                If IsAcl Then
                    If Not Folder.Rec.Rows.Any(Function(r) CLng(r(PR_MEMBER_ID).Raw) = 0) Then Folder.Rec.Rows.Add(AclRow(0, "Default", 0))
                    If Not Folder.Rec.Rows.Any(Function(r) CLng(r(PR_MEMBER_ID).Raw) = -1) Then Folder.Rec.Rows.Add(AclRow(-1, "Anonymous", 0))
                    Return Folder.Rec.Rows
                End If
                Return Folder.Rec.RulesRows
            End Get
        End Property

        Private Shared Function AclRow(ByVal id As Long, ByVal name As String, ByVal rights As Integer) As Dictionary(Of UInteger, Value)
            Dim d As New Dictionary(Of UInteger, Value)
            Put(d, PR_MEMBER_ID, id)
            Put(d, PR_MEMBER_NAME, name)
            Put(d, PR_MEMBER_RIGHTS, rights)
            Put(d, PR_MEMBER_ENTRYID, New Byte() {})
            Return d
        End Function

        Private Shared ReadOnly AclColumns As Tags() = {CType(PR_MEMBER_ID, Tags), CType(PR_MEMBER_ENTRYID, Tags), CType(PR_MEMBER_RIGHTS, Tags), CType(PR_MEMBER_NAME, Tags)}
        Private Shared ReadOnly RuleColumns As Tags() = {Tags.PR_RULE_ID, Tags.PR_RULE_SEQUENCE, Tags.PR_RULE_STATE, Tags.PR_RULE_USER_FLAGS, Tags.PR_RULE_CONDITION, Tags.PR_RULE_ACTIONS, Tags.PR_RULE_PROVIDER, Tags.PR_RULE_NAME, Tags.PR_RULE_LEVEL, Tags.PR_RULE_PROVIDER_DATA}

        Public Function GetTable(ByRef table As IMAPITable) As [Error]
            table = New IMAPITable(Rows, If(IsAcl, AclColumns, RuleColumns))
            Return [Error].Success
        End Function

        ''' <summary>Adds, changes or removes rows (by PR_MEMBER_ID or PR_RULE_ID); ROWLIST_REPLACE on the
        ''' ACL first drops every member but Default and Anonymous.</summary>
        Public Function ModifyTable(ByVal flags As Object, ByVal entries As ROWENTRY()) As [Error]
            Dim list = Rows
            Dim idTag = If(IsAcl, PR_MEMBER_ID, PR_RULE_ID)
            If IsAcl AndAlso (Flg(flags) And 1UI) <> 0 Then list.RemoveAll(Function(r) CLng(r(PR_MEMBER_ID).Raw) > 0)
            For Each e In entries
                Dim d As New Dictionary(Of UInteger, Value)
                For Each v In e.PropVals
                    If v IsNot Nothing Then d(CUInt(v.PropTag)) = v
                Next
                Dim id As Long = If(d.ContainsKey(idTag), CLng(d(idTag).Raw), Long.MinValue)
                Dim existing = list.FirstOrDefault(Function(r) r.ContainsKey(idTag) AndAlso CLng(r(idTag).Raw) = id)
                Select Case e.RowFlags
                    Case ROWENTRY.FLAGS.ROW_REMOVE
                        If existing Is Nothing Then Return [Error].NotFound
                        list.Remove(existing)
                    Case ROWENTRY.FLAGS.ROW_MODIFY
                        If existing Is Nothing Then
                            If Not IsAcl OrElse id <> Long.MinValue Then Return [Error].NotFound
                            existing = AddRow(list, d)
                        End If
                        For Each p In d : existing(p.Key) = p.Value : Next
                    Case Else
                        AddRow(list, d)
                End Select
            Next
            Folder.Store.SaveObject(Folder.Rec)
            Return [Error].Success
        End Function

        Private Function AddRow(ByVal list As List(Of Dictionary(Of UInteger, Value)), ByVal d As Dictionary(Of UInteger, Value)) As Dictionary(Of UInteger, Value)
            Dim id = Folder.Rec.NextRowId
            Folder.Rec.NextRowId += 1
            Put(d, If(IsAcl, PR_MEMBER_ID, PR_RULE_ID), id)
            If IsAcl AndAlso d.ContainsKey(PR_MEMBER_ENTRYID) Then
                Dim eid = ENTRYID.Create(DirectCast(d(PR_MEMBER_ENTRYID).Raw, Byte()))
                If TypeOf eid Is EntryIds.ABUSERPERMANENTENTRYID Then
                    Dim dn = DirectCast(eid, EntryIds.ABUSERPERMANENTENTRYID).Addr
                    Put(d, PR_MEMBER_NAME, dn.Substring(dn.LastIndexOf("="c) + 1))
                End If
            End If
            list.Add(d)
            Return d
        End Function
    End Class

    ''' <summary>Mailbox and public folder tables of a server: the stores kept here.</summary>
    Public Class ExchangeManageStore3
        Inherits Unknown
        Public Function GetMailboxTableOffset(ByVal serverDN As String, ByRef table As IMAPITable, ByVal flags As Object, ByVal offset As UInteger) As [Error]
            Dim rows As New List(Of Dictionary(Of UInteger, Value))
            Dim dir = IO.Path.Combine(Root, "Stores")
            If IO.Directory.Exists(dir) Then
                For Each f In IO.Directory.GetDirectories(dir)
                    Dim rec = Load(IO.Path.Combine(f, "store.obj"))
                    If rec Is Nothing OrElse Not rec.Props.ContainsKey(StoreFiles.PR_MAILBOX_OWNER_ENTRYID) Then Continue For
                    Dim d As New Dictionary(Of UInteger, Value)
                    Put(d, &H3001001FUI, Raw(rec.Props, StoreFiles.PR_DISPLAY_NAME))
                    Put(d, &H3003001EUI, DirectCast(ENTRYID.Create(DirectCast(Raw(rec.Props, StoreFiles.PR_MAILBOX_OWNER_ENTRYID), Byte())), EntryIds.ABUSERPERMANENTENTRYID).Addr)
                    Put(d, &HE080003UI, 0)
                    rows.Add(d)
                Next
            End If
            table = New IMAPITable(rows.Skip(CInt(offset)), Nothing)
            Return [Error].Success
        End Function
    End Class

    Public Class ExchangeManageStore4
        Inherits ExchangeManageStore3
        Public Function GetPublicFolderTableOffset(ByVal serverDN As String, ByRef table As IMAPITable, ByVal flags As Object, ByVal offset As UInteger) As [Error]
            table = New IMAPITable(New List(Of Dictionary(Of UInteger, Value)), Nothing)
            Return [Error].Success
        End Function
    End Class

End Namespace
