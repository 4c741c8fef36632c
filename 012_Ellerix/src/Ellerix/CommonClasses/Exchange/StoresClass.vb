' Builds a list of the session's message stores from the MAPI stores table, and wraps one opened
' store for folder, size, time and notification work. The StoresClass constructor keeps one
' StoreClass per table row, with its names, entry ID, types, default flag and whether its provider
' GUID matches the public-folder or primary-mailbox value. Its indexer instead builds a fresh
' StoreClass for a chosen kind of store. An opened StoreClass binds its IMsgStore to the inherited
' property layer and lazily caches its root, IPM and non-IPM folders, which it uses to find,
' create and walk well-known folders. Dispose removes it from the session, releases the sink and
' cached folders, and by default logs off. Option Compare Text makes every = and <> string
' comparison here case-insensitive.
Option Compare Text
Option Explicit On
Imports System.Runtime.InteropServices

Imports Ellerix.MAPI.Providers.Security



Imports Ellerix.CommonClasses.ExtractData

Namespace Ellerix.CommonClasses.Exchange
    ''' <summary>
    ''' Read-only collection over the rows captured by the Session constructor. Enumeration, Count
    ''' and CopyTo expose those row objects, which hold only table values and have no native store
    ''' handle until Open is called on them. The indexer is the path that builds new StoreClass
    ''' objects from entry IDs with open flags.
    ''' </summary>
    Public Class StoresClass
        Implements IEnumerable, ICollection
        ''' <summary>
        ''' Kind of store the default indexer resolves. Default prefers the table row flagged as
        ''' default. Public, Private and Personal each ask the MAPI33 entry-ID helpers for the
        ''' matching store.
        ''' </summary>
        Public Enum Stores
            [Default]
            [Public]
            [Private]
            [Personal]
        End Enum

        ''' <summary>
        ''' Session the table was read from. Every StoreClass the indexer creates is bound to it,
        ''' and most indexer paths record the new store's SMTP address in its _openStores.
        ''' </summary>
        Private thatSession As Session
        Private theStores As List(Of StoreClass)
        ''' <summary>
        ''' Position in theStores of the row whose default flag was set. It keeps its initial 0 when
        ''' no row carries the flag, and the last flagged row wins if several do.
        ''' </summary>
        Private defaultStoreIndex As Integer
        ''' <summary>
        ''' Hex template for the web-view value written onto a newly created RSS feeds folder.
        ''' CreateWellknown_AdditionalRenEx converts it to bytes, appends the current culture's LCID
        ''' as UTF-16 digits plus two zero bytes, and overwrites the four bytes at offset 40 with
        ''' the total length minus 44.
        ''' </summary>
        Private Const RSSHomePage As String = _
            "020000000100000001000000000000000000000000000000000000000000000000000000000000007200000068007400740070003A002F002F0072002E006F00660066006900630065002E006D006900630072006F0073006F00660074002E0063006F006D002F0072002F0072006C00690064004F00750074006C006F006F006B005200530053003F0063006C00690064003D00"

        ''' <summary>
        ''' Reads the stores table once and keeps a StoreClass per row. The guard throws
        ''' MapiException unless the Session is logged on, still holds its native session and is not
        ''' disposed, so no collection is ever built from a dead session.
        ''' </summary>
        Public Sub New(ByVal Session As Session)
            If Session Is Nothing OrElse Session.LoggedOn = False OrElse Session.thisSession Is Nothing OrElse Session.Disposed Then Throw New MapiException("Cannot create a session when the session has not been logged on to.")
            thatSession = Session
            Dim objTable As MAPI33.IMAPITable = Nothing
            ThrowErrorOnFail(DirectCast(thatSession.thisSession, __MAPI33__INTERNALS__.MAPISession).GetMsgStoresTable(0, objTable), Session.CallResultsTracker)
            ' The Using block releases the native table once all rows have been read, even when
            ' the loop throws part-way.
            Using objTable
                ' GetTableRows returns a two-dimensional array of rows by columns. Each property
                ' below is located by its tag with FindProp rather than by column position, so the
                ' row loop does not depend on the table's column order.
                theStores = New List(Of StoreClass)
                'Get the Values - each row contains values for one store
                Dim Values As MAPI33.MapiTypes.Value(,) = GetTableRows(objTable, thatSession, False, Nothing)
                For e As Integer = 0 To Values.GetUpperBound(0) '- Search results are always by row, not by column. Each row contains different values for the aTags argument's tags (maps in order)
                    ' Each Get helper converts the found value to a .NET type. The default flag,
                    ' display names, entry ID bytes, object type and resource type then feed the
                    ' six-argument row constructor.
                    Dim fDefaultStore As Boolean = GetBoolean(MAPI33.Helpers.Property.FindProp(Values, e, CType(&H3400000B, MAPI33.Tags)))
                    Dim DisplayName As String = GetString(MAPI33.Helpers.Property.FindProp(Values, e, CType(&H3001001E, MAPI33.Tags)))
                    Dim ProviderDisplayName As String = GetString(MAPI33.Helpers.Property.FindProp(Values, e, CType(&H3006001E, MAPI33.Tags)))
                    Dim EntryID As MAPI33.ENTRYID = MAPI33.ENTRYID.Create(GetBinary(MAPI33.Helpers.Property.FindProp(Values, e, CType(&HFFF0102, MAPI33.Tags))))
                    Dim ObjectType As Integer = GetInteger(MAPI33.Helpers.Property.FindProp(Values, e, CType(&HFFE0003, MAPI33.Tags)))
                    Dim ResourceType As Integer = GetInteger(MAPI33.Helpers.Property.FindProp(Values, e, CType(&H3E030003, MAPI33.Tags)))

                    Dim thisStore As New StoreClass(DisplayName, ProviderDisplayName, EntryID, ObjectType, ResourceType, fDefaultStore)
                    ' The provider GUID bytes are classified by comparing their
                    ' BitConverter.ToString forms, such as "0A-1B-...", case-insensitively against
                    ' the public and primary-user GUIDs. Equal byte arrays always give equal
                    ' strings, so this is a byte-for-byte equality test. A row matching neither
                    ' GUID leaves both flags False.
                    Dim PST_SERVER_MDB_PROVIDER() As Byte = GetBinary(MAPI33.Helpers.Property.FindProp(Values, e, CType(&H34140102, MAPI33.Tags)))
                    thisStore._isPublicFolderStore = (String.Compare(BitConverter.ToString(PST_SERVER_MDB_PROVIDER), BitConverter.ToString(MAPI33.WellKnownValues.PR_MDB_PROVIDER.PublicGuid), True) = 0)
                    thisStore._isMailboxStore = (String.Compare(BitConverter.ToString(PST_SERVER_MDB_PROVIDER), BitConverter.ToString(MAPI33.WellKnownValues.PR_MDB_PROVIDER.PrimaryUserGuid), True) = 0)
                    ' Attaching the session lets Open() on a table row work without passing a
                    ' session, and lets Dispose reach the session's connected-store list.
                    thisStore.thatSession = Session
                    ' Both branches append the row. The default branch also looks the new row up
                    ' with IndexOf so that defaultStoreIndex records where it sits.
                    If fDefaultStore Then
                        theStores.Add(thisStore)
                        defaultStoreIndex = theStores.IndexOf(thisStore)
                    Else
                        theStores.Add(thisStore)
                    End If
                Next
            End Using
        End Sub
        ''' <summary>
        ''' Leaves theStores and thatSession unset, so Count, enumeration, CopyTo and the indexer
        ''' all need an instance built with a Session.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return theStores.GetEnumerator
        End Function
        ''' <summary>
        ''' The target must be a StoreClass array. DirectCast throws InvalidCastException for any
        ''' other element type, for example an Object() array, and the copy fails if the array from
        ''' index onward is shorter than Count.
        ''' </summary>
        Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
            theStores.CopyTo(DirectCast(array, StoreClass()), index)
        End Sub
        Public ReadOnly Property Count As Integer Implements System.Collections.ICollection.Count
            Get
                Return theStores.Count
            End Get
        End Property
        ''' <summary>
        ''' Reports no synchronization. SyncRoot hands out the inner list itself, so every caller
        ''' that locks on it shares that one lock object.
        ''' </summary>
        Public ReadOnly Property IsSynchronized As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Builds a new StoreClass on each access, so two reads return two separate objects that
        ''' the caller must dispose. Flags defaults to the value 149 cast to the session flag type
        ''' and is passed unchanged to every StoreClass built here. Except for the single-row
        ''' shortcut, each successful read calls _openStores.Add with the new store's SmtpAddress,
        ''' so repeated reads add repeatedly.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Store As Stores, Optional ByVal Flags As __MAPI33__INTERNALS__.MAPISession.FLAGS = CType(149, __MAPI33__INTERNALS__.MAPISession.FLAGS)) As StoreClass
            Get
                Dim thisStore As StoreClass
                Select Case Store
                    Case Stores.Default
                        ' When the table holds exactly one store, that store is used whether or
                        ' not its default flag is set, and this path skips the _openStores.Add
                        ' that every other branch performs.
                        If theStores.Count = 1 Then
                            Return New StoreClass(thatSession, theStores(0).EntryID, "", "", Flags, "")
                        End If
                        ' For Each over Me walks the table rows in order and opens the first one
                        ' flagged default. If no row is flagged, the MAPI33 helper's default-store
                        ' entry ID is used instead.
                        For Each s As StoreClass In Me
                            If s.DefaultStore Then
                                Dim strThisStore As New StoreClass(thatSession, s.EntryID, "", "", Flags, "")
                                thatSession._openStores.Add(strThisStore.SmtpAddress)
                                Return strThisStore
                            End If
                        Next
                        thisStore = New StoreClass(thatSession, MAPI33.Helpers.EntryIds.Stores.Default(thatSession.thisSession), "", "", Flags, "")
                        thatSession._openStores.Add(thisStore.SmtpAddress)
                        Return thisStore
                    ' Personal, Private and Public ignore the table and take their entry ID from
                    ' the matching MAPI33 helper on the native session.
                    Case Stores.Personal
                        thisStore = New StoreClass(thatSession, MAPI33.Helpers.EntryIds.Stores.Personal(thatSession.thisSession), "", "", Flags, "")
                        thatSession._openStores.Add(thisStore.SmtpAddress)
                        Return thisStore
                    Case Stores.Private
                        thisStore = New StoreClass(thatSession, MAPI33.Helpers.EntryIds.Stores.Private(thatSession.thisSession), "", "", Flags, "")
                        thatSession._openStores.Add(thisStore.SmtpAddress)
                        Return thisStore
                    Case Stores.Public
                        thisStore = New StoreClass(thatSession, MAPI33.Helpers.EntryIds.Stores.Public(thatSession.thisSession), "", "", Flags, "")
                        thatSession._openStores.Add(thisStore.SmtpAddress)
                        Return thisStore
                End Select
                ' Reached only for a Store value outside the four enum members, such as CType(9,
                ' Stores).
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property SyncRoot As Object Implements System.Collections.ICollection.SyncRoot
            Get
                Return theStores
            End Get
        End Property

        Partial Public Class StoreClass
            Inherits PropertiesClass
            Implements IDisposable, IMapiObject

            ''' <summary>
            ''' Set by the StoresClass constructor or by Open(theSession). Open(), the property
            ''' getters and Dispose all reach the session through it.
            ''' </summary>
            Friend thatSession As Session
            ''' <summary>
            ''' Native store handle, filled by Open and used for every MAPI call on this store. On
            ''' row objects built by the six-argument constructor it stays Nothing until Open runs.
            ''' </summary>
            Friend thisStore As MAPI33.IMsgStore
            Private _entryID As MAPI33.ENTRYID
            ''' <summary>
            ''' Connection number returned by Advise. Dispose treats any nonzero value as an active
            ''' registration and calls Unadvise with it, and DisableNotify resets it to 0.
            ''' </summary>
            Private _adviseConnectionHandle As UInt32
            Private _smtpAddress As String = ""
            Private _defaultStore As Boolean
            Friend _opened As Boolean
            Friend _isPublicFolderStore As Boolean
            Friend _isMailboxStore As Boolean
            ''' <summary>
            ''' True by default, so Dispose also logs off the store. Dispose(False) clears it to
            ''' release the handles without logging off.
            ''' </summary>
            Private closeStore As Boolean = True
            ''' <summary>
            ''' WithEvents ties the six _sink_ handlers below to whatever sink is assigned, and
            ''' reassigning it in EnableNotify detaches them from the previous sink.
            ''' </summary>
            Private WithEvents _sink As AdviseSink
            Private _mapiSession As Session
            Private Shared ReadOnly OpenStoreLocker As New Object

            Public ReadOnly Property SmtpAddress As String
                Get
                    Return _smtpAddress
                End Get
            End Property
            ''' <summary>
            ''' Explicit conversion to the native store, for code that needs the raw interface. It
            ''' returns Nothing before Open, and converting a Nothing StoreClass throws
            ''' NullReferenceException.
            ''' </summary>
            Public Shared Narrowing Operator CType(ByVal value As StoreClass) As MAPI33.IMsgStore
                Return value.thisStore
            End Operator
            Private _displayName As String
            Private _providerDisplayName As String
            Private _resourceType As FlagItem
            Private _type As FlagItem
            Private _rootFolder As FolderClass
            Private _iPMSubtree As FolderClass
            Private _allPublicFolders As FolderClass
            Private _nON_IPMSubtree As FolderClass
            Private _currentTimeMsgID As MAPI33.ENTRYID
            Private _currentTimeFolder As FolderClass

            Private _wellKnownFolderExists As Boolean
            Public Event CriticalNotification(EntryID As MAPI33.ENTRYID, ErrorValue As MAPI33.MAPIERROR, SCode As Integer)
            Public Event ExtendedNotification(EventValue As UInt32, EventParameters() As Byte)
            Public Event NewMailNotification(EntryID As MAPI33.ENTRYID, MessageClass As String, MessageFlags As MAPI33.WellKnownValues.PR_MESSAGE_FLAGS, ParentID As MAPI33.ENTRYID)
            Public Event ObjectNotification(NotificationType As AdviseSink.NotificationTypes, EntryID As MAPI33.ENTRYID, ObjectType As MAPI33.MAPI.TYPE, OldID As MAPI33.ENTRYID, OldParentID As MAPI33.ENTRYID, ParentID As MAPI33.ENTRYID, Tags() As MAPI33.Tags)
            Public Event SearchCompleteNotification(EntryID As MAPI33.ENTRYID, ObjectType As MAPI33.MAPI.TYPE, OldID As MAPI33.ENTRYID, OldParentID As MAPI33.ENTRYID, ParentID As MAPI33.ENTRYID, Tags() As MAPI33.Tags)
            Public Event StatusObjectModified(EntryID As MAPI33.ENTRYID, Values As MAPI33.MapiTypes.Value())
            Public Event TableModified(Index As System.UInt32, Prior As System.UInt32, Result As MAPI33.Error, Row As System.UInt32, TableEvent As MAPI33.MapiNotifications.TableModified.EventType)

            ''' <summary>
            ''' Each handler re-raises the sink's event on this store with identical arguments, so
            ''' subscribers attach to the StoreClass and never see the sink. Nothing is raised until
            ''' EnableNotify has registered a sink.
            ''' </summary>
            Private Sub _sink_CriticalNotification(ByVal EntryID As MAPI33.ENTRYID, ByVal ErrorValue As MAPI33.MAPIERROR, ByVal SCode As Integer) Handles _sink.CriticalNotification
                RaiseEvent CriticalNotification(EntryID, ErrorValue, SCode)
            End Sub
            Private Sub _sink_ExtendedNotification(ByVal EventValue As UInt32, ByVal EventParameters() As Byte) Handles _sink.ExtendedNotification
                RaiseEvent ExtendedNotification(EventValue, EventParameters)
            End Sub
            Private Sub _sink_NewMailNotification(ByVal EntryID As MAPI33.ENTRYID, ByVal MessageClass As String, ByVal MessageFlags As MAPI33.WellKnownValues.PR_MESSAGE_FLAGS, ByVal ParentID As MAPI33.ENTRYID) Handles _sink.NewMailNotification
                RaiseEvent NewMailNotification(EntryID, MessageClass, MessageFlags, ParentID)
            End Sub
            Private Sub _sink_ObjectNotification(ByVal NotificationType As AdviseSink.NotificationTypes, ByVal EntryID As MAPI33.ENTRYID, ByVal ObjectType As MAPI33.MAPI.TYPE, ByVal OldID As MAPI33.ENTRYID, ByVal OldParentID As MAPI33.ENTRYID, ByVal ParentID As MAPI33.ENTRYID, ByVal Tags() As MAPI33.Tags) Handles _sink.ObjectNotification
                RaiseEvent ObjectNotification(NotificationType, EntryID, ObjectType, OldID, OldParentID, ParentID, Tags)
            End Sub
            Private Sub _sink_SearchCompleteNotification(ByVal EntryID As MAPI33.ENTRYID, ByVal ObjectType As MAPI33.MAPI.TYPE, ByVal OldID As MAPI33.ENTRYID, ByVal OldParentID As MAPI33.ENTRYID, ByVal ParentID As MAPI33.ENTRYID, ByVal Tags() As MAPI33.Tags) Handles _sink.SearchCompleteNotification
                RaiseEvent SearchCompleteNotification(EntryID, ObjectType, OldID, OldParentID, ParentID, Tags)
            End Sub
            Private Sub _sink_StatusObjectModified(ByVal EntryID As MAPI33.ENTRYID, ByVal Values As MAPI33.MapiTypes.Value()) Handles _sink.StatusObjectModified
                RaiseEvent StatusObjectModified(EntryID, Values)
            End Sub
            Private Sub _sink_TableModified(ByVal Index As UInt32, ByVal Prior As UInt32, ByVal Result As MAPI33.Error, ByVal Row As UInt32, ByVal TableEvent As MAPI33.MapiNotifications.TableModified.EventType) Handles _sink.TableModified
                RaiseEvent TableModified(Index, Prior, Result, Row, TableEvent)
            End Sub

            ''' <summary>
            ''' Registers a fresh AdviseSink for the requested event types over the whole store,
            ''' because the entry ID passed to Advise is Nothing. It returns True only when Advise
            ''' returns 0. When an exception is caught the function ends without a Return and so
            ''' yields False. Calling it twice without DisableNotify replaces the sink and keeps
            ''' only the newer connection handle.
            ''' </summary>
            Public Function EnableNotify(ByVal EventTypes As MAPI33.IMAPIAdviseSink.EventTypes, Optional ByVal ThreadedEvents As Boolean = False) As Boolean
                _sink = New AdviseSink(ThreadedEvents)
                Try
                    Return (DirectCast(thisStore, __MAPI33__INTERNALS__.MsgStore).Advise(Nothing, EventTypes, _sink, _adviseConnectionHandle) = 0)
                Catch x As Exception
                    Dim x1 As Byte() = Me(BinaryTags.PR_TEST_LINE_SPEED)
                End Try
            End Function
            ''' <summary>
            ''' Call only after EnableNotify: the Finally block disposes _sink unconditionally, so
            ''' with no sink it throws NullReferenceException. Disposal and the handle reset run
            ''' even when Unadvise fails, so Dispose will not try to unadvise the same connection
            ''' again. The result is True only when Unadvise returns 0.
            ''' </summary>
            Public Function DisableNotify() As Boolean
                Try
                    Return (DirectCast(thisStore, __MAPI33__INTERNALS__.MsgStore).Unadvise(_adviseConnectionHandle) = 0)
                Finally
                    _sink.Dispose()
                    _adviseConnectionHandle = Nothing
                End Try
            End Function
            Public ReadOnly Property Session As Session
                Get
                    Return thatSession
                End Get
            End Property
            Public Overrides Function GetHashCode() As Integer
                EntryID.ToString.ToLower.GetHashCode()
            End Function
            Public ReadOnly Property MailboxDN As String
                Get
                    Return _mailboxDN
                End Get
            End Property
            ''' <summary>
            ''' With CalculateValue False this reads the store's stored size property. With True it
            ''' sums the IPM subtree through TotalSize instead, so folders outside that subtree are
            ''' not counted.
            ''' </summary>
            Public ReadOnly Property MailboxSize(Optional ByVal CalculateValue As Boolean = False) As Long
                Get
                    If Not CalculateValue Then
                        Dim sRet As Long = Me(Int32Tags.PR_MESSAGE_SIZE)
                        ' A 32-bit reading at or above 2147483647, the Int32 maximum, is treated
                        ' as saturated and replaced by the 64-bit size property, so sizes beyond
                        ' the Int32 range come from that property.
                        If sRet >= 2147483647 Then sRet = Me(Int64Tags.PR_MESSAGE_SIZE_EXTENDED)
                        Return sRet
                    End If
                    Return Me.IPMSubtree.TotalSize
                End Get
            End Property
            ''' <summary>
            ''' Same choice as MailboxSize: the stored count property by default, or the IPM
            ''' subtree's TotalMessages when CalculateValue is True.
            ''' </summary>
            Public ReadOnly Property MailboxMessageCount(Optional ByVal CalculateValue As Boolean = False) As Integer
                Get
                    If Not CalculateValue Then Return Me(Int32Tags.PR_CONTENT_COUNT)
                    Return Me.IPMSubtree.TotalMessages
                End Get
            End Property
            Public ReadOnly Property MailboxStoreDN As String
                Get
                    Return _mailboxStoreDN
                End Get
            End Property
            Private _mailboxDN As String
            Private _mailboxStoreDN As String
            Private _mailboxGuid As System.Guid
            Private _orgID As System.Guid
            Private Shared _orgIDLocker As New Object
            Public Property UseItemLevelSyncTracking As Boolean
            Public Property RemoteStoreTimeDifference As Single

            ''' <summary>
            ''' Lazily parses a 16-byte binary property into a Guid. Any other length or a missing
            ''' value leaves the cache at Guid.Empty, so every later call reads the property again.
            ''' </summary>
            Public ReadOnly Property MailboxGuid As System.Guid
                Get
                    If _mailboxGuid = Guid.Empty Then
                        Dim MDBGuidBytes As Byte() = Me(&H67070102L, False).ValueAsBinary
                        If MDBGuidBytes IsNot Nothing AndAlso MDBGuidBytes.Length = 16 Then _mailboxGuid = New System.Guid(MDBGuidBytes)
                    End If
                    Return _mailboxGuid
                End Get
            End Property
            ''' <summary>
            ''' Double-checked lazy load. The outer test avoids locking once the value is cached,
            ''' and the inner test stops a second waiting thread from repeating the address-book
            ''' lookup. The lock is shared by every StoreClass, while the cached value is per
            ''' instance.
            ''' </summary>
            Public ReadOnly Property OrgID As Guid
                Get
                    If _orgID = Guid.Empty Then
                        SyncLock _orgIDLocker
                            If _orgID = Guid.Empty Then
                                Dim MailboxOwnerEID As MAPI33.ENTRYID = Me.[Property](EntryIDTags.PR_MAILBOX_OWNER_ENTRYID)
                                ' A store without an owner entry ID returns Guid.Empty. Return
                                ' inside SyncLock releases the lock, and the cache stays empty, so
                                ' later calls try again.
                                If MailboxOwnerEID Is Nothing Then Return Nothing
                                Using AE As AddressEntryClass = Me.Session.GetAddressEntry(MailboxOwnerEID, False)
                                    If AE.PropertyExists(BinaryTags.PR_EMS_AB_OBJECT_GUID) Then
                                        Dim EABLoc() As Byte = AE(BinaryTags.PR_EMS_AB_OBJECT_GUID)
                                        ' Only exactly 16 bytes form a Guid. For any other length,
                                        ' an exception already recorded on the address entry is
                                        ' rethrown in place of the InvalidCastException, so the
                                        ' caller sees the underlying MAPI error when there is one.
                                        If EABLoc.Length = 16 Then
                                            _orgID = New Guid(EABLoc)
                                        Else
                                            If AE.LastException IsNot Nothing Then Throw AE.LastException
                                            Throw New InvalidCastException("Unable to get the OrgID. The bytes returned for PR_EMS_AB_OBJECT_GUID were not in the correct format. The returned value contained " & EABLoc.Length & " bytes.")
                                        End If
                                    Else
                                        Throw New Generic.KeyNotFoundException("Unable to get the OrgID from the address book.  Could not get the PR_EMS_AB_OBJECT_GUID from the Address Book entry of '" & AE.EmailAddress & "'")
                                    End If
                                End Using
                            End If
                        End SyncLock
                    End If
                    Return _orgID
                End Get
            End Property

            ''' <summary>
            ''' Lets the store provider decide whether two entry IDs name the same object, which can
            ''' be true even when their bytes differ. Any nonzero result from CompareEntryIDs forces
            ''' False, whatever the output flag holds.
            ''' </summary>
            Public Function EntryIDsAreSame(ByVal ID1 As MAPI33.ENTRYID, ByVal ID2 As MAPI33.ENTRYID) As Boolean
                Dim Results As Boolean
                Dim ret As MAPI33.Error = DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).CompareEntryIDs(ID1, ID2, Results)
                If ret <> 0 Then Results = False
                Return Results
            End Function
            ''' <summary>
            ''' Answers by trying to open the entry with best access. On success the opened object
            ''' is disposed at once and True is returned. A nonzero result or any exception returns
            ''' False, so an entry the session cannot open counts as absent.
            ''' </summary>
            Public Function EntryIDExists(ByVal EntryID As MAPI33.ENTRYID) As Boolean
                Try
                    Dim objFolder As MAPI33.IUnknown = Nothing, objType As MAPI33.MAPI.TYPE
                    If DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).OpenEntry(EntryID, Nothing, MAPI33.MAPI_OPEN_HELPER.MAPI_BEST_ACCESS, objType, objFolder) = 0 Then
                        DirectCast(objFolder, __MAPI33__INTERNALS__.Unknown).Dispose()
                        Return True
                    Else
                        Return False
                    End If
                Catch x As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' Handles folders whose entry ID lives in a property on the store object itself. If
            ''' that property already holds an ID, it is returned without opening the folder.
            ''' Otherwise a generic folder is created under the requested parent, its ID is written
            ''' to the store property, and SaveChanges commits it. FolderName is ByRef, so the
            ''' caller's variable receives the resolved name, for example "Shortcuts" for Favorites.
            ''' </summary>
            Private Function CreateWellKnown_MDB(ByVal PropID As EntryIDTags, ByVal FolderType As WellKnownFolders, ByRef FolderName As String, ByVal ChildOf As WellKnownFolders, Optional ByVal MultivaluedIndex As Integer = -1) As MAPI33.ENTRYID
                ' A Nothing or empty name falls back to the enum member's Description attribute. A
                ' member without one would make the (0) index throw IndexOutOfRangeException, and
                ' every member that CreateWellKnownFolder routes here carries a Description.
                If String.IsNullOrEmpty(FolderName) Then FolderName = CType(FolderType.GetType.GetMember(FolderType.ToString)(0).GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False)(0), ComponentModel.DescriptionAttribute).Description
                Dim thisEID As MAPI33.ENTRYID = Me(PropID)
                If thisEID Is Nothing Then
                    ' A NonIpmSubtree parent means the root folder here, not the NON_IPMSubtree
                    ' folder. IpmSubtree uses the cached IPMSubtree, and any other value opens
                    ' that well-known folder as the parent and disposes it afterwards.
                    If ChildOf = WellKnownFolders.NonIpmSubtree Then
                        Using fldr As FolderClass = Me.RootFolder.NewSubFolder(FolderName, FolderClass.FolderTypes.Generic, "\", True)
                            thisEID = fldr.EntryID
                            If MultivaluedIndex >= 0 Then
                                Me(PropID) = thisEID
                            Else
                                Me(PropID) = thisEID
                            End If
                            Me.SaveChanges()
                        End Using
                    ElseIf ChildOf = WellKnownFolders.IpmSubtree Then
                        Using fldr As FolderClass = Me.IPMSubtree.NewSubFolder(FolderName, FolderClass.FolderTypes.Generic, "\", True)
                            thisEID = fldr.EntryID
                            If MultivaluedIndex >= 0 Then
                                Me(PropID) = thisEID
                            Else
                                Me(PropID) = thisEID
                            End If
                            Me.SaveChanges()
                        End Using
                    Else
                        Using parentFldr As FolderClass = Me.WellKnownFolder(ChildOf, Nothing)
                            Using fldr As FolderClass = parentFldr.NewSubFolder(FolderName, FolderClass.FolderTypes.Generic, "\", True)
                                thisEID = fldr.EntryID
                                If MultivaluedIndex >= 0 Then
                                    Me(PropID) = thisEID
                                Else
                                    Me(PropID) = thisEID
                                End If
                                Me.SaveChanges()
                            End Using
                        End Using
                    End If
                End If
                Return thisEID
            End Function
            ''' <summary>
            ''' Handles folders whose entry ID is kept in the same property on both the Inbox and
            ''' the root folder, optionally as one element of a multi-valued property. It reconciles
            ''' the two copies: if both are missing it creates a folder and writes both. If one is
            ''' missing it checks that the other opens and copies it across, and if both exist it
            ''' checks that the Inbox copy opens. Any failed open jumps to folder creation, and the
            ''' Inbox value is returned.
            ''' </summary>
            Private Function CreateWellKnown_RootAndInbox(ByVal PropID As EntryIDTags, ByVal FolderType As WellKnownFolders, ByRef FolderName As String, ByVal ChildOf As WellKnownFolders, Optional ByVal MultivaluedIndex As Integer = -1) As MAPI33.ENTRYID

                ' Unlike CreateWellKnown_MDB, a member with no Description falls back to its enum
                ' name, so this path cannot throw on a missing attribute.
                If String.IsNullOrEmpty(FolderName) Then

                    Dim desc As Object() = FolderType.GetType.GetMember(FolderType.ToString)(0).GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False)
                    If desc IsNot Nothing AndAlso desc.Length <> 0 Then
                        FolderName = (CType(desc(0), ComponentModel.DescriptionAttribute)).Description
                    Else
                        FolderName = FolderType.ToString
                    End If
                End If
                Dim strType As Object = Nothing
                ' The HelpKeyword attribute carries the container class for a newly created
                ' folder, for example "IPF.Appointment" for Calendar. Members without one, such as
                ' JunkMail, get no container class set.
                Dim ctnrClass As Object() = FolderType.GetType.GetMember(FolderType.ToString)(0).GetCustomAttributes(GetType(ComponentModel.Design.HelpKeywordAttribute), False)
                If ctnrClass IsNot Nothing AndAlso ctnrClass.Length <> 0 Then
                    strType = (CType(ctnrClass(0), ComponentModel.Design.HelpKeywordAttribute)).HelpKeyword
                End If
                ' If the Inbox cannot be obtained, the whole reconciliation is skipped and the
                ' function returns Nothing at its end. Using disposes the Inbox on every exit,
                ' including the early Return.
                Using Inbox As FolderClass = Me.WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                    If Inbox IsNot Nothing Then
                        Dim thisEID_render, thisEID_root As MAPI33.ENTRYID
                        ' A negative MultivaluedIndex reads the whole single-valued property. An
                        ' index of 0 or more reads that element, for example 4 for JunkMail, so
                        ' several folders share one multi-valued property without clashing.
                        If MultivaluedIndex < 0 Then
                            thisEID_render = Inbox.[Property](PropID)
                            thisEID_root = Me.RootFolder(PropID)
                        Else
                            thisEID_render = Inbox.[Property](PropID, MultivaluedIndex)
                            thisEID_root = Me.RootFolder.[Property](PropID, MultivaluedIndex)
                        End If
                        ' IPMSubtree and NON_IPMSubtree are cached and owned by this store, while
                        ' WellKnownFolder returns a new object. The Finally below therefore
                        ' disposes only the latter case.
                        Dim ParentContainer As FolderClass
                        Select Case ChildOf
                            Case WellKnownFolders.NonIpmSubtree : ParentContainer = Me.NON_IPMSubtree
                            Case WellKnownFolders.IpmSubtree : ParentContainer = Me.IPMSubtree
                            Case Else : ParentContainer = Me.WellKnownFolder(ChildOf, Nothing)
                        End Select
                        Try
                            '- If neither property exists then create a folder and write the property to both the Inbox and to the root folder.
                            If thisEID_render Is Nothing AndAlso thisEID_root Is Nothing Then
' Shared creation block. It is entered directly when both IDs are missing, or by GoTo from the
' branches below when a stored ID fails to open. The Inbox is saved before the root folder, and
' both IDs are set to the new folder's ID so the Return below reports it.
createNewFolder:
                                Using thisFolder As FolderClass = ParentContainer.NewSubFolder(FolderName, "", FolderClass.FolderTypes.Generic, True, True)
                                    If strType IsNot Nothing Then thisFolder(StringTags.PR_CONTAINER_CLASS, "|") = CStr(strType)
                                    If MultivaluedIndex >= 0 Then
                                        Inbox.[Property](PropID, MultivaluedIndex) = thisFolder.EntryID
                                    Else
                                        Inbox.[Property](PropID) = thisFolder.EntryID
                                    End If
                                    Inbox.SaveChanges()
                                    If MultivaluedIndex >= 0 Then
                                        Me.RootFolder.[Property](PropID, MultivaluedIndex) = thisFolder.EntryID
                                    Else
                                        Me.RootFolder.[Property](PropID) = thisFolder.EntryID
                                    End If
                                    RootFolder.SaveChanges()
                                    thisEID_render = thisFolder.EntryID
                                    thisEID_root = thisFolder.EntryID
                                End Using
                            ElseIf thisEID_render Is Nothing Then '- we know from above 'If' statement that the thisEID_root is not NULL
                                ' Root copy present, Inbox copy missing: the root's folder is
                                ' opened to show it exists, then the same ID is written to the
                                ' Inbox. A Nothing result or any exception during the open sends
                                ' control to createNewFolder, so a stale root pointer is replaced
                                ' rather than copied.
                                Try
                                    Using fldr As FolderClass = Me.FolderFromID(thisEID_root)
                                        If fldr Is Nothing Then GoTo createNewFolder
                                        If MultivaluedIndex >= 0 Then
                                            Inbox.[Property](PropID, MultivaluedIndex) = thisEID_root
                                        Else
                                            Inbox.[Property](PropID) = thisEID_root
                                        End If
                                        Inbox.SaveChanges()
                                        thisEID_render = thisEID_root
                                    End Using
                                Catch x As Exception
                                    GoTo createNewFolder
                                End Try
                            ElseIf thisEID_root Is Nothing Then '- we know from above 'If' statement that the thisEID_render is not NULL
                                ' Mirror case: the Inbox copy is opened and then written to the
                                ' root folder, using the opened folder's own EntryID.
                                Try
                                    Using fldr As FolderClass = Me.FolderFromID(thisEID_render)
                                        If fldr Is Nothing Then GoTo createNewFolder
                                        If MultivaluedIndex >= 0 Then
                                            Me.RootFolder.[Property](PropID, MultivaluedIndex) = fldr.EntryID
                                        Else
                                            Me.RootFolder.[Property](PropID) = fldr.EntryID
                                        End If
                                        RootFolder.SaveChanges()
                                        thisEID_root = thisEID_render
                                    End Using
                                Catch x As Exception
                                    GoTo createNewFolder
                                End Try
                            Else
                                ' Both copies present: only the Inbox copy is opened as a check.
                                ' The root copy is left as it is, even if it names a different
                                ' folder.
                                Try
                                    Using fldr As FolderClass = Me.FolderFromID(thisEID_render)
                                    End Using
                                Catch x As Exception
                                    GoTo createNewFolder
                                End Try
                            End If

                            ' The Inbox copy is the result in every branch, and after creation it
                            ' equals the new folder's ID.
                            Return thisEID_render
                        Finally
                            ' Only a parent obtained from WellKnownFolder is disposed here. The
                            ' cached subtree folders are left alone because the store's Dispose
                            ' releases them later.
                            If ChildOf <> WellKnownFolders.IpmSubtree AndAlso ChildOf <> WellKnownFolders.NonIpmSubtree Then ParentContainer.Dispose()
                        End Try
                    End If
                End Using
                Return Nothing
            End Function
            ''' <summary>
            ''' Handles folders registered in the binary PR_ADDITIONAL_REN_ENTRYIDS_EX list. It
            ''' always creates a new folder under IPMSubtree, then finds or adds the list block
            ''' whose FolderID matches the type, empties it and stores the new folder as its only
            ''' element. The list is read from NON_IPMSubtree if present, else from the Inbox, else
            ''' built from scratch. The updated list is written to both folders, and the three
            ''' branches repeat the same steps.
            ''' </summary>
            Private Function CreateWellknown_AdditionalRenEx(FolderType As WellKnownFolders, FolderName As String, ChildOf As WellKnownFolders) As MAPI33.ENTRYID
                If String.IsNullOrEmpty(FolderName) Then FolderName = CType(FolderType.GetType.GetMember(FolderType.ToString)(0).GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False)(0), ComponentModel.DescriptionAttribute).Description
                Using WKF As FolderClass = IPMSubtree.NewSubFolder(FolderName, "", FolderClass.FolderTypes.Generic, True, True)
                ' Only the conversation-action and quick-step folders are marked hidden; the other
                ' four types stay visible.
                If FolderType = WellKnownFolders.ConversationActionSettings OrElse FolderType = WellKnownFolders.QuickStepSettings Then WKF.[Property](BooleanTags.PR_ATTR_HIDDEN) = True
                Dim lstRen As AdditionalRenID = Nothing
                If NON_IPMSubtree.PropertyExists(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) Then
                    Using ms As New System.IO.MemoryStream(NON_IPMSubtree(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX))
                        Dim ColRenIDs As AdditionalrenIDsEx = AdditionalrenIDsEx.FromStream(ms)
                        For Each WKFolder As AdditionalRenID In ColRenIDs
                            Select Case FolderType
                                Case WellKnownFolders.RSSFeeds : If WKFolder.FolderID = 32769 Then lstRen = WKFolder : Exit For
                                Case WellKnownFolders.ConversationActionSettings : If WKFolder.FolderID = 32774 Then lstRen = WKFolder : Exit For
                                Case WellKnownFolders.SuggestedContacts : If WKFolder.FolderID = 32776 Then lstRen = WKFolder : Exit For
                                Case WellKnownFolders.QuickStepSettings : If WKFolder.FolderID = 32775 Then lstRen = WKFolder : Exit For
                                Case WellKnownFolders.ToDoSearch : If WKFolder.FolderID = 32772 Then lstRen = WKFolder : Exit For
                                Case WellKnownFolders.TrackedMailProcessing : If WKFolder.FolderID = 32770 Then lstRen = WKFolder : Exit For
                                Case WellKnownFolders.SyncIssues
                                Case WellKnownFolders.Tasks
                                Case WellKnownFolders.Views
                            End Select
                        Next
                        ' Reusing and clearing an existing block means the new folder replaces any
                        ' earlier registration instead of adding a second entry. A missing block
                        ' is created with the mapped FolderID and appended.
                        If lstRen IsNot Nothing Then
                            lstRen.Elements.Clear()
                        Else
                            lstRen = New AdditionalRenID
                            Select Case FolderType
                                Case WellKnownFolders.RSSFeeds : lstRen.FolderID = 32769
                                Case WellKnownFolders.ConversationActionSettings : lstRen.FolderID = 32774
                                Case WellKnownFolders.SuggestedContacts : lstRen.FolderID = 32776
                                Case WellKnownFolders.QuickStepSettings : lstRen.FolderID = 32775
                                Case WellKnownFolders.ToDoSearch : lstRen.FolderID = 32772
                                Case WellKnownFolders.TrackedMailProcessing : lstRen.FolderID = 32770
                                Case WellKnownFolders.SyncIssues
                                Case WellKnownFolders.Tasks
                                Case WellKnownFolders.Views
                            End Select
                            ColRenIDs.Add(lstRen)
                        End If
                        lstRen.Elements.Add(New AdditionalRenIDsElement With {.EntryID = WKF.EntryID})
                        ' The same serialized bytes go to NON_IPMSubtree and to the Inbox, keeping
                        ' both copies identical. WellKnownFolderEntryID reads the NON_IPMSubtree
                        ' copy, so it finds the new folder.
                        NON_IPMSubtree(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) = ColRenIDs.ToBytes
                        NON_IPMSubtree.SaveChanges()
                        ' A separate Inbox object is opened and disposed here because this branch
                        ' has no Inbox in scope.
                        Dim Inbox As FolderClass = Me.WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                        Inbox(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) = ColRenIDs.ToBytes
                        Inbox.SaveChanges()
                        Inbox.Dispose()
                        Inbox = Nothing
                        If FolderType = WellKnownFolders.RSSFeeds Then
                            ' Worked example with LCID 1033 and a template of N bytes: the digits
                            ' "1033" give 8 UTF-16 bytes, and ReDim to upper bound N+9 makes N+10
                            ' bytes. The locale lands at offset N+10-2-8 = N, and bytes N+8 and
                            ' N+9 stay 0 as a terminator. Then N+10-44 = N-34 is written
                            ' little-endian into the four bytes at offset 40.
                            Dim binNewFldrVal() As Byte = HexStringToBytes(RSSHomePage)
                            Dim localeHex() As Byte = System.Text.Encoding.Unicode.GetBytes(System.Globalization.CultureInfo.CurrentCulture.LCID.ToString)
                            ReDim Preserve binNewFldrVal(0 To binNewFldrVal.Length + localeHex.Length + 1)
                            Buffer.BlockCopy(localeHex, 0, binNewFldrVal, (binNewFldrVal.Length - 2) - localeHex.Length, localeHex.Length)
                            Buffer.BlockCopy(BitConverter.GetBytes(binNewFldrVal.Length - 44), 0, binNewFldrVal, 40, 4)
                            WKF(BinaryTags.PR_FOLDER_WEBVIEWINFO) = binNewFldrVal
                            WKF.SaveChanges()
                        End If
                    End Using
                Else
                    ' NON_IPMSubtree has no list, so the Inbox copy is used. Either way the result
                    ' is written to both folders, so later calls take the first branch.
                    Using Inbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                        If Inbox.PropertyExists(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) Then
                            Using ms As New System.IO.MemoryStream(Inbox(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX))
                                Dim ColRenIDs As AdditionalrenIDsEx = AdditionalrenIDsEx.FromStream(ms)
                                For Each WKFolder As AdditionalRenID In ColRenIDs
                                    Select Case FolderType
                                        Case WellKnownFolders.RSSFeeds : If WKFolder.FolderID = 32769 Then lstRen = WKFolder : Exit For
                                        Case WellKnownFolders.ConversationActionSettings : If WKFolder.FolderID = 32774 Then lstRen = WKFolder : Exit For
                                        Case WellKnownFolders.SuggestedContacts : If WKFolder.FolderID = 32776 Then lstRen = WKFolder : Exit For
                                        Case WellKnownFolders.QuickStepSettings : If WKFolder.FolderID = 32775 Then lstRen = WKFolder : Exit For
                                        Case WellKnownFolders.ToDoSearch : If WKFolder.FolderID = 32772 Then lstRen = WKFolder : Exit For
                                        Case WellKnownFolders.TrackedMailProcessing : If WKFolder.FolderID = 32770 Then lstRen = WKFolder : Exit For
                                        Case WellKnownFolders.SyncIssues
                                        Case WellKnownFolders.Tasks
                                        Case WellKnownFolders.Views
                                    End Select
                                Next
                                If lstRen IsNot Nothing Then
                                    lstRen.Elements.Clear()
                                Else
                                    lstRen = New AdditionalRenID
                                    Select Case FolderType
                                        Case WellKnownFolders.RSSFeeds : lstRen.FolderID = 32769
                                        Case WellKnownFolders.ConversationActionSettings : lstRen.FolderID = 32774
                                        Case WellKnownFolders.SuggestedContacts : lstRen.FolderID = 32776
                                        Case WellKnownFolders.QuickStepSettings : lstRen.FolderID = 32775
                                        Case WellKnownFolders.ToDoSearch : lstRen.FolderID = 32772
                                        Case WellKnownFolders.TrackedMailProcessing : lstRen.FolderID = 32770
                                        Case WellKnownFolders.SyncIssues
                                        Case WellKnownFolders.Tasks
                                        Case WellKnownFolders.Views
                                    End Select
                                    ColRenIDs.Add(lstRen)
                                End If
                                lstRen.Elements.Add(New AdditionalRenIDsElement With {.EntryID = WKF.EntryID})
                                NON_IPMSubtree(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) = ColRenIDs.ToBytes
                                NON_IPMSubtree.SaveChanges()
                                Dim objInbox As FolderClass = Me.WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                                objInbox(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) = ColRenIDs.ToBytes
                                objInbox.SaveChanges()
                                objInbox.Dispose()
                                objInbox = Nothing
                                If FolderType = WellKnownFolders.RSSFeeds Then
                                    ' Same RSS web-view layout as in the first branch: template,
                                    ' UTF-16 locale digits, two zero bytes, and the total length
                                    ' minus 44 at offset 40.
                                    Dim binNewFldrVal() As Byte = HexStringToBytes(RSSHomePage)
                                    Dim localeHex() As Byte = System.Text.Encoding.Unicode.GetBytes(System.Globalization.CultureInfo.CurrentCulture.LCID.ToString)
                                    ReDim Preserve binNewFldrVal(0 To binNewFldrVal.Length + localeHex.Length + 1)
                                    Buffer.BlockCopy(localeHex, 0, binNewFldrVal, (binNewFldrVal.Length - 2) - localeHex.Length, localeHex.Length)
                                    Buffer.BlockCopy(BitConverter.GetBytes(binNewFldrVal.Length - 44), 0, binNewFldrVal, 40, 4)
                                    WKF(BinaryTags.PR_FOLDER_WEBVIEWINFO) = binNewFldrVal
                                    WKF.SaveChanges()
                                End If
                            End Using
                        Else
                            ' Neither folder has a list, so one is built holding a single block
                            ' for this type, with the new folder as its only element.
                            Dim lstRenV As New AdditionalrenIDsEx
                            Dim lstRenVItem As New AdditionalRenID
                            Select Case FolderType
                                Case WellKnownFolders.RSSFeeds : lstRenVItem.FolderID = 32769
                                Case WellKnownFolders.ConversationActionSettings : lstRenVItem.FolderID = 32774
                                Case WellKnownFolders.SuggestedContacts : lstRenVItem.FolderID = 32776
                                Case WellKnownFolders.QuickStepSettings : lstRenVItem.FolderID = 32775
                                Case WellKnownFolders.ToDoSearch : lstRenVItem.FolderID = 32772
                                Case WellKnownFolders.TrackedMailProcessing : lstRenVItem.FolderID = 32770
                                Case WellKnownFolders.SyncIssues
                                Case WellKnownFolders.Tasks
                                Case WellKnownFolders.Views
                            End Select
                            lstRenVItem.Elements.Add(New AdditionalRenIDsElement With {.EntryID = WKF.EntryID})
                            lstRenV.Add(lstRenVItem)
                            NON_IPMSubtree(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) = lstRenV.ToBytes
                            NON_IPMSubtree.SaveChanges()
                            Dim objInbox As FolderClass = Me.WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            objInbox(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) = lstRenV.ToBytes
                            objInbox.SaveChanges()
                            objInbox.Dispose()
                            objInbox = Nothing
                            If FolderType = WellKnownFolders.RSSFeeds Then
                                ' Same RSS web-view layout as in the first branch.
                                Dim binNewFldrVal() As Byte = HexStringToBytes(RSSHomePage)
                                Dim localeHex() As Byte = System.Text.Encoding.Unicode.GetBytes(System.Globalization.CultureInfo.CurrentCulture.LCID.ToString)
                                ReDim Preserve binNewFldrVal(0 To binNewFldrVal.Length + localeHex.Length + 1)
                                Buffer.BlockCopy(localeHex, 0, binNewFldrVal, (binNewFldrVal.Length - 2) - localeHex.Length, localeHex.Length)
                                Buffer.BlockCopy(BitConverter.GetBytes(binNewFldrVal.Length - 44), 0, binNewFldrVal, 40, 4)
                                WKF(BinaryTags.PR_FOLDER_WEBVIEWINFO) = binNewFldrVal
                                WKF.SaveChanges()
                            End If
                        End If
                    End Using
                End If
                ' The new folder's ID is returned whichever branch ran, and the Using then
                ' disposes the folder object.
                Return WKF.EntryID
                End Using
            End Function
            ''' <summary>
            ''' Named mutex created when the class is first used. A named mutex is visible to every
            ''' process on the machine that opens the same name.
            ''' </summary>
            Private Shared _openStoreMutex As New Threading.Mutex(False, "PS.MapiOpenStore-Mutex")
            ''' <summary>
            ''' Per-thread flag set by the outermost CreateWellKnownFolder that takes the folder
            ''' mutex, so any re-entrant call on the same thread skips taking it again. Because it
            ''' is ThreadStatic, calls on other threads still wait on the mutex.
            ''' </summary>
            <ThreadStatic()>
            Private Shared _ignoreMutex As Boolean
            ''' <summary>
            ''' Returns the entry ID of a well-known folder, creating it when missing, by sending
            ''' each type to one of three strategies: a store property (CreateWellKnown_MDB), a
            ''' property shared by the Inbox and root (CreateWellKnown_RootAndInbox), or the
            ''' extended additional-REN list. Types with an empty Case, such as Inbox or MtsIn, fall
            ''' out of the Select and return Nothing. The two address-book types throw
            ''' NotSupportedException.
            ''' </summary>
            Public Function CreateWellKnownFolder(ByVal FolderType As WellKnownFolders, Optional ByVal FolderName As String = Nothing) As MAPI33.ENTRYID
                Dim folderMutex As Utility.MutexThis = Nothing
                Try
                    ' Only the call that actually takes the mutex sets the flag and later releases
                    ' it. A nested call finds the flag set and leaves folderMutex Nothing.
                    If Not _ignoreMutex Then
                        folderMutex = New Utility.MutexThis("Sytenor.CreateWellKnownFolder.Mutex")
                        _ignoreMutex = True
                    End If
                    ' The IPM subtree is validated with flags 3 before any work, and failures are
                    ' ignored, so creation goes ahead regardless.
                    Try
                        Dim values As MAPI33.MapiTypes.Value() = Nothing
                        Dim mapiError As MAPI33.MAPIERROR = Nothing
                        MAPI33.Helpers.EntryIds.Folders.ValidateIPMSubtree(Me.thisStore, CType(3, MAPI33.Helpers.EntryIds.Folders.FLAGS), values, mapiError)
                    Catch x As Exception
                    End Try
                    Select Case FolderType
                        Case WellKnownFolders.AddrBook : Throw New NotSupportedException("The 'AddrBook' well-known folder is not supposed to be a folder.  Please contact Ellerix Support.")
                        Case WellKnownFolders.AddrBookForLocalSite : Throw New NotSupportedException("The 'Address Book for Local Site' is not supposed to be an actual folder.  Please contact Ellerix Support")
                        Case WellKnownFolders.Calendar : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_APPOINTMENT_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.CommonViews : Return CreateWellKnown_MDB(EntryIDTags.PR_COMMON_VIEWS_ENTRYID, FolderType, FolderName, WellKnownFolders.NonIpmSubtree)
                        ' The sync-issue folders and JunkMail share the multi-valued
                        ' additional-REN property by index: SyncIssues 1 under IpmSubtree, then
                        ' Conflicts 0, LocalFailures 2 and ServerFailures 3 under the SyncIssues
                        ' folder, and JunkMail 4 under IpmSubtree.
                        Case WellKnownFolders.Conflicts : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, FolderType, FolderName, WellKnownFolders.SyncIssues, 0)
                        Case WellKnownFolders.ConversationActionSettings : Return CreateWellknown_AdditionalRenEx(WellKnownFolders.ConversationActionSettings, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.Contacts : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_CONTACT_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.DeferredAction : Return CreateWellKnown_MDB(EntryIDTags.PR_IPM_DAF_ENTRYID, FolderType, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.DeletedItems : Return CreateWellKnown_MDB(EntryIDTags.PR_IPM_WASTEBASKET_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.Drafts : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_DRAFTS_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.Favorites : Return CreateWellKnown_MDB(EntryIDTags.PR_IPM_FAVORITES_ENTRYID, FolderType, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.Finder : Return CreateWellKnown_MDB(EntryIDTags.PR_FINDER_ENTRYID, FolderType, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.FreeBusyForLocalSite
                        Case WellKnownFolders.Inbox
                        Case WellKnownFolders.IpmSubtree : Return Me.IPMSubtree.EntryID
                        Case WellKnownFolders.Journal : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_JOURNAL_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.JunkMail : Dim FolderEID As MAPI33.ENTRYID = CreateWellKnown_RootAndInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, FolderType, FolderName, WellKnownFolders.IpmSubtree, 4) : Return FolderEID
                        Case WellKnownFolders.LocalFailures : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, FolderType, FolderName, WellKnownFolders.SyncIssues, 2)
                        Case WellKnownFolders.MtsIn
                        Case WellKnownFolders.MtsOut
                        Case WellKnownFolders.NewsGroup
                        Case WellKnownFolders.NonIpmSubtree : Return Me.NON_IPMSubtree.EntryID
                        Case WellKnownFolders.Notes : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_NOTE_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.OfflineAddrBook
                        Case WellKnownFolders.Outbox : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_OUTBOX_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.QuickStepSettings : Return CreateWellknown_AdditionalRenEx(WellKnownFolders.QuickStepSettings, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.ReminderOffline
                        Case WellKnownFolders.ReminderOnline
                        Case WellKnownFolders.Schedule : Return CreateWellKnown_MDB(EntryIDTags.PR_SCHEDULE_FOLDER_ENTRYID, FolderType, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.SchedulePlusFreeBusy
                        Case WellKnownFolders.SentMail : Return CreateWellKnown_MDB(EntryIDTags.PR_IPM_SENTMAIL_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.ServerFailures : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, FolderType, FolderName, WellKnownFolders.SyncIssues, 3)
                        Case WellKnownFolders.SuggestedContacts : Return CreateWellknown_AdditionalRenEx(WellKnownFolders.SuggestedContacts, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.SyncIssues : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, FolderType, FolderName, WellKnownFolders.IpmSubtree, 1)
                        Case WellKnownFolders.Tasks : Return CreateWellKnown_RootAndInbox(EntryIDTags.PR_IPM_TASK_ENTRYID, FolderType, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.Views : Return CreateWellKnown_MDB(EntryIDTags.PR_VIEWS_ENTRYID, FolderType, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.RSSFeeds : Return CreateWellknown_AdditionalRenEx(WellKnownFolders.RSSFeeds, FolderName, WellKnownFolders.IpmSubtree)
                        Case WellKnownFolders.ToDoSearch : Return CreateWellknown_AdditionalRenEx(WellKnownFolders.ToDoSearch, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.TrackedMailProcessing : Return CreateWellknown_AdditionalRenEx(WellKnownFolders.TrackedMailProcessing, FolderName, WellKnownFolders.NonIpmSubtree)
                        Case WellKnownFolders.OtherStandardFolder
                    End Select
                Finally
                    ' Releasing in Finally frees the mutex and clears the per-thread flag even
                    ' when a creation step throws, so the next call on this thread can take it
                    ' again.
                    If folderMutex IsNot Nothing Then
                        folderMutex.Dispose()
                        _ignoreMutex = False
                    End If
                End Try
            End Function
            ''' <summary>
            ''' Looks up the entry ID of a well-known folder without creating anything. The source
            ''' depends on the type: MAPI33 helpers on the store, properties on the Inbox, the
            ''' store's receive folder, the NON_IPMSubtree extended list, or a fixed ID for
            ''' PublicFolders. Branches whose Inbox is Nothing, or whose list property is absent,
            ''' fall through the Select and return Nothing.
            ''' </summary>
            Public ReadOnly Property WellKnownFolderEntryID(ByVal FolderType As WellKnownFolders) As MAPI33.ENTRYID
                Get
                    Select Case FolderType
                        Case WellKnownFolders.AddrBook
                            Return MAPI33.Helpers.EntryIds.Folders.AddrBook(Me.thisStore)
                        Case WellKnownFolders.AddrBookForLocalSite
                            Return MAPI33.Helpers.EntryIds.Folders.AddrBookForLocalSite(Me.thisStore)
                        Case WellKnownFolders.Calendar
                            ' Each Inbox-based case opens the Inbox through WellKnownFolder, reads
                            ' one property and disposes the Inbox with Using. Calendar, Conflicts
                            ' and Contacts rethrow the Inbox's recorded exception when the value
                            ' is Nothing; the other Inbox cases just return Nothing.
                            Dim objFldr As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objFldr IsNot Nothing Then
                                Using objFldr
                                    Dim strRes As MAPI33.ENTRYID = objFldr(EntryIDTags.PR_IPM_APPOINTMENT_ENTRYID)
                                    If strRes Is Nothing AndAlso objFldr.LastException IsNot Nothing Then Throw objFldr.LastException
                                    Return strRes
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.CommonViews
                            Return MAPI33.Helpers.EntryIds.Folders.CommonViews(Me.thisStore)
                        Case WellKnownFolders.Conflicts
                            Dim objFldr As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objFldr IsNot Nothing Then
                                Using objFldr
                                    Dim strRes As MAPI33.ENTRYID = objFldr(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS)
                                    If strRes Is Nothing AndAlso objFldr.LastException IsNot Nothing Then Throw objFldr.LastException
                                    Return strRes
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.Contacts
                            Dim objFldr As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objFldr IsNot Nothing Then
                                Using objFldr
                                    Dim strRes As MAPI33.ENTRYID = objFldr(EntryIDTags.PR_IPM_CONTACT_ENTRYID)
                                    If strRes Is Nothing AndAlso objFldr.LastException IsNot Nothing Then Throw objFldr.LastException
                                    Return strRes
                                End Using
                            Else

                            End If
                        ' The extended-list types parse the binary list from NON_IPMSubtree and
                        ' return the first element of the block whose FolderID matches the same
                        ' mapping used at creation. No matching block gives Nothing.
                        Case WellKnownFolders.ConversationActionSettings, WellKnownFolders.QuickStepSettings, WellKnownFolders.SuggestedContacts, WellKnownFolders.RSSFeeds, WellKnownFolders.ToDoSearch, WellKnownFolders.TrackedMailProcessing
                            If NON_IPMSubtree.PropertyExists(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX) Then
                                Dim lstRen As AdditionalRenID = Nothing
                                Using ms As New System.IO.MemoryStream(NON_IPMSubtree(BinaryTags.PR_ADDITIONAL_REN_ENTRYIDS_EX))
                                    Dim ColRenIDs As AdditionalrenIDsEx = AdditionalrenIDsEx.FromStream(ms)
                                    For Each WKFolder As AdditionalRenID In ColRenIDs
                                        Select Case FolderType
                                            Case WellKnownFolders.RSSFeeds : If WKFolder.FolderID = 32769 Then lstRen = WKFolder : Exit For
                                            Case WellKnownFolders.ConversationActionSettings : If WKFolder.FolderID = 32774 Then lstRen = WKFolder : Exit For
                                            Case WellKnownFolders.SuggestedContacts : If WKFolder.FolderID = 32776 Then lstRen = WKFolder : Exit For
                                            Case WellKnownFolders.QuickStepSettings : If WKFolder.FolderID = 32775 Then lstRen = WKFolder : Exit For
                                            Case WellKnownFolders.ToDoSearch : If WKFolder.FolderID = 32772 Then lstRen = WKFolder : Exit For
                                            Case WellKnownFolders.TrackedMailProcessing : If WKFolder.FolderID = 32770 Then lstRen = WKFolder : Exit For
                                            Case WellKnownFolders.SyncIssues
                                            Case WellKnownFolders.Tasks
                                            Case WellKnownFolders.Views
                                        End Select
                                    Next
                                End Using
                                If lstRen Is Nothing Then Return Nothing
                                Return lstRen.Elements.Item(0).EntryID
                            Else

                            End If
                        Case WellKnownFolders.DeferredAction
                            Return MAPI33.Helpers.EntryIds.Folders.DeferredAction(Me.thisStore)
                        Case WellKnownFolders.DeletedItems
                            Return MAPI33.Helpers.EntryIds.Folders.DeletedItems(Me.thisStore)
                        Case WellKnownFolders.Drafts
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_IPM_DRAFTS_ENTRYID)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.Favorites
                            Return MAPI33.Helpers.EntryIds.Folders.Favorites(Me.thisStore)
                        Case WellKnownFolders.Finder
                            Return MAPI33.Helpers.EntryIds.Folders.Finder(Me.thisStore)
                        Case WellKnownFolders.FreeBusyForLocalSite
                            Return MAPI33.Helpers.EntryIds.Folders.FreeBusyForLocalSite(Me.thisStore)
                        ' The Inbox is resolved as the receive folder for message class "IPM", not
                        ' read from a property. The call's result goes to ThrowErrorOnFail with
                        ' the session's tracker.
                        Case WellKnownFolders.Inbox
                            Dim strInbox As MAPI33.ENTRYID = Nothing
                            Dim Inbox As String = ""
                            ThrowErrorOnFail(DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).GetReceiveFolder("IPM", 0, strInbox, Inbox), Me.thatSession.CallResultsTracker)
                            Return strInbox
                        Case WellKnownFolders.IpmSubtree
                            Return Me.[Property](EntryIDTags.PR_IPM_SUBTREE_ENTRYID)
                        Case WellKnownFolders.Journal
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_IPM_JOURNAL_ENTRYID)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.JunkMail
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, 4)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.LocalFailures
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, 2)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.MtsIn
                            Return MAPI33.Helpers.EntryIds.Folders.MtsIn(Me.thisStore)
                        Case WellKnownFolders.MtsOut
                            Return MAPI33.Helpers.EntryIds.Folders.MtsOut(Me.thisStore)
                        Case WellKnownFolders.NewsGroup
                            Return MAPI33.Helpers.EntryIds.Folders.NewsGroup(Me.thisStore)
                        Case WellKnownFolders.NonIpmSubtree
                            Return MAPI33.Helpers.EntryIds.Folders.NonIpmSubtree(Me.thisStore)
                        Case WellKnownFolders.Notes
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_IPM_NOTE_ENTRYID)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.OfflineAddrBook
                            Return MAPI33.Helpers.EntryIds.Folders.OfflineAddrBook(Me.thisStore)
                        Case WellKnownFolders.Outbox
                            Return MAPI33.Helpers.EntryIds.Folders.Outbox(Me.thisStore)
                        ' PublicFolders always maps to the same fixed entry ID, whatever this
                        ' store is.
                        Case WellKnownFolders.PublicFolders
                            Return MAPI33.ENTRYID.Create("000000001A447390AA6611CD9BC800AA002FC45A0300C0B86B30DBD611CEB31700AA00574CC60000000000030000")
                        Case WellKnownFolders.ReminderOffline
                            Return MAPI33.Helpers.EntryIds.Folders.ReminderOffline(Me.thisStore)
                        Case WellKnownFolders.ReminderOnline
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_REM_ONLINE_ENTRYID)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.Schedule
                            Return MAPI33.Helpers.EntryIds.Folders.Schedule(Me.thisStore)
                        Case WellKnownFolders.SchedulePlusFreeBusy
                            Return MAPI33.Helpers.EntryIds.Folders.SchedulePlusFreeBusy(Me.thisStore)
                        Case WellKnownFolders.SentMail
                            Return MAPI33.Helpers.EntryIds.Folders.SentMail(Me.thisStore)
                        Case WellKnownFolders.ServerFailures
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, 3)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.SyncIssues
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_ADDITIONAL_REN_ENTRYIDS, 1)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.Tasks
                            Dim objInbox As FolderClass = WellKnownFolder(WellKnownFolders.Inbox, Nothing)
                            If objInbox IsNot Nothing Then
                                Using objInbox
                                    Return objInbox(EntryIDTags.PR_IPM_TASK_ENTRYID)
                                End Using
                            Else

                            End If
                        Case WellKnownFolders.Views
                            Return MAPI33.Helpers.EntryIds.Folders.Views(Me.thisStore)
                    End Select
                End Get
            End Property
            ''' <summary>
            ''' Row constructor used by StoresClass; it stores the table values only and does not
            ''' open the store. Enum.GetName yields Nothing for a value the enum does not define, so
            ''' Name can be Nothing while Value keeps the raw number.
            ''' </summary>
            Public Sub New(ByVal DisplayName As String, ByVal ProviderDisplayName As String, ByVal EntryID As MAPI33.ENTRYID, ByVal ObjectType As Integer, ByVal ResourceType As Integer, ByVal DefaultStore As Boolean)
                MyBase.New(False)
                Me._displayName = DisplayName
                Me._providerDisplayName = ProviderDisplayName
                Me._entryID = EntryID
                Me._type.Name = [Enum].GetName(GetType(MAPI33.WellKnownValues.PR_OBJECT_TYPE), ObjectType)
                Me._type.Value = ObjectType
                Me._resourceType.Name = [Enum].GetName(GetType(MAPI33.WellKnownValues.PR_RESOURCE_TYPE), ResourceType)
                Me._resourceType.Value = ResourceType
                Me._defaultStore = DefaultStore
            End Sub
            Public Sub New()
                MyBase.New(False)
            End Sub

            ''' <summary>
            ''' Logs off the native store with flags 2. _opened is cleared when there is no store or
            ''' the logoff succeeds; a failed logoff leaves it True.
            ''' </summary>
            Private Function Close() As Boolean
                Dim dwFlags As __MAPI33__INTERNALS__.MsgStore.FLAGS = CType(2, __MAPI33__INTERNALS__.MsgStore.FLAGS)
                If Me.thisStore Is Nothing OrElse Success(DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).StoreLogoff(dwFlags)) Then _opened = False
            End Function
            ''' <summary>
            ''' Dispose(False) releases every handle but skips Close, so the store stays logged on.
            ''' The flag stays set on the object.
            ''' </summary>
            Public Sub Dispose(ByVal CloseStore As Boolean)
                Me.closeStore = CloseStore
                Me.Dispose()
            End Sub
            ''' <summary>
            ''' Teardown runs in this order: remove this store from the session's connected list
            ''' under that list's lock, drop the notification sink and registration, release the
            ''' base object, release the cached folders, and finally log off and release the store,
            ''' so the folders go before their store. Each step sits in its own Try, so one failure
            ''' cannot skip the rest. Me.Session must be set, since the first statement uses it
            ''' outside any Try.
            ''' </summary>
            Public Sub Dispose() Implements System.IDisposable.Dispose
                SyncLock Me.Session._connectedStoresLocker
                    Me.Session._connectedStores.Remove(Me)
                End SyncLock
                If _sink IsNot Nothing Then
                    Try
                        _sink.Dispose()
                    Catch x As Exception

                    End Try
                End If
                ' A UInt32 used as a condition is True for any nonzero value, so Unadvise runs
                ' only when a registration is recorded.
                If _adviseConnectionHandle Then
                    Try
                        DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).Unadvise(_adviseConnectionHandle)
                    Catch x As Exception

                    End Try
                End If
                Try
                    DisposeObject()
                Catch x As Exception
                End Try
                Try
                    ' Root, IPM and non-IPM folders are released in two steps: the native
                    ' interface first, then the wrapper's DisposeObject, after which the field is
                    ' cleared.
                    If _rootFolder IsNot Nothing Then DirectCast(_rootFolder.IUknown, __MAPI33__INTERNALS__.Unknown).Dispose()
                Catch x As Exception
                End Try
                Try
                    ' CurrentTime can make _currentTimeFolder the same object as _rootFolder. The
                    ' reference check stops that shared folder from being disposed twice.
                    If _currentTimeFolder IsNot Nothing AndAlso _currentTimeFolder IsNot _rootFolder Then
                        _currentTimeFolder.Dispose()
                        _currentTimeFolder = Nothing
                    End If
                Catch x As Exception
                End Try
                Try
                    If _rootFolder IsNot Nothing Then
                        _rootFolder.DisposeObject()
                        _rootFolder = Nothing
                    End If
                Catch x As Exception
                End Try
                Try
                    If _allPublicFolders IsNot Nothing Then _allPublicFolders.Dispose()
                Catch x As Exception
                End Try
                Try
                    If _iPMSubtree IsNot Nothing Then DirectCast(_iPMSubtree.IUknown, __MAPI33__INTERNALS__.Unknown).Dispose()
                Catch x As Exception
                End Try
                Try
                    If _iPMSubtree IsNot Nothing Then
                        _iPMSubtree.DisposeObject()
                        _iPMSubtree = Nothing
                    End If
                Catch x As Exception
                End Try
                Try
                    If _nON_IPMSubtree IsNot Nothing Then DirectCast(_nON_IPMSubtree.IUknown, __MAPI33__INTERNALS__.Unknown).Dispose()
                Catch x As Exception
                End Try
                Try
                    If _nON_IPMSubtree IsNot Nothing Then
                        _nON_IPMSubtree.DisposeObject()
                        _nON_IPMSubtree = Nothing
                    End If
                Catch x As Exception
                End Try
                Try
                    ' Logoff comes before the native store is released, because Close calls
                    ' StoreLogoff through thisStore.
                    If Me.closeStore Then Me.Close()
                    If Me.thisStore IsNot Nothing Then DirectCast(Me.thisStore, __MAPI33__INTERNALS__.Unknown).Dispose()
                Catch x As Exception
                End Try
                ' Called last, so finalization is skipped only after every release step above has
                ' run.
                GC.SuppressFinalize(Me)
            End Sub
            ''' <summary>
            ''' Opens the store by its entry ID through the session with best access, then binds the
            ''' handle to the inherited property layer so Me(...) reads work. Me.Unicode is
            ''' evaluated as an argument before that binding, and its getter has a fallback for a
            ''' NullReferenceException that binds with Unicode on and retries. The entry ID and
            ''' session are checked first, so those gaps show up as InvalidOperationException rather
            ''' than MAPI errors.
            ''' </summary>
            Public Sub Open()
                If Me.EntryID Is Nothing OrElse Me.EntryID.Length = 0 Then Throw New InvalidOperationException("A valid entryid is required to open a connection to the store")
                If Me.thatSession Is Nothing Then Throw New InvalidOperationException("A valid session is required to open a store")
                ThrowErrorOnFail(DirectCast(thatSession.thisSession, __MAPI33__INTERNALS__.MAPISession).OpenMsgStore(thatSession.WindowHandle, Me.EntryID, Nothing, MAPI33.MAPI_OPEN_HELPER.MAPI_BEST_ACCESS, Me.thisStore), thatSession.CallResultsTracker)
                ObjectWithProperties(Me.thisStore, Me.Session, Me.Unicode)
                _opened = True
            End Sub
            ''' <summary>
            ''' Same as Open(), but it first replaces the bound session with theSession, so the
            ''' store is opened under that session. It does not check theSession for Nothing.
            ''' </summary>
            Public Sub Open(ByVal theSession As Session)
                If Me.EntryID Is Nothing OrElse Me.EntryID.Length = 0 Then Throw New InvalidOperationException("A valid entryid is required to open a connection to the store")
                thatSession = theSession
                ThrowErrorOnFail(DirectCast(thatSession.thisSession, __MAPI33__INTERNALS__.MAPISession).OpenMsgStore(thatSession.WindowHandle, Me.EntryID, Nothing, MAPI33.MAPI_OPEN_HELPER.MAPI_BEST_ACCESS, Me.thisStore), theSession.CallResultsTracker)

                ObjectWithProperties(Me.thisStore, theSession, Me.Unicode)
                _opened = True
            End Sub
            Public ReadOnly Property IsPublicFolderStore As Boolean
                Get
                    Return _isPublicFolderStore
                End Get
            End Property
            ''' <summary>
            ''' Parses this store's entry ID bytes as a mailbox entry ID and returns the server
            ''' short name it holds. CurrentTime uses this name as a registry subkey.
            ''' </summary>
            Public ReadOnly Property StoreServerName As String
                Get
                    Dim objEntryID As New MailboxEntryID(EntryIDToBytes(Me.EntryID))
                    Return objEntryID.ServerShortName
                End Get
            End Property
            Public ReadOnly Property IsPrimaryMailboxStore As Boolean
                Get
                    Return _isMailboxStore
                End Get
            End Property

            ''' <summary>
            ''' Appends one line per call to "&lt;owner&gt; - Folder Detail.log" under the user's
            ''' Personal folder. The "DRYRUNUSER_" prefix is removed from the owner name, so
            ''' "DRYRUNUSER_Sales" writes to "Sales - Folder Detail.log". Each line holds a sortable
            ''' local timestamp, the process name and msg.
            ''' </summary>
            Friend Sub WriteFolderDetailLog(ByVal msg As String)
                'REQ 100439 - Folder Detail logging
                'We need to check whether the folder detail log directory is existing or not. Once it is not,
                'We shall create one.
                If Not IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Folder Detail Logs") Then _
                    IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Folder Detail Logs")
                IO.File.AppendAllText(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Folder Detail Logs\" & Me(StringTags.PR_MAILBOX_OWNER_NAME, "|").Replace("DRYRUNUSER_", "") & " - Folder Detail.log", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & msg & vbNewLine)
            End Sub
            ''' <summary>
            ''' Copies the IPM subtree's entry ID and replaces the 6 bytes at offset 38 with the
            ''' counter. BitConverter gives little-endian bytes; after the reverse they are
            ''' big-endian, and bytes 2-7 hold the low 48 bits. Example: 0x1234 gives 00 00 00 00 12
            ''' 34. Bits above the 48th are dropped.
            ''' </summary>
            Public Function GetFolderEntryIDFromGlobalCounter(ByVal GlobalCounter As Int64) As MAPI33.ENTRYID
                ' The IPM subtree's entry ID is the template. Every byte outside offsets 38 to 43
                ' is kept from it, so the template must be at least 44 bytes long or BlockCopy
                ' throws ArgumentException.
                Dim Test As String = Me.IPMSubtree.EntryID.ToString ' This is actually OK because all folder EIDs contain the same ProviderUID values.
                Dim FolderEID As MAPI33.ENTRYID = MAPI33.ENTRYID.Create(Test)
                Dim binCounter() As Byte = BitConverter.GetBytes(GlobalCounter)
                System.Array.Reverse(binCounter)

                Buffer.BlockCopy(binCounter, 2, FolderEID.ab, 38, 6)
                Return FolderEID
            End Function
            ''' <summary>
            ''' Builds the short form of a folder entry ID from a counter, using the entry ID of the
            ''' root's first subfolder as the template and overwriting its last six bytes. Example:
            ''' counter 0x1234 on a 46-byte template sets bytes 40 to 45 to 00 00 00 00 12 34.
            ''' Counters below 10 return the long form from GetFolderEntryIDFromGlobalCounter
            ''' instead, though the template is still fetched first.
            ''' </summary>
            Public Function GetShortTermFolderEntryIDFromGlobalCounter(ByVal GlobalCounter As Int64) As MAPI33.ENTRYID
                Dim Test As String = Me.RootFolderShortTermEID.ToString ' This is actually OK because all folder EIDs contain the same ProviderUID values.
                Dim FolderEID As MAPI33.ENTRYID = MAPI33.ENTRYID.Create(Test)
                If GlobalCounter < 10 Then
                    Dim fOneOff As Boolean = False
                    Return Me.GetFolderEntryIDFromGlobalCounter(GlobalCounter)
                End If
                Dim binCounter() As Byte = BitConverter.GetBytes(GlobalCounter)

                System.Array.Reverse(binCounter)

                Buffer.BlockCopy(binCounter, 2, FolderEID.ab, FolderEID.ab.Length - 6, 6)
                Return FolderEID
            End Function
            ''' <summary>
            ''' Resolves the receive folder for message class "IPM". A failure does not throw: the
            ''' error code is recorded with SetLastException in decimal and hex, and Nothing is
            ''' returned. The caller owns the returned FolderClass and must dispose it.
            ''' </summary>
            Public Function GetReceiveFolder() As FolderClass
                Dim ReceiveFolderID As MAPI33.ENTRYID = Nothing
                Dim MessageClass As String = Nothing
                Dim ret As MAPI33.Error = DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).GetReceiveFolder("IPM", 0, ReceiveFolderID, MessageClass)
                If ret = 0 Then
                    Return New FolderClass(Me, ReceiveFolderID, False)
                Else
                    SetLastException(New MapiException("Unable to get the receive folder from the store.  ERROR: " & ret.ToString & " [0x" & ret.ToString("X") & "]", CUInt(ret)))
                End If
                Return Nothing
            End Function
            ''' <summary>
            ''' Returns the receive-folder table as a DataTable with two fixed columns. A nonzero
            ''' result and an exception are both recorded through SetLastException and yield
            ''' Nothing, so callers check LastException.
            ''' </summary>
            Public Function GetReceiveFolderTable() As DataTable
                Try
                    Dim objTable As MAPI33.IMAPITable = Nothing
                    Dim ret As MAPI33.Error = DirectCast(Me.thisStore, __MAPI33__INTERNALS__.MsgStore).GetReceiveFolderTable(0, objTable)
                    If ret = 0 Then
                        Using objTable
                            Return GetTableAsDataTable(objTable, New MAPI33.Tags() {CType(&H1A001E, MAPI33.Tags), CType(&HFFF0102, MAPI33.Tags)})
                        End Using
                    End If
                    SetLastException(New MapiException("Unable to get the receive folder table from the store. ERROR: " & ret.ToString & " [0x" & ret.ToString("X") & "]", CUInt(ret)))
                    Return Nothing
                Catch ex As Exception
                    SetLastException(New MapiException("Unable to get the receive folder table from the store. Exception occurred: " & ex.Message, ex))
                End Try
                Return Nothing
            End Function
            ''' <summary>
            ''' Lists the server's mailbox table, or its public-folder table for a public store, as
            ''' a DataTable. An empty ServerDN defaults to the session's mailbox-server or
            ''' public-folder DN. The first request starts at offset 0. On success the whole table
            ''' is returned; on error &amp;H80040403 the partial table becomes page one and further
            ''' pages are requested. The manage-store interface is released in Finally on every
            ''' path.
            ''' </summary>
            Public Function GetStoreTable(Optional ByVal ServerDN As String = "", Optional ByVal Restriction As MAPI33.MapiRestrictions.Restriction = Nothing) As DataTable
                ' Opening on demand lets this run on a row object taken straight from the
                ' StoresClass table.
                If Not _opened Then Open()
                Dim dt As DataTable = Nothing
                Dim manageStore As MAPI33.IExchangeManageStore4 = MAPI33.IExchangeManageStore4.FromIMsgStore(Me.thisStore)
                Try
                    Dim objTable As MAPI33.IMAPITable = Nothing
                    If IsPublicFolderStore Then
                        If ServerDN = "" Then ServerDN = thatSession.PublicFolderDN
                        Dim result As New MapiResult(DirectCast(manageStore, __MAPI33__INTERNALS__.ExchangeManageStore4).GetPublicFolderTableOffset(ServerDN, objTable, 0, UInteger.Parse("0")))
                        If result.Success Then
                            Using objTable
                                dt = GetTableAsDataTable(objTable, False, Nothing, Nothing)
                            End Using
                        ElseIf result.ResultException.ErrorCode = &H80040403UI Then
                            ' The partial table from the first call fixes the DataTable's columns.
                            ' Each later page is copied into it by column position, so pages must
                            ' return their columns in the same order.
                            dt = GetTableAsDataTable(objTable, False, Nothing, Nothing)
                            DirectCast(objTable, __MAPI33__INTERNALS__.Unknown).Dispose()
                            Dim fMoreRows As Boolean = True
                            Dim rows As MAPI33.MapiTypes.Value(,)
                            Dim pageResult As MapiResult
                            Do While fMoreRows
                                ' Each request starts at the number of rows already collected.
                                ' Example: a first page of 500 rows makes the next call start at
                                ' offset 500, then 1000, and so on.
                                pageResult = New MapiResult(DirectCast(manageStore, __MAPI33__INTERNALS__.ExchangeManageStore4).GetPublicFolderTableOffset(ServerDN, objTable, 0, CUInt(dt.Rows.Count)))
                                If pageResult.Success OrElse pageResult.ResultException.ErrorCode = &H80040403UI Then
                                    rows = GetTableRows(objTable, Me.Session, False, Nothing)
                                    DirectCast(objTable, __MAPI33__INTERNALS__.Unknown).Dispose()
                                    For r As Integer = 0 To rows.GetUpperBound(0)
                                        Dim newRow As DataRow = dt.NewRow
                                        For col As Integer = 0 To dt.Columns.Count - 1
                                            newRow(col) = rows(r, col)
                                        Next
                                        dt.Rows.Add(newRow)
                                    Next
                                    rows = Nothing
                                    rows = New MAPI33.MapiTypes.Value(-1, -1) {}
                                    ' &H80040403 means another page follows in this loop. A plain
                                    ' success ends the loop after appending the last page, and any
                                    ' other error ends it without appending.
                                    If pageResult.ResultException.ErrorCode = &H80040403UI Then
                                        fMoreRows = True
                                    Else
                                        fMoreRows = False
                                    End If
                                Else
                                    fMoreRows = False
                                End If
                                pageResult = Nothing
                            Loop
                        End If
                        result = Nothing
                    Else
                        If ServerDN = "" Then ServerDN = thatSession.MailboxServerDN
                        Dim result As New MapiResult(DirectCast(manageStore, __MAPI33__INTERNALS__.ExchangeManageStore3).GetMailboxTableOffset(ServerDN, objTable, 0, 0UI))
                        If result.Success Then
                            ' Only this first-call success path applies the Restriction and the
                            ' three listed columns. The paged path below takes every column and no
                            ' restriction.
                            dt = GetTableAsDataTable(objTable, False, Restriction, New MAPI33.Tags() {CType(&H3003001E, MAPI33.Tags), CType(&HE080003, MAPI33.Tags), CType(&HE080014, MAPI33.Tags)})
                            DirectCast(objTable, __MAPI33__INTERNALS__.Unknown).Dispose()
                        ElseIf result.ResultException.ErrorCode = &H80040403UI Then
                            ' Same paging as the public-folder branch above, using the mailbox
                            ' table call.
                            dt = GetTableAsDataTable(objTable, False, Nothing, Nothing)
                            DirectCast(objTable, __MAPI33__INTERNALS__.Unknown).Dispose()
                            Dim fMoreRows As Boolean = True
                            Dim rows As MAPI33.MapiTypes.Value(,)
                            Dim pageResult As MapiResult
                            Do While fMoreRows
                                pageResult = New MapiResult(DirectCast(manageStore, __MAPI33__INTERNALS__.ExchangeManageStore3).GetMailboxTableOffset(ServerDN, objTable, 0, CUInt(dt.Rows.Count)))
                                If pageResult.Success OrElse pageResult.ResultException.ErrorCode = &H80040403UI Then
                                    rows = GetTableRows(objTable, Me.Session, False, Nothing)
                                    DirectCast(objTable, __MAPI33__INTERNALS__.Unknown).Dispose()
                                    For r As Integer = 0 To rows.GetUpperBound(0)
                                        Dim newRow As DataRow = dt.NewRow
                                        For col As Integer = 0 To dt.Columns.Count - 1
                                            newRow(col) = rows(r, col)
                                        Next
                                        dt.Rows.Add(newRow)
                                    Next
                                    rows = Nothing
                                    rows = New MAPI33.MapiTypes.Value(-1, -1) {}
                                    If pageResult.ResultException.ErrorCode = &H80040403UI Then
                                        fMoreRows = True
                                    Else
                                        fMoreRows = False
                                    End If
                                Else
                                    fMoreRows = False
                                End If
                                pageResult = Nothing
                            Loop
                        End If
                        result = Nothing
                    End If
                Finally
                    DirectCast(manageStore, __MAPI33__INTERNALS__.Unknown).Dispose()
                End Try
                Return dt
            End Function
            ''' <summary>
            ''' Shared by all StoreClass instances: the two-byte value at entry-ID offset 22 that
            ''' was last tried, or 0 when none is known. It is written before each attempt, not
            ''' after a success, and reset to 0 when all 255 values fail.
            ''' </summary>
            Private Shared _lastShortTermDBCounterThatWorked As UInt16
            ''' <summary>
            ''' Opens a folder from a numeric counter through its short-term entry ID, varying bytes
            ''' 22 and 23 between attempts. The remembered value is tried first. On NotFound a fresh
            ''' ID is built and the values 1 to 255 are tried in turn, written little-endian, so i =
            ''' 3 writes 03 00. Other errors from the first attempt reach the general Catch below.
            ''' </summary>
            Public Function FolderFromID(ByVal FolderID As Int64) As FolderClass
                Try
                    Dim fldrEID As MAPI33.ENTRYID = GetShortTermFolderEntryIDFromGlobalCounter(FolderID)
                    If _lastShortTermDBCounterThatWorked > 0 Then Buffer.BlockCopy(BitConverter.GetBytes(_lastShortTermDBCounterThatWorked), 0, fldrEID.ab, 22, 2)
                    Return New FolderClass(Me, fldrEID, False)
                Catch ex As MapiException When ex.ErrorCode = MAPI33.Error.NotFound
                    Dim fldrEID As MAPI33.ENTRYID = GetShortTermFolderEntryIDFromGlobalCounter(FolderID)
                    For i As UInt16 = 1 To 255
                        Try
                            Buffer.BlockCopy(BitConverter.GetBytes(i), 0, fldrEID.ab, 22, 2)
                            _lastShortTermDBCounterThatWorked = i
                            Return New FolderClass(Me, fldrEID, False)
                        Catch x As MapiException When x.ErrorCode = MAPI33.Error.NotFound
                            ' After the 255th miss the cache is cleared and the NotFound is
                            ' rethrown. Exceptions raised inside this retry handler leave the
                            ' outer Try directly, so the general Catch below never wraps them.
                            If i = Byte.MaxValue Then
                                _lastShortTermDBCounterThatWorked = Nothing : Throw
                            End If
                        Catch x As Exception
                            Throw
                        End Try
                    Next
                Catch ex As Exception
                    ' Reached only when the first attempt fails with something other than
                    ' NotFound. A recorded MapiException is rethrown as a new MapiException that
                    ' keeps its message and code; otherwise the original exception is rethrown
                    ' unchanged.
                    If LastException IsNot Nothing Then
                        If TypeOf (LastException) Is MapiException Then Throw New MapiException(LastException.Message, LastException, DirectCast(LastException, MapiException).ErrorCode)
                        Throw
                    Else
                        Throw
                    End If
                End Try
                Return Nothing
            End Function
            ''' <summary>
            ''' The string is parsed as an entry ID, not as a counter, and the call goes to the
            ''' ENTRYID overload.
            ''' </summary>
            Public Function FolderFromID(ByVal FolderID As String) As FolderClass
                Return Me.FolderFromID(MAPI33.ENTRYID.Create(FolderID))
            End Function
            ''' <summary>
            ''' Each overload constructs a new MessageClass for the ID; the caller owns it and must
            ''' dispose it.
            ''' </summary>
            Public Function MessageFromID(ByVal MessageID As MAPI33.ENTRYID) As MessagesClass.MessageClass
                Return New MessagesClass.MessageClass(Me, MessageID)
            End Function
            Public Function MessageFromID(ByVal MessageID As String) As MessagesClass.MessageClass
                Return Me.MessageFromID(MAPI33.ENTRYID.Create(MessageID))
            End Function
            Public Function MessageFromID(ByVal MessageID() As Byte) As MessagesClass.MessageClass
                Return Me.MessageFromID(MAPI33.ENTRYID.Create(MessageID))
            End Function
            ''' <summary>
            ''' Reads a time from the server by modifying a marker message and returning its
            ''' last-modification time. The first call picks a folder, finds or creates the marker
            ''' by its message class, and caches its entry ID. Later calls reopen the marker by that
            ''' ID and change its subject so the save updates the time. If the reopen fails, they
            ''' jump back to find or recreate it.
            ''' </summary>
            Public ReadOnly Property CurrentTime As Date
                Get
                    If _currentTimeMsgID Is Nothing Then
createNewMessage:
                        ' A public store takes the folder from the TimeFolder registry value under
                        ' the server's subkey in HKCU. The default "StoreRoot" means the root
                        ' folder; anything else is a backslash-separated path under PublicFolders.
                        ' A bad path, or any registry failure, falls back to the root folder.
                        If Me.IsPublicFolderStore Then
                            Try
                                Dim serverName As String = StoreServerName
                                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\MAPI\PublicFolderStores\" & serverName)
                                    Dim ft As String = CStr(key.GetValue("TimeFolder", "StoreRoot"))
                                    If ft = "StoreRoot" Then
                                        _currentTimeFolder = Me.RootFolder
                                    Else
                                        Try
                                            _currentTimeFolder = Me.FolderFromPath(WellKnownFolders.PublicFolders, ft, "\")
                                        Catch x As Exception
                                            _currentTimeFolder = Me.RootFolder
                                        End Try
                                    End If
                                    ' Writing the value back creates it on first use, so the
                                    ' folder can be changed later by editing the registry.
                                    key.SetValue("TimeFolder", ft, Microsoft.Win32.RegistryValueKind.String)
                                End Using
                            Catch ex As Exception
                                ' Registry or lookup failures are appended to
                                ' UnhandledExceptions.txt in the application directory before
                                ' falling back to the root folder.
                                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: StoreClass" & vbNewLine & Chr(9) & ex.Message & vbNewLine & vbNewLine & vbNewLine)
                                _currentTimeFolder = Me.RootFolder
                            End Try
                        Else
                            _currentTimeFolder = Me.RootFolder
                        End If
                        Dim objMsg As MessagesClass.MessageClass = _currentTimeFolder.FindMessage(StringTags.PR_MESSAGE_CLASS, "Ellerix.CurrentTime.Message", True)
                        Try
                            If objMsg Is Nothing Then
                                ' A new marker needs only its message class, and saving it sets
                                ' the modification time. An existing marker gets a random GUID
                                ' subject, so the save is a real change and the time moves
                                ' forward.
                                objMsg = _currentTimeFolder.NewMessage(True, CType(1, MAPI33.WellKnownValues.PR_MESSAGE_FLAGS))
                                objMsg(StringTags.PR_MESSAGE_CLASS, "|") = "Ellerix.CurrentTime.Message"
                                objMsg.SaveChanges()
                            Else
                                objMsg(StringTags.PR_SUBJECT, "|") = Guid.NewGuid.ToString
                                objMsg.SaveChanges()
                            End If
                            ' Caching the entry ID is what sends later calls to the reopen branch.
                            ' The message object itself is disposed in Finally.
                            _currentTimeMsgID = objMsg.EntryID(True)
                            Return objMsg(DateTags.PR_LAST_MODIFICATION_TIME)
                        Finally
                            If objMsg IsNot Nothing Then objMsg.Dispose()
                        End Try
                    Else
                        Try
                            Using objMsg As MessagesClass.MessageClass = Me.MessageFromID(_currentTimeMsgID)
                                objMsg(StringTags.PR_SUBJECT, "|") = Guid.NewGuid.ToString
                                objMsg.SaveChanges()
                                Return objMsg(DateTags.PR_LAST_MODIFICATION_TIME)
                            End Using
                        Catch ex As Exception
                            ' Any failure reopening the cached marker, such as a deleted message,
                            ' restarts the whole discovery at createNewMessage.
                            GoTo createNewMessage
                        End Try
                    End If
                End Get
            End Property
            ''' <summary>
            ''' True when bit 18 (262144, 0x40000) of the store support mask is set. If the read
            ''' throws NullReferenceException, the property layer is bound with Unicode on and the
            ''' read is retried. If that fails too, True is returned.
            ''' </summary>
            Public ReadOnly Property Unicode As Boolean
                Get
                    Try
                        Return (Me(Int32Tags.PR_STORE_SUPPORT_MASK) And 262144) = 262144
                    Catch x As NullReferenceException
                        Try
                            ObjectWithProperties(Me.thisStore, Me.Session, True)
                            Return (Me(Int32Tags.PR_STORE_SUPPORT_MASK) And 262144) = 262144
                        Catch
                            Return True
                        End Try
                    End Try
                End Get
            End Property
            ''' <summary>
            ''' Both subtrees count as existing without a lookup. Any other folder counts as
            ''' existing when its pointer property yields an ID, even if the folder itself no longer
            ''' opens. Lookup exceptions give False.
            ''' </summary>
            Public ReadOnly Property WellKnownFolderExists(ByVal Folder As WellKnownFolders) As Boolean
                Get
                    Try
                        Select Case Folder
                            Case WellKnownFolders.NonIpmSubtree
                                Return True
                            Case WellKnownFolders.IpmSubtree
                                Return True
                            Case Else
                                Return Me.WellKnownFolderEntryID(Folder) IsNot Nothing
                        End Select
                    Catch x As Exception
                        Return False
                    End Try
                End Get
            End Property
            Public ReadOnly Property DefaultStore As Boolean
                Get
                    Return _defaultStore
                End Get
            End Property
            Public ReadOnly Property DisplayName As String
                Get
                    Return _displayName
                End Get
            End Property
            ''' <summary>
            ''' Reads the record-key property on every call. New Guid needs exactly 16 bytes and
            ''' throws ArgumentException for any other length.
            ''' </summary>
            Public ReadOnly Property StoreRecordKey As System.Guid
                Get
                    Dim _recKey As New Guid(Me(BinaryTags.PR_STORE_RECORD_KEY))
                    Return _recKey
                End Get
            End Property
            ''' <summary>
            ''' Cached size in bytes. 0 means not yet known, so a store that really reports 0 is
            ''' looked up again on every read.
            ''' </summary>
            Private _storeSize As ULong
            Public ReadOnly Property StoreSize As ULong
                Get
                    If _storeSize > 0 Then Return _storeSize
                    ' The 32-bit value's bytes are reinterpreted as unsigned, so a raw -1 becomes
                    ' 4294967295. The next test treats that value as the signal to use the 64-bit
                    ' property.
                    If _storeSize = Nothing Then _storeSize = BitConverter.ToUInt32(BitConverter.GetBytes(Me(Int32Tags.PR_MESSAGE_SIZE)), 0)
                    If _storeSize = 4294967295L Then
                        _storeSize = BitConverter.ToUInt64(BitConverter.GetBytes(Me(Int64Tags.PR_MESSAGE_SIZE_EXTENDED)), 0)
                        ' If the 64-bit property also gives 0 and a mailbox DN is known, the size
                        ' comes from the server's mailbox table. MailboxStoreDN with its last
                        ' element removed names the server, a content restriction picks the row
                        ' for MailboxDN, and the third listed column of the first row is taken.
                        If _storeSize = Nothing AndAlso Not String.IsNullOrEmpty(MailboxDN) Then
                            Dim dt As DataTable = GetStoreTable(StripLastDNElement(MailboxStoreDN), New MAPI33.MapiRestrictions.Content(CType(65536, MAPI33.MapiRestrictions.Content.TYPES), CType(&H3003001E, MAPI33.Tags), MAPI33.MapiTypes.Value.Create(CType(&H3003001E, MAPI33.Tags), MailboxDN)))
                            If dt IsNot Nothing AndAlso dt.Rows.Count <> 0 Then
                                Try
                                    ' Conversion failures are ignored, leaving the size at 0.
                                    _storeSize = BitConverter.ToUInt64(BitConverter.GetBytes(dt.Rows(0)(2).value), 0)
                                Catch x As Exception
                                End Try
                            End If
                        End If
                    End If
                    Return _storeSize
                End Get
            End Property
            ''' <summary>
            ''' Drops the last /-separated element: "/o=Org/cn=Servers/cn=SRV1/cn=DB1" gives
            ''' "/o=Org/cn=Servers/cn=SRV1". Empty parts are discarded, so a trailing slash does not
            ''' count as an element, and a one-element DN yields "".
            ''' </summary>
            Private Function StripLastDNElement(ByVal DN As String) As String
                Dim dnParts() As String = DN.Split("/".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                Dim strDN As New Text.StringBuilder
                For i As Integer = 0 To dnParts.Length - 2
                    strDN.Append("/").Append(dnParts(i))
                Next
                Return strDN.ToString
            End Function
            Public ReadOnly Property EntryID As MAPI33.ENTRYID
                Get
                    Return _entryID
                End Get
            End Property
            Public ReadOnly Property ObjectType As FlagItem
                Get
                    Return _type
                End Get
            End Property
            Public ReadOnly Property Opened As Boolean
                Get
                    Return _opened
                End Get
            End Property
            ''' <summary>
            ''' Parses the entry ID's string form as a mailbox entry ID and reports whether the low
            ''' bit of its WrappedType is set.
            ''' </summary>
            Public ReadOnly Property OpenedWithAdminPrivilege As Boolean
                Get
                    Dim openedWith As MailboxEntryID = CType(Me.EntryID.ToString, MailboxEntryID)
                    Return (openedWith.WrappedType And 1) = 1
                End Get
            End Property
            Public ReadOnly Property ProviderDisplayName As String
                Get
                    Return _providerDisplayName
                End Get
            End Property
            Public ReadOnly Property ResourceType As FlagItem
                Get
                    Return _resourceType
                End Get
            End Property
            ''' <summary>
            ''' Opened on first use and cached for this store. Dispose releases it, so callers must
            ''' not dispose the returned folder themselves.
            ''' </summary>
            Public ReadOnly Property IPMSubtree As FolderClass
                Get
                    If _iPMSubtree Is Nothing Then _iPMSubtree = New FolderClass(Me, Me.WellKnownFolderEntryID(WellKnownFolders.IpmSubtree), True)
                    Return _iPMSubtree
                End Get
            End Property
            ''' <summary>
            ''' Nothing for any store the table did not flag as public-folder; otherwise the folder
            ''' is opened once and cached.
            ''' </summary>
            Public ReadOnly Property AllPublicFolders As FolderClass
                Get
                    If Not Me.IsPublicFolderStore Then Return Nothing
                    If _allPublicFolders Is Nothing Then _allPublicFolders = WellKnownFolder(WellKnownFolders.PublicFolders, Nothing)
                    Return _allPublicFolders
                End Get
            End Property
            Public ReadOnly Property NON_IPMSubtree As FolderClass
                Get
                    ' Cached like IPMSubtree and released by Dispose.
                    If _nON_IPMSubtree Is Nothing Then _nON_IPMSubtree = WellKnownFolder(WellKnownFolders.NonIpmSubtree, Nothing)
                    Return _nON_IPMSubtree
                End Get
            End Property
            Private _rootFolderShortTermEID As MAPI33.ENTRYID
            ''' <summary>
            ''' Template for GetShortTermFolderEntryIDFromGlobalCounter: the entry ID of the first
            ''' subfolder the root reports. The callback asks only for PR_ENTRYID and sets cancel
            ''' after the first row. Errors leave the cache Nothing, so the walk is retried on the
            ''' next read.
            ''' </summary>
            Public ReadOnly Property RootFolderShortTermEID As MAPI33.ENTRYID
                Get
                    If _rootFolderShortTermEID Is Nothing Then
                        Try
                            Dim objFID As MAPI33.ENTRYID = Nothing
                            RootFolder.ProcessSubFolders(Sub(e As MAPI33.ENTRYID, p As Generic.Dictionary(Of Tags, PropertiesClass.PropertyClass), n As Integer, c As Integer, l As Integer, ByRef cancel As Boolean)
                                                             objFID = p(Tags.PR_ENTRYID).ValueAsEntryID
                                                             cancel = True
                                                         End Sub, False, New Tags() {Tags.PR_ENTRYID})
                            _rootFolderShortTermEID = objFID
                        Catch x As Exception

                        End Try
                    End If
                    Return _rootFolderShortTermEID
                End Get
            End Property
            ''' <summary>
            ''' Created on first use and cached. CurrentTime may use this same object as its time
            ''' folder, which Dispose allows for.
            ''' </summary>
            Public ReadOnly Property RootFolder As FolderClass
                Get
                    If _rootFolder Is Nothing Then _rootFolder = New FolderClass(Me, True)
                    Return _rootFolder
                End Get
            End Property
            Public ReadOnly Property MapiSession As Session
                Get
                    Return Me.thatSession
                End Get
            End Property
            ''' <summary>
            ''' Splits a folder path into names, honouring two escapes that each stand for a literal
            ''' delimiter inside a name: a backtick before the delimiter, and a doubled delimiter.
            ''' With "\", the path "\Top\A`\B\C\\D" gives Top, A\B and C\D. Leading delimiters are
            ''' stripped, and an empty path gives an empty array.
            ''' </summary>
            Public Shared Function SplitFolderPath(ByVal Path As String, Optional ByVal Delimiter As String = "") As String()
                If String.IsNullOrEmpty(Path) Then Return New String() {}
                ' With no delimiter given, it is taken from the first character: '/', '\' or any
                ' control character below code 32. Any other first character raises
                ' ArgumentException.
                If String.IsNullOrEmpty(Delimiter) Then
                    If Path(0) = "/" Then
                        Delimiter = "/"
                    ElseIf Path(0) = "\" Then
                        Delimiter = "\"
                    ElseIf Asc(Path(0)) < 32 Then
                        Delimiter = Path(0)
                    End If
                End If
                If String.IsNullOrEmpty(Delimiter) Then Throw New ArgumentException("The Delimiter argument cannot be null or empty when the folder path does not start with a common path separator like '/', '\', 0x0, 0x0a, or 0x0d")
                While Path.StartsWith(Delimiter)
                    Path = Path.Substring(Delimiter.Length)
                End While
                If Not Path.Contains(Delimiter) Then Return New String() {Path}
                '- Split the path by the delimiter.
                Dim colPaths As New Generic.List(Of String)
                Dim FirstSplitValue As Integer
                Do
                    FirstSplitValue = Path.IndexOf(Delimiter)
                    Dim skipLength As Integer = Delimiter.Length
                    Do Until FirstSplitValue = -1
                        ' A backtick just before the found delimiter marks it as escaped, so the
                        ' search moves on to the next delimiter. Two adjacent delimiters are also
                        ' skipped together as one literal.
                        If Path(FirstSplitValue - 1) = "`" Then
                            FirstSplitValue = Path.IndexOf(Delimiter, FirstSplitValue + 1)
                            skipLength = 1
                        ElseIf FirstSplitValue + Delimiter.Length + Delimiter.Length <= Path.Length AndAlso Path.Substring(FirstSplitValue + Delimiter.Length, Delimiter.Length) = Delimiter Then
                            FirstSplitValue = Path.IndexOf(Delimiter, FirstSplitValue + Delimiter.Length + Delimiter.Length)
                        Else
                            Exit Do
                        End If
                    Loop
                    ' No unescaped delimiter remains, so the rest of Path is the final name, which
                    ' is added after the loop.
                    If FirstSplitValue = -1 Then Exit Do
                    'Take these values and trim the left side.
                    colPaths.Add(Path.Substring(0, FirstSplitValue).Replace("`" & Delimiter, Delimiter).Replace(Delimiter & Delimiter, Delimiter))
                    ' After an escaped delimiter skipLength is 1, so the cut skips one
                    ' character past the split point.
                    Path = Path.Substring(FirstSplitValue + skipLength)
                Loop
                If Not String.IsNullOrEmpty(Path) Then colPaths.Add(Path.Replace("`" & Delimiter, Delimiter).Replace(Delimiter & Delimiter, Delimiter))
                Return colPaths.ToArray
            End Function
            ''' <summary>
            ''' Walks from a well-known folder down the path, one name at a time. Each step disposes
            ''' the folder it leaves. A missing name disposes the current folder and throws
            ''' DirectoryNotFoundException. The caller owns the returned folder, and an empty path
            ''' returns the start folder itself.
            ''' </summary>
            Public Function FolderFromPath(ByVal PathRoot As WellKnownFolders, ByVal FolderPath As String, Optional ByVal Delimiter As String = "\") As FolderClass
                Dim currentFolder As FolderClass = WellKnownFolder(PathRoot, Nothing)
                If String.IsNullOrEmpty(FolderPath) Then Return currentFolder

                '- Take the folder path for this folder and convert it into an array split by the delimiter
                Dim searchElements() As String = SplitFolderPath(FolderPath, Delimiter)

                Dim intElements As Integer = searchElements.Length
                For Each s As String In searchElements
                    ' Subfolders are listed afresh at each level. The first case-insensitive
                    ' display-name match is followed, so duplicate names resolve to whichever one
                    ' the list gives first.
                    Dim folderItem As FolderListItem = currentFolder.SubFolderList(False, Nothing).FirstOrDefault(Function(listItem) listItem.DisplayName.Equals(s.Replace("`" & Delimiter, Delimiter), StringComparison.OrdinalIgnoreCase))
                    If folderItem IsNot Nothing Then
                        currentFolder.Dispose()
                        currentFolder = Me.FolderFromID(folderItem.EntryID)
                        If currentFolder Is Nothing Then
                            Throw New IO.DirectoryNotFoundException("The folder path '" & FolderPath & "' wasn't found. Tree walk stopped at '" & s & "'")
                        End If
                    Else
                        currentFolder.Dispose()
                        Throw New IO.DirectoryNotFoundException("The folder path '" & FolderPath & "' was not found. Tree walk stopped at '" & s & "'")
                    End If
                    intElements -= 1
                Next
                If intElements = 0 Then
                    Return currentFolder
                Else
                    currentFolder.Dispose()
                    Throw New IO.DirectoryNotFoundException("The folder path '" & FolderPath & "' was not found")
                End If
            End Function
            ''' <summary>
            ''' Wraps the entry ID in a new FolderClass on this store; the caller owns it and must
            ''' dispose it.
            ''' </summary>
            Public Function FolderFromID(ByVal FolderID As MAPI33.ENTRYID) As FolderClass
                Return New FolderClass(Me, FolderID, False)
            End Function

            ''' <summary>
            ''' Identifies folders for lookup and creation. Description supplies the default display
            ''' name when a folder is created, and HelpKeyword supplies the container class set by
            ''' CreateWellKnown_RootAndInbox. Members lacking these attributes get no default name
            ''' or class from them.
            ''' </summary>
            Enum WellKnownFolders As Integer
                AddrBook = 0
                AddrBookForLocalSite = 1
                <ComponentModel.Description("Calendar")> <ComponentModel.Design.HelpKeyword("IPF.Appointment")>
                Calendar = 2
                <ComponentModel.Description("Common Views")> CommonViews = 3
                <ComponentModel.Description("Conflicts")> Conflicts = 4
                <ComponentModel.Description("Contacts")> <ComponentModel.Design.HelpKeyword("IPF.Contact")>
                Contacts = 5
                <ComponentModel.Description("Conversation Action Settings")> ConversationActionSettings = 6
                <ComponentModel.Description("Deferred Action")> DeferredAction = 7
                <ComponentModel.Description("Deleted Items")> <ComponentModel.Design.HelpKeyword("IPF.Note")>
                DeletedItems = 8
                <ComponentModel.Description("Drafts")> <ComponentModel.Design.HelpKeyword("IPF.Note")>
                Drafts = 9
                ''' <summary>
                ''' Favorites is created with the display name "Shortcuts" when no name is given.
                ''' </summary>
                <ComponentModel.Description("Shortcuts")> Favorites = 10
                <ComponentModel.Description("Finder")> Finder = 11
                FreeBusyForLocalSite = 12
                <ComponentModel.Description("Inbox")> <ComponentModel.Design.HelpKeyword("IPF.Note")>
                Inbox = 13
                IpmSubtree = 14
                <ComponentModel.Description("Journal")> <ComponentModel.Design.HelpKeyword("IPF.Journal")>
                Journal = 15
                <ComponentModel.Description("Junk E-Mail")> JunkMail = 16
                <ComponentModel.Description("Local Failures")> LocalFailures = 17
                MtsIn = 18
                MtsOut = 19
                NewsGroup = 20
                NonIpmSubtree = 21
                <ComponentModel.Description("Notes")> <ComponentModel.Design.HelpKeyword("IPF.StickyNote")>
                Notes = 22
                OfflineAddrBook = 23
                <ComponentModel.Description("Outbox")> <ComponentModel.Design.HelpKeyword("IPF.Note")>
                Outbox = 24
                PublicFolders = 25
                <ComponentModel.Description("Quick Step Settings")> QuickStepSettings = 26
                ReminderOffline = 27
                ReminderOnline = 28
                <ComponentModel.Description("Schedule")> Schedule = 29
                SchedulePlusFreeBusy = 30
                <ComponentModel.Description("Sent Items")> <ComponentModel.Design.HelpKeyword("IPF.Note")>
                SentMail = 31
                <ComponentModel.Description("Server Failures")> ServerFailures = 32
                <ComponentModel.Description("Suggested Contacts")> SuggestedContacts = 33
                <ComponentModel.Description("Sync Issues")> SyncIssues = 34
                <ComponentModel.Description("Tasks")> <ComponentModel.Design.HelpKeyword("IPF.Task")>
                Tasks = 35
                <ComponentModel.Description("Views")> Views = 36
                <ComponentModel.Description("RSS Feeds")> RSSFeeds = 37
                <ComponentModel.Description("To-Do Search")> ToDoSearch = 38
                <ComponentModel.Description("Tracked Mail Processing")> TrackedMailProcessing = 39
                ''' <summary>
                ''' No lookup or creation case handles -1, so WellKnownFolderEntryID and
                ''' CreateWellKnownFolder return Nothing for it.
                ''' </summary>
                OtherStandardFolder = -1
            End Enum
        End Class
    End Class
End Namespace
