' Stand-in for MAPI33: where the stand-in keeps its message stores and profiles. Everything lives in
' files under one folder (the MAPI33_DATA environment variable, else the local application data
' folder): Profiles\<name>\<section>.sec and Stores\<store>\<object>.obj, each a serialized record of
' property values (with recipients, attachments, ACL and rule rows for the objects that have them).
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports MAPI33.MapiTypes

Namespace MAPI33.Storage

    <Serializable()> Friend Class Record
        Public Counter As Long
        Public Props As New Dictionary(Of UInteger, Value)
        Public Recipients As New List(Of Dictionary(Of UInteger, Value))
        Public Attachments As New List(Of Dictionary(Of UInteger, Value))
        Public Rows As New List(Of Dictionary(Of UInteger, Value))
        Public RulesRows As New List(Of Dictionary(Of UInteger, Value))
        Public NextRowId As Long = 1

        Public Function Clone() As Record
            Return DirectCast(Files.FromBytes(Files.ToBytes(Me)), Record)
        End Function
    End Class

    Friend Module Files
        Private ReadOnly Locker As New Object

        Public ReadOnly Property Root As String
            Get
                Dim r = Environment.GetEnvironmentVariable("MAPI33_DATA")
                If String.IsNullOrEmpty(r) Then r = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MAPI33")
                Directory.CreateDirectory(r)
                Return r
            End Get
        End Property

        Public Function ToBytes(ByVal o As Object) As Byte()
            Using ms As New MemoryStream
                Dim bf As New BinaryFormatter
                bf.Serialize(ms, o)
                Return ms.ToArray
            End Using
        End Function

        Public Function FromBytes(ByVal b As Byte()) As Object
            Using ms As New MemoryStream(b)
                Return New BinaryFormatter().Deserialize(ms)
            End Using
        End Function

        Public Function Load(ByVal file As String) As Record
            SyncLock Locker
                If Not IO.File.Exists(file) Then Return Nothing
                Return DirectCast(FromBytes(IO.File.ReadAllBytes(file)), Record)
            End SyncLock
        End Function

        Public Sub Save(ByVal file As String, ByVal rec As Record)
            SyncLock Locker
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
                IO.File.WriteAllBytes(file, ToBytes(rec))
            End SyncLock
        End Sub

        Public Function Hex(ByVal b As Byte()) As String
            Return BitConverter.ToString(b).Replace("-", "")
        End Function

        ''' <summary>The IDs given to named properties, shared by every object (file names.dat).</summary>
        Public Function NamedPropID(ByVal key As String, ByVal create As Boolean) As UInteger
            SyncLock Locker
                Dim map = NameMap()
                If map.ContainsKey(key) Then Return map(key)
                If Not create Then Return 0
                Dim id As UInteger = CUInt(&H8000 + map.Count)
                map(key) = id
                IO.File.WriteAllBytes(Path.Combine(Root, "names.dat"), ToBytes(map))
                Return id
            End SyncLock
        End Function

        Public Function NameMap() As Dictionary(Of String, UInteger)
            Dim f = Path.Combine(Root, "names.dat")
            If IO.File.Exists(f) Then Return DirectCast(FromBytes(IO.File.ReadAllBytes(f)), Dictionary(Of String, UInteger))
            Return New Dictionary(Of String, UInteger)
        End Function

        Public Function Raw(ByVal props As Dictionary(Of UInteger, Value), ByVal tag As UInteger) As Object
            Dim v As Value = Nothing
            If props.TryGetValue(tag, v) Then Return v.Raw
            Return Nothing
        End Function

        Public Sub Put(ByVal props As Dictionary(Of UInteger, Value), ByVal tag As UInteger, ByVal raw As Object)
            props(tag) = Value.Create(CType(tag, Tags), raw)
        End Sub
    End Module

    ''' <summary>Profiles: a folder per profile, a file per profile section.</summary>
    Friend Class Profiles
        Public Const PR_SERVICE_UID As UInteger = &H3D0C0102UI
        Public Const PR_SERVICE_NAME As UInteger = &H3D09001EUI
        Public Const PR_PROVIDER_UID As UInteger = &H300C0102UI
        Public Const PR_DISPLAY_NAME As UInteger = &H3001001EUI
        Public Const PR_RESOURCE_TYPE As UInteger = &H3E030003UI
        Public Const PR_PROFILE_TYPE As UInteger = &H660A0003UI
        Public Const PR_PROFILE_NAME As UInteger = &H3D12001EUI
        Public Const PR_EMSMDB_SECTION_UID As UInteger = &H3D150102UI
        Public Const PR_PROVIDER_DISPLAY As UInteger = &H3006001EUI
        ' Marks what a section is: 1 a message service, 2 a provider of one.
        Public Const KIND As UInteger = &H7FF00003UI

        Public Shared Function Folder(ByVal name As String) As String
            Return Path.Combine(Root, "Profiles", name)
        End Function
        Public Shared Function Exists(ByVal name As String) As Boolean
            Return Not String.IsNullOrEmpty(name) AndAlso Directory.Exists(Folder(name))
        End Function
        Public Shared Function Names() As String()
            Dim d = Path.Combine(Root, "Profiles")
            If Not Directory.Exists(d) Then Return New String() {}
            Return Directory.GetDirectories(d).Select(Function(x) Path.GetFileName(x)).ToArray
        End Function
        Public Shared Function SectionFile(ByVal profile As String, ByVal uid As Guid) As String
            Return Path.Combine(Folder(profile), uid.ToString("N") & ".sec")
        End Function
        Public Shared Function LoadSection(ByVal profile As String, ByVal uid As Guid) As Record
            Return Load(SectionFile(profile, uid))
        End Function
        Public Shared Sub SaveSection(ByVal profile As String, ByVal uid As Guid, ByVal rec As Record)
            Save(SectionFile(profile, uid), rec)
        End Sub
        Public Shared Function Sections(ByVal profile As String) As List(Of Record)
            Dim result As New List(Of Record)
            If Exists(profile) Then
                For Each f In Directory.GetFiles(Folder(profile), "*.sec")
                    result.Add(Load(f))
                Next
            End If
            Return result
        End Function
        Public Shared Function Services(ByVal profile As String) As List(Of Record)
            Return Sections(profile).Where(Function(r) CInt(If(Raw(r.Props, KIND), 0)) = 1).ToList
        End Function
        Public Shared Function Providers(ByVal profile As String, ByVal serviceUid As Guid) As List(Of Record)
            Dim key = Hex(serviceUid.ToByteArray)
            Return Sections(profile).Where(Function(r) CInt(If(Raw(r.Props, KIND), 0)) = 2 AndAlso Hex(DirectCast(Raw(r.Props, PR_SERVICE_UID), Byte())) = key).ToList
        End Function

        ''' <summary>Adds a provider section to a service (to the section of that ID if there is one).</summary>
        Public Shared Function AddProvider(ByVal profile As String, ByVal serviceUid As Guid, ByVal name As String, ByVal resourceType As Integer, Optional ByVal uid As Guid = Nothing) As Record
            If uid = Guid.Empty Then uid = Guid.NewGuid
            Dim rec = If(LoadSection(profile, uid), New Record)
            Put(rec.Props, KIND, 2)
            Put(rec.Props, PR_PROVIDER_UID, uid.ToByteArray)
            Put(rec.Props, PR_SERVICE_UID, serviceUid.ToByteArray)
            Put(rec.Props, PR_DISPLAY_NAME, name)
            Put(rec.Props, PR_PROVIDER_DISPLAY, name)
            Put(rec.Props, PR_RESOURCE_TYPE, resourceType)
            SaveSection(profile, uid, rec)
            Return rec
        End Function

        ''' <summary>Adds a message service; the Exchange service (MSEMS) comes with its global section
        ''' (the profile's global section, as MAPI gives it), its mailbox store, public store and
        ''' address book providers.</summary>
        Public Shared Function AddService(ByVal profile As String, ByVal serviceName As String, ByVal displayName As String) As Guid
            Dim uid = Guid.NewGuid
            Dim rec As New Record
            Put(rec.Props, KIND, 1)
            Put(rec.Props, PR_SERVICE_UID, uid.ToByteArray)
            Put(rec.Props, PR_SERVICE_NAME, serviceName)
            Put(rec.Props, PR_DISPLAY_NAME, If(displayName, serviceName))
            If String.Equals(serviceName, "MSEMS", StringComparison.OrdinalIgnoreCase) Then
                Dim globalUid = New Guid(WellKnownValues.ProfileSections.Global)
                Put(rec.Props, PR_EMSMDB_SECTION_UID, globalUid.ToByteArray)
                AddProvider(profile, uid, "Microsoft Exchange Transport", 36, globalUid)
                Dim priv = AddProvider(profile, uid, "Microsoft Exchange Message Store", 33)
                Put(priv.Props, PR_PROFILE_TYPE, 1)
                SaveSection(profile, New Guid(DirectCast(Raw(priv.Props, PR_PROVIDER_UID), Byte())), priv)
                AddProvider(profile, uid, "Microsoft Exchange Directory Service", 35)
                Dim pub = AddProvider(profile, uid, "Public Folders", 33)
                Put(pub.Props, PR_PROFILE_TYPE, 3)
                SaveSection(profile, New Guid(DirectCast(Raw(pub.Props, PR_PROVIDER_UID), Byte())), pub)
            End If
            SaveSection(profile, uid, rec)
            Return uid
        End Function
    End Class

    ''' <summary>One message store: a folder of object files, named by the global counter of each
    ''' folder and message; store.obj holds the store's own properties.</summary>
    Friend Class StoreFiles
        Public Const FolderObject As Integer = 3
        Public Const MessageObject As Integer = 5
        Public Const PR_OBJECT_TYPE As UInteger = &HFFE0003UI
        Public Const PR_ENTRYID As UInteger = &HFFF0102UI
        Public Const PR_PARENT_ENTRYID As UInteger = &HE090102UI
        Public Const PR_STORE_ENTRYID As UInteger = &HFFB0102UI
        Public Const PR_DISPLAY_NAME As UInteger = &H3001001FUI
        Public Const PR_IPM_SUBTREE_ENTRYID As UInteger = &H35E00102UI
        Public Const PR_MAILBOX_OWNER_ENTRYID As UInteger = &H661B0102UI
        Public Const PR_RECORD_KEY As UInteger = &HFF90102UI
        Public Const PR_MESSAGE_FLAGS As UInteger = &HE070003UI
        Public Const PR_ASSOCIATED As UInteger = &H67AA000BUI
        ' The replica number of the store's own database, in its short-term folder IDs.
        Public Const ReplicaID As UShort = 1
        Private Shared ReadOnly MUIDStoreWrap As Byte() = {&H38, &HA1, &HBB, &H10, &H5, &HE5, &H10, &H1A, &HA1, &HBB, &H8, &H0, &H2B, &H2A, &H56, &HC2}

        Public ReadOnly Folder As String
        Public ReadOnly MailboxDN As String
        Public ReadOnly ServerName As String
        Public ReadOnly IsPublic As Boolean
        Public ReadOnly StoreGuid As Guid
        Public StoreRecord As Record

        Private Sub New(ByVal mailboxDN As String, ByVal serverName As String, ByVal isPublic As Boolean)
            Me.MailboxDN = mailboxDN : Me.ServerName = serverName : Me.IsPublic = isPublic
            Using md5 = System.Security.Cryptography.MD5.Create
                StoreGuid = New Guid(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(isPublic, "PUBLIC:", "") & mailboxDN.ToUpperInvariant)))
            End Using
            Folder = Path.Combine(Root, "Stores", StoreGuid.ToString("N"))
            StoreRecord = Load(Path.Combine(Folder, "store.obj"))
            If StoreRecord Is Nothing Then CreateStore()
        End Sub

        Public Shared Function Open(ByVal mailboxDN As String, ByVal serverName As String, ByVal isPublic As Boolean) As StoreFiles
            Return New StoreFiles(mailboxDN, serverName, isPublic)
        End Function

        ''' <summary>Opens the store named in a store entry ID.</summary>
        Public Shared Function FromStoreEntryID(ByVal eid As Byte()) As StoreFiles
            If eid Is Nothing OrElse eid.Length < 60 Then Return Nothing
            Dim pos = 4 + 16 + 2
            Dim dll = ReadAnsi(eid, pos)
            While pos Mod 4 <> 0 : pos += 1 : End While
            pos += 4
            Dim provider(15) As Byte
            Array.Copy(eid, pos, provider, 0, 16) : pos += 16
            Dim type = BitConverter.ToInt32(eid, pos) : pos += 4
            Dim server = ReadAnsi(eid, pos)
            Dim dn = ReadAnsi(eid, pos)
            Return Open(dn, server, type = 6)
        End Function

        Private Shared Function ReadAnsi(ByVal b As Byte(), ByRef pos As Integer) As String
            Dim start = pos
            While pos < b.Length AndAlso b(pos) <> 0 : pos += 1 : End While
            Dim s = System.Text.Encoding.ASCII.GetString(b, start, pos - start)
            pos += 1
            Return s
        End Function

        ''' <summary>The store entry ID: the wrapped Exchange form (emsmdb.dll, provider, type, server, DN).</summary>
        Public Function StoreEntryID() As Byte()
            Dim b As New List(Of Byte)
            b.AddRange(New Byte() {0, 0, 0, 0})
            b.AddRange(MUIDStoreWrap)
            b.Add(0) : b.Add(0)
            b.AddRange(System.Text.Encoding.ASCII.GetBytes("emsmdb.dll")) : b.Add(0)
            While b.Count Mod 4 <> 0 : b.Add(0) : End While
            b.AddRange(New Byte() {0, 0, 0, 0})
            b.AddRange(If(IsPublic, WellKnownValues.PR_MDB_PROVIDER.PublicGuid, WellKnownValues.PR_MDB_PROVIDER.PrimaryUserGuid))
            b.AddRange(BitConverter.GetBytes(If(IsPublic, 6, 12)))
            b.AddRange(System.Text.Encoding.ASCII.GetBytes(If(ServerName, ""))) : b.Add(0)
            b.AddRange(System.Text.Encoding.ASCII.GetBytes(MailboxDN)) : b.Add(0)
            Return b.ToArray
        End Function

        Private Shared Function Counter6(ByVal counter As Long) As Byte()
            Dim b(5) As Byte
            For i = 0 To 5
                b(i) = CByte((counter >> (8 * (5 - i))) And &HFF)
            Next
            Return b
        End Function

        ''' <summary>Folder entry ID: flags, provider (store) GUID, type 1, database GUID, counter, pad.</summary>
        Public Function FolderEntryID(ByVal counter As Long) As Byte()
            Dim b As New List(Of Byte)
            b.AddRange(New Byte() {0, 0, 0, 0})
            b.AddRange(StoreGuid.ToByteArray)
            b.AddRange(New Byte() {1, 0})
            b.AddRange(StoreGuid.ToByteArray)
            b.AddRange(Counter6(counter))
            b.AddRange(New Byte() {0, 0})
            Return b.ToArray
        End Function

        ''' <summary>Short-term folder entry ID, as the root's hierarchy table gives it: flags (128),
        ''' provider GUID, type 1, the replica number (little-endian) and the counter.</summary>
        Public Function ShortTermFolderEntryID(ByVal counter As Long) As Byte()
            Dim b As New List(Of Byte)
            b.AddRange(New Byte() {&H80, 0, 0, 0})
            b.AddRange(StoreGuid.ToByteArray)
            b.AddRange(New Byte() {1, 0})
            b.AddRange(BitConverter.GetBytes(ReplicaID))
            b.AddRange(Counter6(counter))
            Return b.ToArray
        End Function

        ''' <summary>Message entry ID: flags, provider GUID, type 7, the folder's ID, the message's ID.</summary>
        Public Function MessageEntryID(ByVal folderCounter As Long, ByVal counter As Long) As Byte()
            Dim b As New List(Of Byte)
            b.AddRange(New Byte() {0, 0, 0, 0})
            b.AddRange(StoreGuid.ToByteArray)
            b.AddRange(New Byte() {7, 0})
            b.AddRange(StoreGuid.ToByteArray)
            b.AddRange(Counter6(folderCounter))
            b.AddRange(New Byte() {0, 0})
            b.AddRange(StoreGuid.ToByteArray)
            b.AddRange(Counter6(counter))
            b.AddRange(New Byte() {0, 0})
            Return b.ToArray
        End Function

        ''' <summary>The counter an entry ID of this store names, or -1; 0 (no object) for a short-term
        ''' ID with a replica number this store does not have.</summary>
        Public Function CounterOf(ByVal eid As Byte()) As Long
            If eid Is Nothing OrElse (eid.Length <> 30 AndAlso eid.Length <> 46 AndAlso eid.Length <> 70) Then Return -1
            If Not New Guid(eid.Skip(4).Take(16).ToArray).Equals(StoreGuid) Then Return -1
            If eid.Length = 30 AndAlso BitConverter.ToUInt16(eid, 22) <> ReplicaID Then Return 0
            Dim off = If(eid.Length = 30, 24, If(eid.Length = 46, 38, 62))
            Dim c As Long = 0
            For i = 0 To 5
                c = (c << 8) Or eid(off + i)
            Next
            Return c
        End Function

        Public Function FileOf(ByVal counter As Long) As String
            Return Path.Combine(Folder, counter.ToString("X12") & ".obj")
        End Function

        Public Function LoadObject(ByVal counter As Long) As Record
            Return Load(FileOf(counter))
        End Function

        Public Sub SaveObject(ByVal rec As Record)
            Save(FileOf(rec.Counter), rec)
        End Sub

        Public Sub DeleteObject(ByVal counter As Long)
            If File.Exists(FileOf(counter)) Then File.Delete(FileOf(counter))
        End Sub

        Public Sub SaveStore()
            Save(Path.Combine(Folder, "store.obj"), StoreRecord)
        End Sub

        Public Function NewCounter() As Long
            SyncLock Me
                Dim fresh = Load(Path.Combine(Folder, "store.obj"))
                If fresh IsNot Nothing Then StoreRecord.NextRowId = Math.Max(StoreRecord.NextRowId, fresh.NextRowId)
                Dim c = StoreRecord.NextRowId
                StoreRecord.NextRowId += 1
                SaveStore()
                Return c
            End SyncLock
        End Function

        Public Function AllObjects() As List(Of Record)
            Dim result As New List(Of Record)
            If Directory.Exists(Folder) Then
                For Each f In Directory.GetFiles(Folder, "*.obj")
                    If Path.GetFileName(f) <> "store.obj" Then result.Add(Load(f))
                Next
            End If
            Return result
        End Function

        Public Function Children(ByVal folderCounter As Long, ByVal kind As Integer) As List(Of Record)
            Dim parent = Hex(FolderEntryID(folderCounter))
            Return AllObjects().Where(Function(r) CInt(If(Raw(r.Props, PR_OBJECT_TYPE), 0)) = kind AndAlso
                                          Raw(r.Props, PR_PARENT_ENTRYID) IsNot Nothing AndAlso Hex(DirectCast(Raw(r.Props, PR_PARENT_ENTRYID), Byte())) = parent).
                                          OrderBy(Function(r) r.Counter).ToList
        End Function

        ''' <summary>Makes a new folder record under a parent (not yet saved).</summary>
        Public Function NewFolderRecord(ByVal parentCounter As Long, ByVal name As String) As Record
            Dim rec As New Record With {.Counter = NewCounter()}
            Put(rec.Props, PR_OBJECT_TYPE, FolderObject)
            Put(rec.Props, PR_ENTRYID, FolderEntryID(rec.Counter))
            Put(rec.Props, PR_RECORD_KEY, FolderEntryID(rec.Counter))
            If parentCounter > 0 Then Put(rec.Props, PR_PARENT_ENTRYID, FolderEntryID(parentCounter))
            Put(rec.Props, PR_STORE_ENTRYID, StoreEntryID())
            Put(rec.Props, PR_DISPLAY_NAME, name)
            Put(rec.Props, &H30070040UI, Date.UtcNow)
            Put(rec.Props, &H30080040UI, Date.UtcNow)
            Return rec
        End Function

        Public Function NewMessageRecord(ByVal folderCounter As Long, ByVal associated As Boolean) As Record
            Dim rec As New Record With {.Counter = NewCounter()}
            Put(rec.Props, PR_OBJECT_TYPE, MessageObject)
            Put(rec.Props, PR_ENTRYID, MessageEntryID(folderCounter, rec.Counter))
            Put(rec.Props, PR_RECORD_KEY, MessageEntryID(folderCounter, rec.Counter))
            Put(rec.Props, PR_PARENT_ENTRYID, FolderEntryID(folderCounter))
            Put(rec.Props, PR_STORE_ENTRYID, StoreEntryID())
            Put(rec.Props, PR_MESSAGE_FLAGS, If(associated, &H48, &H8))
            Put(rec.Props, PR_ASSOCIATED, associated)
            Put(rec.Props, &H30070040UI, Date.UtcNow)
            Put(rec.Props, &H30080040UI, Date.UtcNow)
            Return rec
        End Function

        ''' <summary>A new store gets its root, the top of the information store and an Inbox.</summary>
        Private Sub CreateStore()
            StoreRecord = New Record With {.NextRowId = 1}
            Directory.CreateDirectory(Folder)
            SaveStore()
            Dim root = NewFolderRecord(0, "")
            SaveObject(root)
            Dim ipm = NewFolderRecord(root.Counter, If(IsPublic, "IPM_SUBTREE", "Top of Information Store"))
            SaveObject(ipm)
            Dim nonIpm = NewFolderRecord(root.Counter, "NON_IPM_SUBTREE")
            SaveObject(nonIpm)
            Put(StoreRecord.Props, PR_OBJECT_TYPE, 1)
            Put(StoreRecord.Props, PR_ENTRYID, StoreEntryID())
            Put(StoreRecord.Props, PR_STORE_ENTRYID, StoreEntryID())
            Put(StoreRecord.Props, PR_RECORD_KEY, StoreGuid.ToByteArray)
            Put(StoreRecord.Props, &H34140102UI, If(IsPublic, WellKnownValues.PR_MDB_PROVIDER.PublicGuid, WellKnownValues.PR_MDB_PROVIDER.PrimaryUserGuid))
            Put(StoreRecord.Props, &H340D0003UI, &H40000 Or &H3FFF)
            Put(StoreRecord.Props, PR_DISPLAY_NAME, If(IsPublic, "Public Folders", "Mailbox - " & MailboxDN.Substring(MailboxDN.LastIndexOf("="c) + 1)))
            Put(StoreRecord.Props, PR_IPM_SUBTREE_ENTRYID, FolderEntryID(ipm.Counter))
            Put(StoreRecord.Props, &H66200102UI, FolderEntryID(nonIpm.Counter))
            Put(StoreRecord.Props, &H67070102UI, StoreGuid.ToByteArray)
            If Not IsPublic Then
                Put(StoreRecord.Props, PR_MAILBOX_OWNER_ENTRYID, EntryIds.ABUSERPERMANENTENTRYID.Create(MailboxDN).ab)
                Dim inbox = NewFolderRecord(ipm.Counter, "Inbox")
                Put(inbox.Props, &H3613001FUI, "IPF.Note")
                SaveObject(inbox)
                StoreRecord.Rows.Add(New Dictionary(Of UInteger, Value) From {
                    {&H3001001FUI, Value.Create(CType(&H3001001FUI, Tags), "IPM")},
                    {&H1A001FUI, Value.Create(CType(&H1A001FUI, Tags), "IPM")},
                    {PR_ENTRYID, Value.Create(CType(PR_ENTRYID, Tags), FolderEntryID(inbox.Counter))}})
            End If
            SaveStore()
        End Sub
    End Class

End Namespace
