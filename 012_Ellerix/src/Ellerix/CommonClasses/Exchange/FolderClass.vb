Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>An object of a store that is opened by entry ID and released with Dispose.</summary>
    Public Interface IMapiObject
        Inherits IDisposable
    End Interface

    ''' <summary>A folder's entry ID and display name, as SubFolderList returns them.</summary>
    Public Class FolderListItem
        Public Property EntryID As MAPI33.ENTRYID
        Public Property DisplayName As String
    End Class

    ''' <summary>A stream over one property of a MAPI object; disposing it commits what was written.</summary>
    Public Class MapiStream
        Inherits IO.Stream
        Private ReadOnly _stream As MAPI33.IStream
        Private _written As Boolean
        Public Sub New(ByVal stream As MAPI33.IStream)
            _stream = stream
        End Sub
        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException
            End Get
        End Property
        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException
            End Set
        End Property
        Public Overrides Sub Flush()
            If _written Then _stream.Commit(0)
        End Sub
        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Dim tmp(count - 1) As Byte, n As Integer
            _stream.Read(tmp, count, n)
            Array.Copy(tmp, 0, buffer, offset, n)
            Return n
        End Function
        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As IO.SeekOrigin) As Long
            Throw New NotSupportedException
        End Function
        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException
        End Sub
        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Dim tmp(count - 1) As Byte, n As Integer
            Array.Copy(buffer, offset, tmp, 0, count)
            _stream.Write(tmp, count, n)
            _written = True
        End Sub
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Flush()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' A folder of a store: its properties, messages, subfolders, rules and the bookkeeping the
    ''' message copy code keeps on it.
    ''' </summary>
    Public Class FolderClass
        Inherits PropertiesClass
        Implements IMapiObject

        Public Enum FolderTypes
            Root = 0
            Generic = 1
            Search = 2
        End Enum

        ''' <summary>Which of this folder's rule IDs stands for which rule ID of the source folder.</summary>
        <Serializable()> Public Class RuleHistoryTable
            Inherits Dictionary(Of Long, Long)
            Public Sub New()
            End Sub
            Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub
        End Class

        ' The rule history is kept on the folder in this binary property.
        Private Const PR_RULE_HISTORY As UInteger = &H7C0E0102UI

        Friend thisFolder As MAPI33.IMAPIFolder
        Friend thatStore As StoresClass.StoreClass
        Private _entryID As MAPI33.ENTRYID
        Private _contentsTable As MAPI33.IMAPITable
        Private _syncTrackingSessionID As Guid = Guid.NewGuid
        Private _disposed As Boolean

        ''' <summary>Opens the root folder of the store (or the top of its tree when not Root).</summary>
        Public Sub New(ByVal Store As StoresClass.StoreClass, ByVal Root As Boolean)
            Me.New(Store, If(Root, Nothing, Store.WellKnownFolderEntryID(StoresClass.StoreClass.WellKnownFolders.IpmSubtree)), False)
        End Sub

        Public Sub New(ByVal Store As StoresClass.StoreClass, ByVal EntryID As MAPI33.ENTRYID, ByVal Unused As Boolean)
            MyBase.New(Store.Unicode)
            thatStore = Store
            Dim objType As MAPI33.MAPI.TYPE
            Dim obj As MAPI33.IUnknown = Nothing
            Utility.ThrowErrorOnFail(DirectCast(Store.thisStore, __MAPI33__INTERNALS__.MsgStore).OpenEntry(EntryID, Nothing, __MAPI33__INTERNALS__.MsgStore.FLAGS.BestAccess Or __MAPI33__INTERNALS__.MsgStore.FLAGS.Modify, objType, obj), "Failed to open the folder.", Store.Session.CallResultsTracker)
            If objType <> MAPI33.MAPI.TYPE.Folder Then Throw New MapiException("The entry ID does not name a folder.", CUInt(MAPI33.Error.InvalidEntryId))
            thisFolder = DirectCast(obj, MAPI33.IMAPIFolder)
            ObjectWithProperties(thisFolder, Store.Session, Store.Unicode)
            _entryID = MAPI33.ENTRYID.Create(CType(MyBase.[Property](BinaryTags.PR_ENTRYID), Byte()))
        End Sub

        Public ReadOnly Property EntryID As MAPI33.ENTRYID
            Get
                Return _entryID
            End Get
        End Property

        Public ReadOnly Property IUknown As MAPI33.IUnknown
            Get
                Return thisFolder
            End Get
        End Property

        Public ReadOnly Property MessageStore As StoresClass.StoreClass
            Get
                Return thatStore
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return Me(StringTags.PR_DISPLAY_NAME, "|")
            End Get
        End Property

        ''' <summary>The folder names from the given root down to this folder, joined by Delimiter.</summary>
        Public ReadOnly Property FullPath(Optional ByVal Delimiter As String = "\", Optional ByVal Root As StoresClass.StoreClass.WellKnownFolders = StoresClass.StoreClass.WellKnownFolders.IpmSubtree, Optional ByVal EscapeDelimiter As Boolean = True) As String
            Get
                Dim rootID = thatStore.WellKnownFolderEntryID(Root)
                Dim names As New List(Of String)
                Dim current As Byte() = _entryID.ab
                Do
                    If rootID IsNot Nothing AndAlso thatStore.EntryIDsAreSame(MAPI33.ENTRYID.Create(current), rootID) Then Exit Do
                    Dim objType As MAPI33.MAPI.TYPE, obj As MAPI33.IUnknown = Nothing
                    If DirectCast(thatStore.thisStore, __MAPI33__INTERNALS__.MsgStore).OpenEntry(MAPI33.ENTRYID.Create(current), Nothing, 0, objType, obj) <> MAPI33.Error.Success Then Exit Do
                    Dim folder As New PropertiesClass(DirectCast(obj, __MAPI33__INTERNALS__.MAPIProp), thatStore.Session)
                    Dim name As String = folder(StringTags.PR_DISPLAY_NAME, "|")
                    Dim parent As Byte() = folder(BinaryTags.PR_PARENT_ENTRYID, 0)
                    If parent Is Nothing OrElse parent.Length = 0 Then Exit Do
                    names.Insert(0, If(EscapeDelimiter, name.Replace(Delimiter, "`" & Delimiter), name))
                    current = parent
                Loop
                Return Delimiter & String.Join(Delimiter, names)
            End Get
        End Property

        Public ReadOnly Property Messages(Optional ByVal AssociatedMessages As Boolean = False, Optional ByVal SuppressNotFoundErrors As Boolean = False) As MessagesClass
            Get
                Return New MessagesClass(Me, AssociatedMessages, SuppressNotFoundErrors)
            End Get
        End Property

        ''' <summary>The entry IDs of the messages and their subjects.</summary>
        Public Function MessageList(Optional ByVal Associated As Boolean = False) As Dictionary(Of MAPI33.ENTRYID, String)
            Dim result As New Dictionary(Of MAPI33.ENTRYID, String)
            Dim table As MAPI33.IMAPITable = Nothing
            Utility.ThrowErrorOnFail(thisFolder.GetContentsTable(If(Associated, __MAPI33__INTERNALS__.MAPIContainer.FLAGS.Associated, 0), table), thatStore.Session.CallResultsTracker)
            Using table
                Dim rows = Utility.GetTableRows(table, thatStore.Session, New MAPI33.Tags() {MAPI33.Tags.PR_ENTRYID, MAPI33.Tags.PR_SUBJECT_W})
                For r = 0 To rows.GetUpperBound(0)
                    result(MAPI33.ENTRYID.Create(Utility.GetBinary(rows(r, 0)))) = Utility.GetString(rows(r, 1))
                Next
            End Using
            Return result
        End Function

        Public Function MessageListAssociated() As Dictionary(Of MAPI33.ENTRYID, String)
            Return MessageList(True)
        End Function

        ''' <summary>Creates a message in this folder (saved when the caller saves it).</summary>
        Public Function NewMessage(Optional ByVal Associated As Boolean = False, Optional ByVal MessageFlags As MAPI33.WellKnownValues.PR_MESSAGE_FLAGS = 0) As MessagesClass.MessageClass
            Dim msg As MAPI33.IMessage = Nothing
            Utility.ThrowErrorOnFail(thisFolder.CreateMessage(Nothing, If(Associated, __MAPI33__INTERNALS__.MAPIFolder.FLAGS.Associated, 0), msg), "Failed to create a message.", thatStore.Session.CallResultsTracker)
            Dim eidValue As MapiTypes.Value = Nothing
            MAPI33.Helpers.Property.Get(msg, MAPI33.Tags.PR_ENTRYID, eidValue)
            Dim result As New MessagesClass.MessageClass(Me, msg, MAPI33.ENTRYID.Create(Utility.GetBinary(eidValue)))
            If MessageFlags <> 0 Then result(Int32Tags.PR_MESSAGE_FLAGS, 0) = CInt(MessageFlags)
            Return result
        End Function

        ''' <summary>The first message whose string property equals the value, or Nothing.</summary>
        Public Function FindMessage(ByVal Prop As StringTags, ByVal Value As String, Optional ByVal Associated As Boolean = False) As MessagesClass.MessageClass
            Dim table As MAPI33.IMAPITable = Nothing
            Utility.ThrowErrorOnFail(thisFolder.GetContentsTable(If(Associated, __MAPI33__INTERNALS__.MAPIContainer.FLAGS.Associated, 0), table), thatStore.Session.CallResultsTracker)
            Using table
                Dim ids = Utility.GetListFromTable(Of MAPI33.ENTRYID)(table, MAPI33.Tags.PR_ENTRYID, New MAPI33.MapiRestrictions.Content(MAPI33.MapiRestrictions.Content.TYPES.FULLSTRING Or MAPI33.MapiRestrictions.Content.TYPES.IGNORECASE, CType(Prop, MAPI33.Tags), MapiTypes.Value.Create(CType(Prop, MAPI33.Tags), Value)), 1, thatStore.Session)
                If ids.Length = 0 Then Return Nothing
                Return New MessagesClass.MessageClass(Me, ids(0))
            End Using
        End Function

        Public Function DeleteMessage(ByVal MessageID As MAPI33.ENTRYID, Optional ByVal HardDelete As Boolean = False) As Boolean
            Return Utility.Success(thisFolder.DeleteMessages(New MAPI33.ENTRYID() {MessageID}, thatStore.Session.WindowHandle, Nothing, 0))
        End Function

        Public Function AddMessageFromMSG(ByVal MSGFile As String, Optional ByVal Associated As Boolean = False) As MessagesClass.MessageClass
            Dim msg = NewMessage(Associated)
            MAPI33.Helpers.Message.FromMsgFile(msg.thisMessage, MSGFile)
            msg.SaveChanges()
            Return msg
        End Function

        ''' <summary>Copies the message held on a structured storage into this folder.</summary>
        Public Function AddMessageFromMSG(ByVal Storage As MAPI33.IStorage, Optional ByVal Associated As Boolean = False) As MessagesClass.MessageClass
            Dim msg = NewMessage(Associated)
            Using source As New MessagesClass.MessageClass(Me, Storage, False)
                Dim problems As MAPI33.SPropProblem() = Nothing
                source.thisMessage.CopyTo(Nothing, Nothing, Nothing, Nothing, MAPI33.IMessage.IID, msg.thisMessage, 0, problems)
            End Using
            msg.SaveChanges()
            Return msg
        End Function

        Public Function NewSubFolder(ByVal FolderName As String, ByVal FolderType As FolderTypes, ByVal Delimiter As String, ByVal OpenIfExists As Boolean) As FolderClass
            Return NewSubFolder(FolderName, "", FolderType, OpenIfExists, False)
        End Function

        ''' <summary>Creates (or, with OpenIfExists, opens) a subfolder.</summary>
        Public Function NewSubFolder(ByVal FolderName As String, ByVal Comment As String, ByVal FolderType As FolderTypes, ByVal OpenIfExists As Boolean, ByVal Unicode As Boolean) As FolderClass
            Dim created As MAPI33.IMAPIFolder = Nothing
            Utility.ThrowErrorOnFail(thisFolder.CreateFolder(CInt(FolderType), FolderName, Comment, Nothing, If(OpenIfExists, __MAPI33__INTERNALS__.MAPIFolder.FLAGS.OpenIfExists, 0), created), "Failed to create the folder '" & FolderName & "'.", thatStore.Session.CallResultsTracker)
            Dim eidValue As MapiTypes.Value = Nothing
            MAPI33.Helpers.Property.Get(created, MAPI33.Tags.PR_ENTRYID, eidValue)
            Return New FolderClass(thatStore, MAPI33.ENTRYID.Create(Utility.GetBinary(eidValue)), False)
        End Function

        Public Function DeleteSubFolder(ByVal FolderID As MAPI33.ENTRYID) As Boolean
            Return Utility.Success(thisFolder.DeleteFolder(FolderID, thatStore.Session.WindowHandle, Nothing, __MAPI33__INTERNALS__.MAPIFolder.FLAGS.DelMessages Or __MAPI33__INTERNALS__.MAPIFolder.FLAGS.DelSubfolders))
        End Function

        ''' <summary>The subfolders (all levels when Deep), optionally only those whose name matches.</summary>
        Public Function SubFolderList(ByVal Deep As Boolean, ByVal NameFilter As String) As List(Of FolderListItem)
            Dim result As New List(Of FolderListItem)
            ProcessSubFolders(Sub(e As MAPI33.ENTRYID, p As Dictionary(Of MAPI33.Tags, PropertiesClass.PropertyClass), n As Integer, c As Integer, l As Integer, ByRef cancel As Boolean)
                                  Dim name As String = p(MAPI33.Tags.PR_DISPLAY_NAME).ValueAsString
                                  If String.IsNullOrEmpty(NameFilter) OrElse name Like NameFilter Then result.Add(New FolderListItem With {.EntryID = e, .DisplayName = name})
                              End Sub, Deep, New MAPI33.Tags() {MAPI33.Tags.PR_ENTRYID, MAPI33.Tags.PR_DISPLAY_NAME})
            Return result
        End Function

        Public Delegate Sub ProcessFolderCallback(ByVal EntryID As MAPI33.ENTRYID, ByVal Props As Dictionary(Of MAPI33.Tags, PropertiesClass.PropertyClass), ByVal Number As Integer, ByVal Count As Integer, ByVal Level As Integer, ByRef Cancel As Boolean)

        ''' <summary>Calls back for each subfolder (row of the hierarchy table) with the asked properties.</summary>
        Public Sub ProcessSubFolders(ByVal Callback As ProcessFolderCallback, ByVal Deep As Boolean, ByVal Columns() As MAPI33.Tags)
            Dim table As MAPI33.IMAPITable = Nothing
            Utility.ThrowErrorOnFail(thisFolder.GetHierarchyTable(If(Deep, __MAPI33__INTERNALS__.MAPIContainer.FLAGS.ConvenientDepth, 0), table), thatStore.Session.CallResultsTracker)
            Using table
                Dim cols As New List(Of MAPI33.Tags)(Columns)
                If Not cols.Contains(MAPI33.Tags.PR_ENTRYID) Then cols.Add(MAPI33.Tags.PR_ENTRYID)
                cols.Add(CType(Int32Tags.PR_DEPTH, MAPI33.Tags))
                Dim rows = Utility.GetTableRows(table, thatStore.Session, cols.ToArray)
                Dim cancel As Boolean
                For r = 0 To rows.GetUpperBound(0)
                    Dim props As New Dictionary(Of MAPI33.Tags, PropertiesClass.PropertyClass)
                    For c = 0 To cols.Count - 1
                        props(cols(c)) = New PropertiesClass.PropertyClass(rows(r, c), Nothing)
                    Next
                    Callback(MAPI33.ENTRYID.Create(Utility.GetBinary(rows(r, cols.IndexOf(MAPI33.Tags.PR_ENTRYID)))), props, r + 1, rows.GetLength(0), Utility.GetInteger(rows(r, cols.Count - 1)), cancel)
                    If cancel Then Exit For
                Next
            End Using
        End Sub

        ''' <summary>The size of the messages of this folder and all below it.</summary>
        Public ReadOnly Property TotalSize As Long
            Get
                Dim size As Long
                For Each f In New FolderListItem() {New FolderListItem With {.EntryID = _entryID}}.Concat(SubFolderList(True, Nothing))
                    Using folder As New FolderClass(thatStore, f.EntryID, False)
                        Dim table As MAPI33.IMAPITable = Nothing
                        folder.thisFolder.GetContentsTable(0, table)
                        size += Utility.GetListFromTable(Of Integer)(table, MAPI33.Tags.PR_MESSAGE_SIZE, Nothing, 200, Nothing).Sum(Function(s) CLng(s))
                    End Using
                Next
                Return size
            End Get
        End Property

        ''' <summary>The number of messages of this folder and all below it.</summary>
        Public ReadOnly Property TotalMessages As Integer
            Get
                Dim count As Integer
                For Each f In New FolderListItem() {New FolderListItem With {.EntryID = _entryID}}.Concat(SubFolderList(True, Nothing))
                    Using folder As New FolderClass(thatStore, f.EntryID, False)
                        Dim table As MAPI33.IMAPITable = Nothing
                        folder.thisFolder.GetContentsTable(0, table)
                        Dim n As Integer
                        table.GetRowCount(n)
                        count += n
                    End Using
                Next
                Return count
            End Get
        End Property

        ''' <summary>The folder's server-side rules; setting a rules table saves its rules on this
        ''' folder (new ones added, known ones changed).</summary>
        Public Property Rules(Optional ByVal UseRegex As Boolean = False, Optional ByVal OnlyRulesOfType() As String = Nothing) As RulesTable
            Get
                Return New RulesTable(Me, OnlyRulesOfType, UseRegex)
            End Get
            Set(ByVal value As RulesTable)
                RulesTable.SaveRulesOnFolder(Me, value)
            End Set
        End Property

        ''' <summary>Identifies this run of copies; the copy code stamps it on the messages it writes.</summary>
        Public ReadOnly Property SyncTrackingSessionID As Guid
            Get
                Return _syncTrackingSessionID
            End Get
        End Property

        ''' <summary>Opens the contents table that MapiContentsTable then holds.</summary>
        Public Function BeginContentsTableSession() As MAPI33.Error
            Return thisFolder.GetContentsTable(0, _contentsTable)
        End Function

        Public ReadOnly Property MapiContentsTable As MAPI33.IMAPITable
            Get
                Return _contentsTable
            End Get
        End Property

        Public Function GetRuleHistoryTable() As RuleHistoryTable
            Dim bytes As Byte() = Me(CType(CLng(PR_RULE_HISTORY), BinaryTags), 0)
            Dim result As New RuleHistoryTable
            If bytes IsNot Nothing Then
                For i = 0 To bytes.Length - 16 Step 16
                    result(BitConverter.ToInt64(bytes, i)) = BitConverter.ToInt64(bytes, i + 8)
                Next
            End If
            Return result
        End Function

        Public Sub SetRuleHistoryTable(ByVal Table As RuleHistoryTable)
            Dim bytes As New List(Of Byte)
            For Each pair In Table
                bytes.AddRange(BitConverter.GetBytes(pair.Key))
                bytes.AddRange(BitConverter.GetBytes(pair.Value))
            Next
            Me.AddProperty(bytes.ToArray, CType(PR_RULE_HISTORY, MAPI33.Tags))
            Me.SaveChanges()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _disposed Then Return
            _disposed = True
            If _contentsTable IsNot Nothing Then _contentsTable.Dispose()
            DisposeObject()
        End Sub
    End Class

End Namespace
