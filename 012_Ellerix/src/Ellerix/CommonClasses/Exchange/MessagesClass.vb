' Presents a MAPI folder's messages as a collection that loads entry IDs on demand, and wraps each
' message as an object that can be opened, saved, exported to MSG files or structured storage,
' submitted and copied between folders. MessagesClass reads entry IDs from the folder's contents
' table, filtered either by a restriction or by a message-class match done row by row, and
' MessageEnumerator opens a MessageClass for an ID each time Current is read. MessageClass holds
' the MAPI message together with the store and folder it came from, and disposes any store or
' folder it opened itself. The copy methods exclude computed properties from a bulk CopyTo and
' then write some properties one at a time. When the store uses item-level sync tracking, they
' stamp both messages with matching named properties. Option Compare Text makes every = and <>
' string comparison in this file case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Text

Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>
    ''' Reaches messages by entry ID, not by position: the index-based IList members throw
    ''' NotSupportedException. Entry IDs are cached in MessageIDs, which is refilled on every
    ''' enumeration and on Clear and ContentsTable.
    ''' </summary>
    Public Class MessagesClass
        Implements IEnumerable, IList

#Region " Friends "
        Private _tag As Object
        ''' <summary>
        ''' Filled only by the column-loading path of LoadContentsTable and left unchanged by the
        ''' entry-ID-only path. That is why ContentsTable always reloads with explicit columns
        ''' before reading it.
        ''' </summary>
        Private _contentsTable As DataTable
        Private _getAssociatedMessages As Boolean
        ''' <summary>
        ''' Entry IDs from the last LoadContentsTable. It is Nothing until the first load and an
        ''' empty array when the folder's contents table could not be opened. The enumerator reads
        ''' this array directly.
        ''' </summary>
        Private MessageIDs() As MAPI33.ENTRYID
        ''' <summary>
        ''' Contents-table flags, written as a side effect of GetTableFlags, which both folder
        ''' constructors and the GetAssociatedMessages setter call. Zero selects normal messages and
        ''' Associated selects associated ones.
        ''' </summary>
        Private tableFlags As __MAPI33__INTERNALS__.MAPIContainer.FLAGS
        ''' <summary>
        ''' Folder whose contents table is read and whose messages are created, opened and deleted.
        ''' It stays Nothing after the parameterless constructor.
        ''' </summary>
        Private thatFolder As FolderClass
        ''' <summary>
        ''' When True, the enumerator skips entries that fail to open with NotFound or
        ''' ObjectDisposedException instead of rethrowing.
        ''' </summary>
        Private _suppressNotFoundErrors As Boolean = False

        Private _sortCriteria As SortCriteria
        Private _filterOnType As String ' - When filtering occurs based upon a MAPI Property, this is used.  When filtering on the message class, the Restriction object itself handles it
#End Region 'Friends

#Region " Private "
        ''' <summary>
        ''' Its Restriction is passed to every contents-table read in LoadContentsTable. The second
        ''' constructor adds a message-class equality test to it when UseRestriction is True.
        ''' </summary>
        Private _filter As CollectionFilter

        ''' <summary>
        ''' Layout that Marshal.PtrToStructure copies out of the NetRemoteTOD buffer. Fields are
        ''' read by position, so their order and Int32 width must match the native structure.
        ''' </summary>
        Private Structure TIME_OF_DAY_INFO
            Public tod_elapsedt As Int32
            Public tod_msecs As Int32
            Public tod_hours As Int32
            Public tod_mins As Int32
            Public tod_secs As Int32
            Public tod_hunds As Int32
            Public tod_timezone As Int32
            Public tod_tinterval As Int32
            Public tod_day As Int32
            Public tod_month As Int32
            Public tod_year As Int32
            Public tod_weekday As Int32
        End Structure

        ''' <summary>
        ''' On success this returns 0 and sets BufferPtr to a buffer allocated by the API, which
        ''' must be released with NetApiBufferFree.
        ''' </summary>
        <DllImport("netapi32", CharSet:=CharSet.Unicode, SetLastError:=True, ExactSpelling:=True)> _
        Private Shared Function NetRemoteTOD(<MarshalAs(UnmanagedType.LPWStr)> ByVal ServerName As String, ByRef BufferPtr As IntPtr) As Int32
        End Function

        <DllImport("netapi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
        Private Shared Function NetApiBufferFree(ByVal Buffer As IntPtr) As Int32
        End Function

        ''' <summary>
        ''' Builds a DateTime from the server's time-of-day fields, with Kind left unspecified. A
        ''' nonzero result code or any exception reaches the end without a Return, so the default
        ''' DateTime value comes back.
        ''' </summary>
        Private Shared Function GetNetRemoteTOD_UTC(ByVal strServerName As String) As DateTime
            Dim lpBuffer As IntPtr
            Try
                strServerName &= vbNullChar
                ' lpBuffer is written only when the call succeeds, so it is read and freed only
                ' inside the success branch.
                Dim RetInt32 As Int32 = NetRemoteTOD(strServerName, lpBuffer)
                If RetInt32 = 0 Then
                    Dim todi As TIME_OF_DAY_INFO = DirectCast(Marshal.PtrToStructure(lpBuffer, GetType(TIME_OF_DAY_INFO)), TIME_OF_DAY_INFO)
                    ' The native buffer is freed as soon as it has been copied into the managed
                    ' structure, before the DateTime is built, so a bad date in the fields cannot
                    ' leak it.
                    NetApiBufferFree(lpBuffer)
                    ' tod_hunds counts hundredths of a second, so it is multiplied by 10 to get
                    ' milliseconds. For example, 45 hundredths becomes 450 ms.
                    Dim dt As New DateTime(todi.tod_year, todi.tod_month, todi.tod_day, todi.tod_hours, _
                        todi.tod_mins, todi.tod_secs, todi.tod_hunds * 10)
                    Return dt
                End If
            Catch
            End Try
        End Function
#End Region 'Private

#Region "Public Interface - Unique to the Messages Class"

        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal value As Object)
                _tag = value
            End Set
        End Property

        ''' <summary>
        ''' Sets up a collection over a folder's normal or associated messages. Nothing is read from
        ''' the store until Count, GetEnumerator or ContentsTable is used. GetTableFlags also writes
        ''' the tableFlags field, which every later load reads.
        ''' </summary>
        Public Sub New(ByVal theFolder As FolderClass, Optional ByVal AssociatedMessages As Boolean = False, Optional ByVal SuppressNotFoundErrors As Boolean = False, Optional ByVal Sorting As SortCriteria = Nothing)
            thatFolder = theFolder
            _sortCriteria = Sorting
            _suppressNotFoundErrors = SuppressNotFoundErrors
            ' The flags are also kept in the field by GetTableFlags; the local variable shadows
            ' that field only inside this constructor.
            Dim tableFlags As __MAPI33__INTERNALS__.MAPIContainer.FLAGS = Me.GetTableFlags(AssociatedMessages)
            _getAssociatedMessages = AssociatedMessages
            _filter = New CollectionFilter
        End Sub

        ''' <summary>
        ''' Limits the collection to one message class. With UseRestriction True, the class test
        ''' becomes a case-insensitive equality in the filter. With False, it is kept in
        ''' _filterOnType, and LoadContentsTable loads PR_MESSAGE_CLASS and compares each row
        ''' itself. An empty or Nothing class name throws ArgumentNullException.
        ''' </summary>
        Public Sub New(ByVal theFolder As FolderClass, ByVal FilterOnType As String, Optional ByVal AssociatedMessages As Boolean = False, Optional ByVal UseRestriction As Boolean = True)
            If String.IsNullOrEmpty(FilterOnType) Then Throw New ArgumentNullException("FilterOnType")
            thatFolder = theFolder
            Dim tableFlags As __MAPI33__INTERNALS__.MAPIContainer.FLAGS = Me.GetTableFlags(AssociatedMessages)
            _getAssociatedMessages = AssociatedMessages
            _filter = New CollectionFilter

            If Not UseRestriction Then
                _filterOnType = FilterOnType
            Else
                _filter.StringPropertyIs(MAPI33.Tags.PR_MESSAGE_CLASS _
                                         , CollectionFilter.StringCompareTypes.EqualTo _
                                         , CollectionFilter.StringCompareModifiers.IgnoreCase _
                                         , FilterOnType)
            End If
        End Sub

        ''' <summary>
        ''' An empty message collection object.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Setting a new filter affects only the next load. Count keeps returning the size of the
        ''' cached IDs until GetEnumerator, Clear or ContentsTable loads them again.
        ''' </summary>
        Public Property Filter() As CollectionFilter
            Get
                Return _filter
            End Get
            Set(ByVal value As CollectionFilter)
                _filter = value
            End Set
        End Property

        ''' <summary>
        ''' Reloads the entry IDs on every call, so each For Each sees the folder as it is at that
        ''' moment. The returned enumerator reads this instance's MessageIDs, so a second
        ''' enumeration started meanwhile replaces the array the first one is walking.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            LoadContentsTable(Me.tableFlags)
            Return New MessageEnumerator(Me, _suppressNotFoundErrors)
        End Function

        ''' <summary>
        ''' Returns Associated when AssociatedMessages is True and 0 otherwise, and stores the same
        ''' value in the tableFlags field before returning it.
        ''' </summary>
        Private Function GetTableFlags(ByVal AssociatedMessages As Boolean) As __MAPI33__INTERNALS__.MAPIContainer.FLAGS
            Me.tableFlags = 0
            If AssociatedMessages Then Me.tableFlags = __MAPI33__INTERNALS__.MAPIContainer.FLAGS.Associated
            Return Me.tableFlags
        End Function

        Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
            'This sub is intentionally left empty.
        End Sub

        ''' <summary>
        ''' Fills MessageIDs from the folder's contents table. With no _filterOnType and no extra
        ''' columns, it reads only the long-term entry IDs through the filter's restriction.
        ''' Otherwise it loads a DataTable of the requested columns plus the entry ID, and the
        ''' message class when filtering by type, then builds MessageIDs from its rows. thatFolder
        ''' must be set, and the parameterless constructor leaves it Nothing.
        ''' </summary>
        Private Sub LoadContentsTable(ByVal tableFlags As __MAPI33__INTERNALS__.MAPIContainer.FLAGS, ByVal ParamArray ColumnsToLoad() As MAPI33.Tags)
            Dim theContentsTable As MAPI33.IMAPITable
            Dim CallResult As New MapiResult(thatFolder.thisFolder.GetContentsTable(tableFlags, theContentsTable))
            If CallResult.Success Then
                Try
                    ' Example: no ColumnsToLoad, or only PR_LONGTERM_ENTRYID_FROM_TABLE, takes the
                    ' short path. ContentsTable's four columns, or any non-empty _filterOnType,
                    ' take the DataTable path.
                    If String.IsNullOrEmpty(_filterOnType) AndAlso (ColumnsToLoad Is Nothing OrElse ColumnsToLoad.Length = 0 OrElse (ColumnsToLoad.Length = 1 AndAlso ColumnsToLoad(0) = MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE)) Then

                        MessageIDs = Utility.GetListFromTable(Of MAPI33.ENTRYID)(theContentsTable, MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE, _filter.Restriction, 200, Nothing)

                    Else

                        Dim _columnsToLoad As New List(Of MAPI33.Tags)(ColumnsToLoad)

                        ' The entry ID column is always included because every row is turned into
                        ' an ENTRYID below. The message class column is added only when a
                        ' row-by-row type match needs it.
                        If Not _columnsToLoad.Contains(MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE) Then _columnsToLoad.Add(MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE)
                        If Not String.IsNullOrEmpty(_filterOnType) AndAlso Not _columnsToLoad.Contains(MAPI33.Tags.PR_MESSAGE_CLASS) Then _columnsToLoad.Add(MAPI33.Tags.PR_MESSAGE_CLASS)

                        ' The DataTable's columns are named by each tag's hexadecimal value, which
                        ' is why rows are indexed with ToString("X") below.
                        _contentsTable = Utility.GetTableAsDataTable(theContentsTable, False, _filter.Restriction, _columnsToLoad.ToArray)
                        ' Sized for the unfiltered case, where each row fills one slot. The
                        ' type-filter branch replaces the whole array with only the matching IDs.
                        ReDim MessageIDs(_contentsTable.Rows.Count - 1)


                        If Not String.IsNullOrEmpty(_filterOnType) Then
                            Dim EntryIDs As New List(Of MAPI33.ENTRYID)
                            For i As Integer = 0 To _contentsTable.Rows.Count - 1
                                ' Ordinal, case-insensitive match. For example, with _filterOnType
                                ' "IPM.Note", a row of class "ipm.note" is kept and a row of class
                                ' "IPM.Note.Other" is dropped.
                                If Utility.GetString(_contentsTable.Rows(i)(MAPI33.Tags.PR_MESSAGE_CLASS.ToString("X"))).Equals(_filterOnType, StringComparison.OrdinalIgnoreCase) Then
                                    EntryIDs.Add(MAPI33.ENTRYID.Create(_contentsTable.Rows(i)(MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE.ToString("X"))))
                                Else
                                    Continue For
                                End If
                            Next
                            MessageIDs = EntryIDs.ToArray
                        Else
                            For i As Integer = 0 To _contentsTable.Rows.Count - 1
                                MessageIDs(i) = MAPI33.ENTRYID.Create(_contentsTable.Rows(i)(MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE.ToString("X")))
                            Next
                        End If
                    End If
                Finally
                    ' The table is disposed whatever the outcome. A failing Dispose is appended to
                    ' a text file in the application folder, and any error while logging is
                    ' ignored, so cleanup never replaces an exception from the load itself.
                    If theContentsTable IsNot Nothing Then
                        Try
                            theContentsTable.Dispose()
                        Catch ex As Exception
                            Try
                                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: MessagesClass.LoadContentsTable" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                            Catch

                            End Try
                        End Try
                    End If
                End Try
            Else
                ' A failed GetContentsTable leaves an empty array rather than Nothing, so Count
                ' returns 0 and does not try the load again.
                ReDim MessageIDs(-1)
            End If
        End Sub

        ''' <summary>
        ''' Reloads with the entry ID, search key, subject and sender name columns. It then replaces
        ''' every cell with a PropertiesClass.PropertyClass wrapping the raw MAPI value, so callers
        ''' read wrapped properties. Each read reloads and re-wraps, and MessageIDs is refreshed as
        ''' a side effect.
        ''' </summary>
        Public ReadOnly Property ContentsTable() As DataTable
            Get
                LoadContentsTable(Me.tableFlags, MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE, MAPI33.Tags.PR_SEARCH_KEY, MAPI33.Tags.PR_SUBJECT_W, MAPI33.Tags.PR_SENDER_NAME_W)
                For Each CurRow As DataRow In _contentsTable.Rows
                    For Each CurColumn As DataColumn In _contentsTable.Columns
                        CurRow(CurColumn.ColumnName) = New PropertiesClass.PropertyClass(CType(CurRow(CurColumn.ColumnName), MAPI33.MapiTypes.Value), Nothing)
                    Next
                Next
                Return _contentsTable
            End Get
        End Property

        ''' <summary>
        ''' Loads only while no IDs are cached, so after the first load the count stays that of the
        ''' cached set until something reloads it.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
            Get
                If MessageIDs Is Nothing Then LoadContentsTable(Me.tableFlags)
                If MessageIDs IsNot Nothing Then
                    Return Me.MessageIDs.Length
                End If
                Return 0
            End Get
        End Property

#End Region 'Public Interface - Unique to the Messages Class

#Region "Public Interface - Standard IList Members"
        ''' <summary>
        ''' Changing this recomputes tableFlags as well, so the next load switches between normal
        ''' and associated contents.
        ''' </summary>
        Public Property GetAssociatedMessages() As Boolean
            Get
                Return _getAssociatedMessages
            End Get
            Set(ByVal Value As Boolean)
                _getAssociatedMessages = Value
                Me.tableFlags = Me.GetTableFlags(Value)
            End Set
        End Property
#Region " IList Interface "
        ''' <summary>
        ''' IsSynchronized and SyncRoot forward to the cached array, so MessageIDs must already be
        ''' loaded, for example through Count or an enumeration.
        ''' </summary>
        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return Me.MessageIDs.IsSynchronized
            End Get
        End Property

        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get
                Return Me.MessageIDs.SyncRoot
            End Get
        End Property

        Private Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
            'Not calling the overloaded member due to the fact that it has a different signature to this one.
        End Function

        ''' <summary>
        ''' Creates a message in the folder and saves it at once with Commit and ForceSave, so a
        ''' PR_ENTRYID can be read from it. It then reopens the message by that ID through the
        ''' public MessageClass constructor. The temporary IMessage is disposed on both paths, and
        ''' Nothing is returned when the entry ID cannot be read.
        ''' </summary>
        Public Function Add(Optional ByVal Associated As Boolean = False) As MessageClass
            Dim theMessage As MAPI33.IMessage
            If Associated = False Then
                Me.thatFolder.thisFolder.CreateMessage(Nothing, 0, theMessage)
            Else
                Me.thatFolder.thisFolder.CreateMessage(Nothing, __MAPI33__INTERNALS__.MAPIFolder.FLAGS.Associated, theMessage)
            End If
            theMessage.SaveChanges(__MAPI33__INTERNALS__.MAPIProp.FLAGS.Commit Or __MAPI33__INTERNALS__.MAPIProp.FLAGS.ForceSave)
            Dim NewIDEntry As MAPI33.MapiTypes.Value
            If Utility.Success(MAPI33.Helpers.Property.Get(theMessage, MAPI33.Tags.PR_ENTRYID, NewIDEntry)) Then
                theMessage.Dispose()
                Return New MessagesClass.MessageClass(Me.thatFolder, MAPI33.ENTRYID.Create(NewIDEntry))
            Else
                theMessage.Dispose()
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Creates and saves an empty normal message through Add, then loads the MSG file's content
        ''' into that message's IMessage through the helper.
        ''' </summary>
        Public Function ImportMSG(ByVal MSGFile As String) As MessageClass
            Dim NewMessage As MessageClass = Add(False)
            MAPI33.Helpers.Message.FromMsgFile(NewMessage.thisMessage, MSGFile)
            Return NewMessage
        End Function

        ''' <summary>
        ''' Reloads the IDs with the current associated setting, then deletes all of them in one
        ''' DeleteMessages call that passes the session's window handle and the MessageDialog flag.
        ''' A failing result is raised through ThrowErrorOnFail with the session's call tracker.
        ''' </summary>
        Public Sub Clear() Implements System.Collections.IList.Clear
            LoadContentsTable(Me.GetTableFlags(Me._getAssociatedMessages))
            Dim CallResultTracker As Session.MapiCallResultsTracker = Nothing
            If thatFolder IsNot Nothing Then CallResultTracker = thatFolder.thatStore.Session.CallResultsTracker
            Utility.ThrowErrorOnFail(Me.thatFolder.thisFolder.DeleteMessages(MessageIDs, Me.thatFolder.thatStore.thatSession.WindowHandle _
                                    , Nothing, __MAPI33__INTERNALS__.MAPIFolder.FLAGS.MessageDialog), CallResultTracker)
        End Sub

        ''' <summary>
        ''' Only ENTRYID values are checked; for any other value the function ends without a Return
        ''' and gives False.
        ''' </summary>
        Private Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
            If TypeOf (value) Is MAPI33.ENTRYID Then
                Return Me.Contains(CType(value, MAPI33.ENTRYID))
            Else

            End If
        End Function

        ''' <summary>
        ''' Counts a message as present whenever GetMessageStatus succeeds for its ID, and returns
        ''' False on a failure code or an exception. The cached MessageIDs are not consulted, so the
        ''' result reflects the folder directly.
        ''' </summary>
        Public Function Contains(ByVal MessageID As MAPI33.ENTRYID) As Boolean
            Try
                Dim tmpState As __MAPI33__INTERNALS__.MAPIFolder.MSGSTATUS
                Return Utility.Success(Me.thatFolder.thisFolder.GetMessageStatus(MessageID, tmpState))
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
            Throw New NotSupportedException("Retreival of messages by index is not supported.")
        End Function

        Private Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
            Throw New NotSupportedException("Inserting of new messages at a specific index is not supported")
        End Sub

        Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
            Get
                Return False
            End Get
        End Property

        Private Property IListItem(ByVal index As Integer) As Object Implements System.Collections.IList.Item
            Get
                Throw New NotSupportedException("Accessing messages via index is not supported")
            End Get
            Set(ByVal value As Object)
                Throw New NotSupportedException("Accessing messages via index is not supported")
            End Set
        End Property

        ''' <summary>
        ''' Opens a new MessageClass for the ID on every access. Each returned object holds its own
        ''' MAPI message and is IDisposable, so the caller disposes it.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal MessageID As MAPI33.ENTRYID) As MessagesClass.MessageClass
            Get
                Return New MessagesClass.MessageClass(Me.thatFolder, MessageID)
            End Get
        End Property

        ''' <summary>
        ''' Only ENTRYID values are deleted, without a progress dialog; any other value is ignored.
        ''' </summary>
        Private Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
            If TypeOf (value) Is MAPI33.ENTRYID Then
                Me.Remove(CType(value, MAPI33.ENTRYID), False)
            End If
        End Sub

        ''' <summary>
        ''' Deletes one message through DeleteMessages. ShowProgressDialog adds the MessageDialog
        ''' flag; otherwise the flags are 0. The call tracker comes from the folder's MessageStore
        ''' and the window handle from thatStore, and a failure throws through ThrowErrorOnFail.
        ''' </summary>
        Public Sub Remove(ByVal MessageID As MAPI33.ENTRYID, Optional ByVal ShowProgressDialog As Boolean = False)
            Dim CallResultTracker As Session.MapiCallResultsTracker = Nothing
            If thatFolder IsNot Nothing Then CallResultTracker = thatFolder.MessageStore.Session.CallResultsTracker

            If ShowProgressDialog Then
                Utility.ThrowErrorOnFail(Me.thatFolder.thisFolder.DeleteMessages(New MAPI33.ENTRYID() {MessageID} _
                                        , Me.thatFolder.thatStore.thatSession.WindowHandle, Nothing _
                                        , __MAPI33__INTERNALS__.MAPIFolder.FLAGS.MessageDialog), CallResultTracker)
            Else
                Utility.ThrowErrorOnFail(Me.thatFolder.thisFolder.DeleteMessages(New MAPI33.ENTRYID() {MessageID} _
                                        , Me.thatFolder.thatStore.thatSession.WindowHandle, Nothing, 0), CallResultTracker)
            End If
        End Sub

        Private Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
            Throw New NotSupportedException("RemoveAt method not support on the messages collection")
        End Sub
#End Region 'IList
#End Region 'Standard IList Interface

        ''' <summary>
        ''' Walks the parent's MessageIDs by position and opens a message only when Current is read.
        ''' It keeps no copy of the array, so it always sees whatever array the parent holds at that
        ''' moment.
        ''' </summary>
        Public Class MessageEnumerator
            Implements IEnumerator
            Implements IDisposable

            ''' <summary>
            ''' -1 means before the first item; MoveNext must run once before Current is valid.
            ''' </summary>
            Private Position As Integer = -1
            Private thisMessage As MessagesClass.MessageClass
            Private thoseMessages As MessagesClass
            Private _suppressNotFoundErrors As Boolean

            Public Sub New(ByVal theFolder As MessagesClass, Optional ByVal SuppressNotFoundErrors As Boolean = False)
                _suppressNotFoundErrors = SuppressNotFoundErrors
                Me.thoseMessages = theFolder
            End Sub

            ''' <summary>
            ''' Returns True while Position is inside the array. When neither Return runs, the
            ''' function's default value gives False. Example: with three IDs, positions 0, 1 and 2
            ''' return True and position 3 returns False. An empty array returns False at once.
            ''' </summary>
            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                Position += 1
                If Me.thoseMessages.MessageIDs.Length = 0 Then Return False
                If Position < Me.thoseMessages.MessageIDs.Length Then Return True
            End Function

            Public Sub Dispose() Implements System.IDisposable.Dispose
                'This sub is intentionally left empty
            End Sub

            ''' <summary>
            ''' Only the position is reset; the parent's array is not reloaded, so a reset walk
            ''' repeats the same IDs.
            ''' </summary>
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                Position = -1
            End Sub

            ''' <summary>
            ''' Opens a fresh MessageClass on every read, so reading Current twice opens the message
            ''' twice, and the caller disposes each returned object. With suppression on, an entry
            ''' that fails to open moves Position forward and the next entry is tried. If none
            ''' remain, Current returns Nothing, which is why callers test for Nothing. Example: IDs
            ''' a and b, with b missing: at Position 1 the open fails, MoveNext moves to 2 and
            ''' returns False, so Current returns Nothing.
            ''' </summary>
            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
                Get
                    Do
                        ' Throws before the first MoveNext and after the last entry, so Current is
                        ' never read outside the array.
                        If Position = -1 OrElse Position >= thoseMessages.MessageIDs.Length Then Throw New IndexOutOfRangeException("No current object yet exists")
                        Try
                            thisMessage = New MessageClass(Me.thoseMessages.thatFolder, thoseMessages.MessageIDs(Position))

                        Catch ex As MapiException
                            ' Every MAPI error is rethrown, except NotFound with suppression on,
                            ' which skips the entry.
                            If Not (_suppressNotFoundErrors AndAlso ex.ErrorCode = MAPI33.Error.NotFound) Then
                                Throw
                            End If
                            ' Current calls MoveNext itself here, so the For Each loop's next
                            ' MoveNext continues after the entry that was actually returned rather
                            ' than revisiting it.
                            If MoveNext() Then
                                Continue Do
                            Else
                                Return Nothing
                            End If
                        Catch ex As ObjectDisposedException
                            ' Handled like NotFound: rethrown unless suppression is on, otherwise
                            ' skipped to the next entry.
                            If _suppressNotFoundErrors = False Then Throw
                            If MoveNext() Then
                                Continue Do
                            Else
                                Return Nothing
                            End If
                        Catch ex As Exception
                            Throw
                        End Try
                        Exit Do
                    Loop

                    ' The number is the array position of the entry actually opened, so skipped
                    ' entries leave gaps in the numbering.
                    thisMessage.SetMessageNumber(Position)
                    Return Me.thisMessage
                End Get
            End Property
        End Class

        ''' <summary>
        ''' A MAPI Message
        ''' </summary>
        Public Class MessageClass
            Inherits PropertiesClass
            Implements IDisposable


#Region " Friends "
            ''' <summary>
            ''' Cached entry ID, set by each constructor and refreshed by EntryID. CopyMessage uses
            ''' it directly as the source of a copy.
            ''' </summary>
            Private _messageID As MAPI33.ENTRYID
            ''' <summary>
            ''' The object returned by OpenEntry or by the storage call. thisMessage refers to the
            ''' same object, and Dispose and ReOpen dispose both.
            ''' </summary>
            Private _IUnknown As MAPI33.IUnknown
            Private _htmlBody As String
            Private _attachments As AttachmentsClass

            Private thatFolder As FolderClass
            ''' <summary>
            ''' Friend so that the collection's ImportMSG, the narrowing conversion and the copy
            ''' helpers can reach the underlying IMessage.
            ''' </summary>
            Friend thisMessage As MAPI33.IMessage
            Friend thatStore As StoresClass.StoreClass

            ''' <summary>
            ''' True only for messages opened on an IStorage. Dispose and ReOpen then close
            ''' iStorageSession.
            ''' </summary>
            Public ReadOnly IsIStorageBacked As Boolean
            ''' <summary>
            ''' Decides whether Dispose and ReOpen also dispose the IStorage wrapper passed to the
            ''' storage constructor.
            ''' </summary>
            Public ReadOnly disposeIStorageWithMessage As Boolean
            Private iStorageSession As IntPtr
            Private iStg As MAPI33.IStorage
            ''' <summary>
            ''' Set when CopyMessage opened the parent folder from parentFolderEntryID. Dispose then
            ''' disposes it, and ReOpen disposes it and opens it again.
            ''' </summary>
            Private thatFolderNeedsDisposing As Boolean
            ''' <summary>
            ''' Set only by the session constructor, which opens its own store from
            ''' PR_STORE_ENTRYID. That store is then disposed with this object, and recreated in
            ''' ReOpen.
            ''' </summary>
            Private thatStoreNeedsDisposing As Boolean
            ''' <summary>
            ''' Parent folder ID saved by the session and store constructors, which have no
            ''' FolderClass. CopyMessage, FolderPath and ReOpen open the folder from it when needed.
            ''' </summary>
            Private parentFolderEntryID As MAPI33.ENTRYID
#End Region 'Friends

            ''' <summary>
            ''' The ID is read from PR_ENTRYID when none is cached. A cached ID with flag bit 128
            ''' set is read again only when UpdateFromShortTermID is True; otherwise the cached ID
            ''' is returned unchanged.
            ''' </summary>
            Public ReadOnly Property EntryID(Optional ByVal UpdateFromShortTermID As Boolean = True) As MAPI33.ENTRYID
                Get
                    If _messageID Is Nothing Then
                        _messageID = MAPI33.ENTRYID.Create(MyBase.[Property](BinaryTags.PR_ENTRYID))
                    ElseIf (_messageID.Flag And 128) = 128 AndAlso UpdateFromShortTermID Then
                        _messageID = MAPI33.ENTRYID.Create(MyBase.[Property](BinaryTags.PR_ENTRYID))
                    End If
                    Return _messageID
                End Get
            End Property 'EntryID

            Public ReadOnly Property IUnknown() As MAPI33.IUnknown
                Get
                    Return _IUnknown
                End Get
            End Property 'IUnknown

            ''' <summary>
            ''' Hands out the underlying IMessage. It remains owned by this object and becomes
            ''' unusable once this object is disposed.
            ''' </summary>
            Public Shared Narrowing Operator CType(ByVal t As MessageClass) As MAPI33.IMessage
                Return t.thisMessage
            End Operator

            ''' <summary>
            ''' Getter reads PR_HTML through a property stream once and caches the text, so later
            ''' reads return the cache even if the message changes. The setter writes UTF-8 bytes,
            ''' and StreamReader reads UTF-8 unless a byte-order mark says otherwise, so text
            ''' written here reads back unchanged.
            ''' </summary>
            Public Property HTMLBody() As String
                Get
                    If _htmlBody Is Nothing Then
                        Using PropertyStream As MapiStream = MyBase.PropStream(Tags.PR_HTML)
                            Dim bytes As New IO.StreamReader(PropertyStream)
                            _htmlBody = bytes.ReadToEnd
                        End Using
                    End If

                    Return _htmlBody
                End Get
                Set(ByVal value As String)
                    ' Empty or Nothing removes PR_HTML instead of writing an empty stream. The
                    ' cache is set in both cases, so the getter returns the value just set without
                    ' rereading it.
                    If String.IsNullOrEmpty(value) Then
                        Me.RemoveProperty(Tags.PR_HTML)
                    Else

                        Using writeStream As MapiStream = MyBase.PropStream(Tags.PR_HTML)
                            Dim IO_BinaryWriter As New IO.BinaryWriter(writeStream)
                            IO_BinaryWriter.Write(System.Text.Encoding.UTF8.GetBytes(value))
                        End Using
                    End If
                    _htmlBody = value
                End Set
            End Property 'HTMLBody    

#Region " Public Members "

            ''' <summary>
            ''' Opens a message stored in an IStorage. It first opens an IMsg session, then opens
            ''' the message on the storage with MAPI_UNICODE when the folder's store is Unicode.
            ''' Both failures throw through ThrowErrorOnFail. The session and, if
            ''' DisposeIStorageWithMessage is True, the storage are released in Dispose.
            ''' </summary>
            Friend Sub New(ByVal theFolder As FolderClass, ByVal iStorage As MAPI33.IStorage, Optional ByVal DisposeIStorageWithMessage As Boolean = True)
                MyBase.New(theFolder.thatStore.Unicode)
                thatStore = theFolder.thatStore

                Dim tmpSession As Session.MapiCallResultsTracker = Nothing
                If thatStore IsNot Nothing Then tmpSession = thatStore.Session.CallResultsTracker
                Utility.ThrowErrorOnFail(MAPI33.EDK.STORAGE.OpenIMsgSession(iStorageSession), tmpSession)
                Me.IsIStorageBacked = True
                Me.disposeIStorageWithMessage = DisposeIStorageWithMessage

                Utility.ThrowErrorOnFail(MAPI33.EDK.STORAGE.OpenIMsgOnIStg(iStorageSession, iStorage _
                                        , If(theFolder.thatStore.Unicode, MAPI33.EDK.STORAGE.FLAGS.MAPI_UNICODE, CType(0, MAPI33.EDK.STORAGE.FLAGS)) _
                                        , thisMessage), tmpSession)
                ' SuppressFinalize keeps the finalizers of these wrappers from running, which
                ' leaves their release to Dispose and ReOpen.
                System.GC.SuppressFinalize(thisMessage)
                Me.iStg = iStorage
                System.GC.SuppressFinalize(Me.iStg)

                _IUnknown = thisMessage
                System.GC.SuppressFinalize(_IUnknown)

                ' Hands the opened message to the property base class with Unicode access set to
                ' True, whatever the store reports.
                ObjectWithProperties(thisMessage, theFolder.thatStore.Session, True)
                thatFolder = theFolder

                ' Read through EntryID while _messageID is still Nothing, so the ID comes from the
                ' message's own PR_ENTRYID.
                _messageID = Me.EntryID

            End Sub

            ''' <summary>
            ''' Wraps a message that is already open, without any OpenEntry call. theMessage is
            ''' taken over and disposed by this object.
            ''' </summary>
            Friend Sub New(ByVal theFolder As FolderClass, ByVal theMessage As MAPI33.IMessage, ByVal MessageID As MAPI33.ENTRYID)
                MyBase.New(theFolder.thatStore.Unicode)

                thatFolder = theFolder
                thatStore = theFolder.thatStore
                _messageID = MessageID

                thisMessage = theMessage
                System.GC.SuppressFinalize(thisMessage)

                _IUnknown = theMessage
                System.GC.SuppressFinalize(_IUnknown)

                ObjectWithProperties(theMessage, theFolder.thatStore.Session, theFolder.thatStore.Unicode)
            End Sub

            ''' <summary>
            ''' Opens the message through its folder with Modify and BestAccess, and throws through
            ''' ThrowErrorOnFail when OpenEntry fails. The folder is borrowed, not owned, so Dispose
            ''' leaves it open.
            ''' </summary>
            Public Sub New(ByVal theFolder As FolderClass, ByVal MessageID As MAPI33.ENTRYID)
                MyBase.New(theFolder.thatStore.Unicode)

                thatFolder = theFolder
                thatStore = theFolder.thatStore
                _messageID = MessageID

                Dim retInt32 As MAPI33.Error
                Dim objType As MAPI33.MAPI.TYPE

                retInt32 = thatFolder.thisFolder.OpenEntry(MessageID, Nothing _
                                                         , __MAPI33__INTERNALS__.MAPIContainer.FLAGS.Modify _
                                                         Or __MAPI33__INTERNALS__.MAPIContainer.FLAGS.BestAccess, objType, _IUnknown)
                Dim tmSession As Session.MapiCallResultsTracker = Nothing
                If thatStore IsNot Nothing Then tmSession = thatStore.Session.CallResultsTracker
                Utility.ThrowErrorOnFail(retInt32, tmSession)
                thisMessage = _IUnknown
                System.GC.SuppressFinalize(thisMessage)
                System.GC.SuppressFinalize(_IUnknown)

                ObjectWithProperties(thisMessage, thatStore.Session, Me.storeUnicodeOK)
            End Sub

            ''' <summary>
            ''' Opens any message by ID through the session, with no folder. It reads
            ''' PR_STORE_SUPPORT_MASK to choose Unicode or ANSI access, saves the parent folder ID
            ''' for later use and opens its own store. A non-message object throws MapiException.
            ''' </summary>
            Public Sub New(ByVal theSession As Session, ByVal MessageID As MAPI33.ENTRYID)
                MyBase.New(True)
                _messageID = MessageID

                Dim retInt32 As MAPI33.Error
                Dim objType As MAPI33.MAPI.TYPE

                retInt32 = theSession.thisSession.OpenEntry(MessageID, Nothing, __MAPI33__INTERNALS__.MAPISession.FLAGS.BestAccess, objType, _IUnknown)

                Dim tmSession As Session.MapiCallResultsTracker = Nothing
                ' thatStore is not yet assigned at this point, so the tracker passed on is
                ' Nothing.
                If thatStore IsNot Nothing Then tmSession = thatStore.Session.CallResultsTracker
                Utility.ThrowErrorOnFail(retInt32, tmSession)
                If objType = MAPI33.MAPI.TYPE.Message Then

                    thisMessage = MAPI33.IMessage.FromIUnknown(Me._IUnknown)

                    System.GC.SuppressFinalize(_IUnknown)
                    System.GC.SuppressFinalize(thisMessage)

                    Dim retVal() As MAPI33.MapiTypes.Value
                    retInt32 = thisMessage.GetProps(New MAPI33.Tags() {MAPI33.Tags.PR_STORE_SUPPORT_MASK} _
                                            , __MAPI33__INTERNALS__.MAPIProp.FLAGS.None, retVal)
                    theSession.CallResultsTracker.AddResult(retInt32)
                    ' If the mask cannot be read, Unicode access is assumed.
                    If retInt32 = MAPI33.Error.Success Then
                        ' Example: a mask with the STORE_UNICODE_OK bit set keeps Unicode access;
                        ' a mask without that bit switches the object to ANSI and sets
                        ' storeUnicodeOK to False.
                        If (CType(retVal(0), MAPI33.MapiTypes.MapiInt32).Value And MAPI33.WellKnownValues.PR_STORE_SUPPORT_MASK.STORE_UNICODE_OK) = MAPI33.WellKnownValues.PR_STORE_SUPPORT_MASK.STORE_UNICODE_OK Then

                            'this message supports unicode writing
                            Me.ObjectWithProperties(Me.thisMessage, theSession, True)

                        Else
                            'this message does not support unicode writing
                            Me.storeUnicodeOK = False
                            Me.ObjectWithProperties(Me.thisMessage, theSession, False)
                        End If
                    Else
                        Me.ObjectWithProperties(Me.thisMessage, theSession, True)
                    End If


                    Dim _parentFolderID() As Byte = Me.[Property](BinaryTags.PR_PARENT_ENTRYID)

                    ' An empty or missing parent ID leaves parentFolderEntryID Nothing, so
                    ' CopyMessage then has no folder to open.
                    If _parentFolderID IsNot Nothing AndAlso _parentFolderID.Length > 0 Then
                        parentFolderEntryID = MAPI33.ENTRYID.Create(_parentFolderID)
                    End If
                    ' This store is owned by the message, so thatStoreNeedsDisposing is set before
                    ' it is opened. It uses NoMail, BestAccess and NoDialog.
                    thatStoreNeedsDisposing = True
                    thatStore = New StoresClass.StoreClass(theSession, MAPI33.ENTRYID.Create(Me.[Property](BinaryTags.PR_STORE_ENTRYID)), "", "" _
                                                           , __MAPI33__INTERNALS__.MAPISession.FLAGS.NoMail _
                                                           Or __MAPI33__INTERNALS__.MAPISession.FLAGS.BestAccess _
                                                           Or __MAPI33__INTERNALS__.MAPISession.FLAGS.NoDialog, "")
                Else
                    Throw New MapiException("The specified EntryID does not return an IMessage object.")
                End If
            End Sub

            ''' <summary>
            ''' Opens a message by ID through a store, with no folder, using BestAccess only and so
            ''' without the Modify flag the folder constructor passes. It keeps the parent folder
            ''' ID, and throws MapiException when the ID is not a message.
            ''' </summary>
            Public Sub New(ByVal theStore As StoresClass.StoreClass, ByVal MessageID As MAPI33.ENTRYID)
                MyBase.New(theStore.Unicode)

                Dim objType As MAPI33.MAPI.TYPE
                thatStore = theStore
                _messageID = MessageID

                Dim tmSession As Session.MapiCallResultsTracker = Nothing
                If thatStore IsNot Nothing Then tmSession = thatStore.Session.CallResultsTracker
                Utility.ThrowErrorOnFail(thatStore.thisStore.OpenEntry(MessageID, Nothing _
                                        , __MAPI33__INTERNALS__.MsgStore.FLAGS.BestAccess _
                                        , objType, _IUnknown), tmSession)

                If objType = MAPI33.MAPI.TYPE.Message Then
                    thisMessage = MAPI33.IMessage.FromIUnknown(Me._IUnknown)

                    System.GC.SuppressFinalize(Me._IUnknown)
                    System.GC.SuppressFinalize(thisMessage)

                    ObjectWithProperties(thisMessage, thatStore.Session, theStore.Unicode)

                    Dim _parentFolderID() As Byte = Me.[Property](BinaryTags.PR_PARENT_ENTRYID)

                    If _parentFolderID IsNot Nothing AndAlso _parentFolderID.Length > 0 Then
                        parentFolderEntryID = MAPI33.ENTRYID.Create(_parentFolderID)
                    End If
                Else
                    Throw New MapiException("The specified EntryID does not return an IMessage object.")
                End If
            End Sub

            ''' <summary>
            ''' Writes the message to an MSG file and returns a FileInfo for the name actually
            ''' written, which can differ from Filename after characters are replaced. Write
            ''' failures are rethrown after any existing file has been restored.
            ''' </summary>
            Public Function SaveAsMSG(ByVal Filename As String, Optional ByVal OverwriteExisting As Boolean = True) As FileInfo

                ' An empty name uses GetTempFileName, which returns a full path and creates a
                ' zero-byte file there. Path.Combine keeps that rooted path, and the existence
                ' check below then moves the empty file aside before writing.
                If Filename = "" Then
                    Filename = Path.Combine(System.IO.Path.GetTempPath, Path.GetTempFileName)
                End If
                'Ensure that the file name (not its folder) doesn't contain specific OS invalid filename characters
                Dim NameStart As Integer = Filename.LastIndexOf(Path.DirectorySeparatorChar) + 1
                ' Only the part after the last directory separator is cleaned; backslashes are
                ' never replaced, so a name cannot be made to cross folders by this step.
                Dim FileNameSB As New StringBuilder(Filename.Substring(NameStart))
                FileNameSB.Replace("/"c, "."c)
                FileNameSB.Replace("|"c, "."c)
                FileNameSB.Replace("<"c, "."c)
                FileNameSB.Replace(">"c, "."c)
                FileNameSB.Replace("?"c, "."c)
                FileNameSB.Replace("*"c, "."c)
                ' Only the name is cleaned, which keeps a drive letter's colon. Example: C:\a:b.msg
                ' becomes C:\a.b.msg.
                FileNameSB.Replace(":"c, "."c) 'Replace all Colons with periods.
                FileNameSB.Replace(""""c, "."c)
                ' The untouched folder part is put back in front, so FileNameSB holds the full
                ' path that is written and returned.
                FileNameSB.Insert(0, Filename.Substring(0, NameStart))
                'If the file already exists and we've been told to overwrite it, then rename the existing one first.
                Dim TempName As String
                ' An existing file is renamed to a GUID in the same folder rather than deleted, so
                ' it can be put back if the write fails.
                If File.Exists(Filename) Then
                    If OverwriteExisting Then
                        TempName = Guid.NewGuid.ToString
                        File.Move(Filename, Path.Combine(Path.GetDirectoryName(Filename), TempName))
                    Else
                        ' Raised before anything is written, so the existing file is left
                        ' untouched.
                        Throw New IO.IOException("The file already exists and cannot be overwritten.", 128)
                    End If
                End If

                Try
                    MAPI33.Helpers.Message.ToMsgFile(thisMessage, FileNameSB.ToString)
                    ' TempName stays Nothing when no file was moved, and VB compares Nothing as
                    ' equal to String.Empty, so the delete is skipped then.
                    If TempName <> String.Empty Then
                        File.Delete(Path.Combine(Path.GetDirectoryName(Filename), TempName))
                    End If
                Catch ex As Exception
                    ' On failure, the moved-aside file goes back to its original name and the
                    ' exception is rethrown.
                    If TempName <> String.Empty Then
                        File.Move(Path.Combine(Path.GetDirectoryName(Filename), TempName), Filename)
                    End If
                    Throw
                End Try
                ' Returns the cleaned path, which can differ from Filename; CopyMessageByMSG tests
                ' Exists on this result.
                Return New FileInfo(FileNameSB.ToString)

            End Function

            ''' <summary>
            ''' Writes this message into the IStorage behind StoragePointer. It opens an IMsg
            ''' session, opens a new message on the storage, stamps the storage's class, copies
            ''' properties with CopyTo, saves the copy and commits the storage. It returns True only
            ''' when every step succeeds, and any failing step throws its result's exception. The
            ''' IMsg session is closed in Finally.
            ''' </summary>
            Public Function SaveToIStorage(ByVal StoragePointer As IntPtr, Optional ByVal ExcludeCommonCalculatedProperties As Boolean = True) As Boolean
                Dim iStorageSession As IntPtr
                Dim StorageSessionResult As New MapiResult(MAPI33.EDK.STORAGE.OpenIMsgSession(iStorageSession))

                If StorageSessionResult.Success Then
                    Try
                    Using Storage As MAPI33.IStorage = MAPI33.IStorage.FromIntPtr(StoragePointer)

                        Dim msgOnIStorageResult As MapiResult
                        Dim tmpAnsiFlag As MAPI33.EDK.STORAGE.FLAGS

                        ' Example: if this message's PR_STORE_SUPPORT_MASK has the
                        ' STORE_UNICODE_OK bit, the storage message is opened with MAPI_UNICODE;
                        ' otherwise tmpAnsiFlag keeps its zero default.
                        If (CType(Me.[Property](Int32Tags.PR_STORE_SUPPORT_MASK), Int32) And CType(MAPI33.WellKnownValues.PR_STORE_SUPPORT_MASK.STORE_UNICODE_OK, Int32)) _
                                = CType(MAPI33.WellKnownValues.PR_STORE_SUPPORT_MASK.STORE_UNICODE_OK, Int32) Then
                            tmpAnsiFlag = MAPI33.EDK.STORAGE.FLAGS.MAPI_UNICODE
                        End If
                        Dim CreatedMessage As MAPI33.IMessage

                        msgOnIStorageResult = New MapiResult(MAPI33.EDK.STORAGE.OpenIMsgOnIStg(iStorageSession, Storage _
                                                    , tmpAnsiFlag, CreatedMessage))

                        If msgOnIStorageResult.Success Then
                            Using CreatedMessage

                                ' Tell the Storage what CLSID_MAPI_MESSAGE is...
                                Dim msgStorageResult As New MapiResult(MAPI33.EDK.STORAGE.WriteClassStg(Storage, New Guid("00020D0B-0000-0000-C000-000000000046")))

                                If msgStorageResult.Success Then

                                    ' The docfile is transacted, so the class stamp is committed
                                    ' here, and the copied content is committed again after
                                    ' SaveChanges below.
                                    Storage.Commit(0)
                                    Dim IU As MAPI33.IUnknown = MAPI33.IUnknown.FromIMessage(CreatedMessage)

                                    Dim ALLPROPS As MAPI33.Tags()
                                    ' ALLPROPS is the exclusion list of CopyTo, so these tags are
                                    ' the ones left out: IDs, keys, sizes, sender and recipient
                                    ' details, times and counts of the source. Repeated tags in
                                    ' the list change nothing.
                                    If ExcludeCommonCalculatedProperties Then
                                        Dim tagListWithObjectSizes As New List(Of MAPI33.Tags)
                                        tagListWithObjectSizes.AddRange(New MAPI33.Tags() {Tags.PR_ENTRYID, Tags.PR_SEARCH_KEY _
                                                                , Tags.PR_RECORD_KEY, Tags.PR_MAPPING_SIGNATURE, Tags.PR_INTERNET_CPID _
                                                                , Tags.PR_CHANGE_KEY, Tags.PR_MESSAGE_SIZE, Tags.PR_MESSAGE_SIZE_EXTENDED _
                                                                , Tags.PR_ASSOCIATED_SIZE, Tags.PR_ADDITIONAL_REN_ENTRYIDS _
                                                                , Tags.PR_ADDITIONAL_REN_ENTRYIDS_EX, Tags.PR_PARENT_ENTRYID _
                                                                , Tags.PR_STORE_ENTRYID, Tags.PR_STORE_RECORD_KEY _
                                                                , Tags.PR_OBJECT_TYPE, Tags.PR_ICON _
                                                                , Tags.PR_TRUST_SENDER, Tags.PR_SENT_REPRESENTING_ENTRYID _
                                                                , Tags.PR_SENT_REPRESENTING_SEARCH_KEY, Tags.PR_SENT_REPRESENTING_ADDRTYPE_W _
                                                                , Tags.PR_SENT_REPRESENTING_EMAIL_ADDRESS_W, Tags.PR_SENT_REPRESENTING_NAME_W _
                                                                , Tags.PR_SENDER_ENTRYID, Tags.PR_SENDER_SEARCH_KEY _
                                                                , Tags.PR_SENDER_ADDRTYPE_W, Tags.PR_SENDER_EMAIL_ADDRESS_W _
                                                                , Tags.PR_SENDER_NAME_W, Tags.PR_CREATION_TIME, Tags.PR_MESSAGE_CLASS_W _
                                                                , Tags.PR_LAST_MODIFICATION_TIME, Tags.PR_MESSAGE_FLAGS _
                                                                , Tags.PR_IMPORTANCE, Tags.PR_PRIORITY, Tags.PR_SENT_REPRESENTING_ENTRYID _
                                                                , Tags.PR_RECEIVED_BY_ENTRYID, Tags.PR_RECEIVED_BY_SEARCH_KEY _
                                                                , Tags.PR_RECEIVED_BY_ADDRTYPE_W, Tags.PR_RECEIVED_BY_EMAIL_ADDRESS_W _
                                                                , Tags.PR_RECEIVED_BY_NAME_W, Tags.PR_RCVD_REPRESENTING_ENTRYID _
                                                                , Tags.PR_RCVD_REPRESENTING_SEARCH_KEY, Tags.PR_RCVD_REPRESENTING_ADDRTYPE_W _
                                                                , Tags.PR_RCVD_REPRESENTING_EMAIL_ADDRESS_W, Tags.PR_RCVD_REPRESENTING_NAME_W _
                                                                , Tags.PR_MESSAGE_DELIVERY_TIME, Tags.PR_MESSAGE_RECIPIENT_COUNT _
                                                                , Tags.PR_MESSAGE_ATTACHMENT_COUNT, Tags.PR_INTERNET_ARTICLE_NUMBER _
                                                                , Tags.PR_CONTENT_CORRELATOR, Tags.PR_CHANGE_NUMBER _
                                                                , Tags.PR_INSTANCE_KEY, Tags.PR_ADDRESS_BOOK_ENTRYID _
                                                                , Tags.PR_ADDRESS_BOOK_ENTRYID, Tags.PR_ADDRESS_BOOK_ENTRYID _
                                                                , Tags.PR_SEARCH_KEY, Tags.PR_SEARCH_KEY _
                                                                , Tags.PR_PROVIDER_SUBMIT_TIME, Tags.PR_PROVIDER_SUBMIT_TIME})
                                        ALLPROPS = tagListWithObjectSizes.ToArray
                                    Else
                                        ALLPROPS = Nothing
                                        ' A NULL lpPropTagArray parameter is equivalent to specifying a PropTagArray structure 
                                        ' with cValues set to zero.
                                    End If

                                    ' Copies from this object's property source into the new
                                    ' storage message, with no progress object and flags 0.
                                    Dim msgCopyResult As New MapiResult(MyBase.thatObject.CopyTo(Nothing, ALLPROPS, Nothing, Nothing, MAPI33.IMessage.IID, IU, 0, Nothing))
                                    If msgCopyResult.Success Then

                                        ' ForceSave alone is used here, without Commit, before the
                                        ' storage itself is committed.
                                        Dim msgSaveResult As New MapiResult(CreatedMessage.SaveChanges(__MAPI33__INTERNALS__.MAPIProp.FLAGS.ForceSave))
                                        If msgSaveResult.Success Then

                                            msgStorageResult = New MapiResult(Storage.Commit(0))
                                            If msgStorageResult.Success Then

                                                SaveToIStorage = True

                                            Else
                                                Throw msgStorageResult.ResultException
                                            End If
                                        Else
                                            Throw msgSaveResult.ResultException
                                        End If
                                    Else
                                        Throw msgCopyResult.ResultException
                                    End If
                                    IU.Dispose()

                                Else
                                    Throw msgStorageResult.ResultException
                                End If
                            End Using
                        Else
                            Throw msgOnIStorageResult.ResultException
                        End If

                    End Using
                    Finally
                        ' Closing here runs whether the copy succeeds or throws. The Using block
                        ' has already released the storage wrapper by then.
                        MAPI33.EDK.STORAGE.CloseIMsgSession(iStorageSession)
                    End Try
                Else
                    Throw StorageSessionResult.ResultException
                End If
            End Function

            ''' <summary>
            ''' Copies by round-tripping through an MSG file. The message is saved to a temporary
            ''' file, imported into TargetFolder, and the imported message's requested properties
            ''' and entry ID are returned. The temporary file is deleted afterwards, with errors
            ''' ignored. If the file does not exist after saving, FileLoadException is thrown.
            ''' </summary>
            Public Function CopyMessageByMSG(ByVal TargetFolder As FolderClass, ByVal CopyAsAssociatedMessage As Boolean _
                                           , ByRef CopiedMessageProperties As MAPI33.MapiTypes.Value() _
                                           , ByVal ParamArray CopiedMessagePropertiesToReturn() As MAPI33.Tags) As MAPI33.ENTRYID
                ' GetTempFileName creates an empty file, so SaveAsMSG, called with overwrite on,
                ' moves it aside, writes the MSG, then deletes the moved copy.
                Dim TempFile As FileInfo = New FileInfo(Path.GetTempFileName)

                If Me.SaveAsMSG(TempFile.FullName, True).Exists Then
                    Try
                        ' The imported message is disposed when the block ends, after its entry ID
                        ' has been read.
                        Using ImportedMessage As MessagesClass.MessageClass = TargetFolder.AddMessageFromMSG(TempFile.FullName, CopyAsAssociatedMessage)

                            Dim propertiesToCopy As New List(Of MAPI33.MapiTypes.Value)
                            ' A requested tag missing on the copy comes back as a value with a
                            ' Nothing payload, so the output keeps one entry per requested tag, in
                            ' the same order.
                            For Each currentProperty As MAPI33.Tags In CopiedMessagePropertiesToReturn
                                If ImportedMessage.PropertyExists(currentProperty) Then
                                    propertiesToCopy.Add(ImportedMessage.[Property](currentProperty, False).MapiPropValue)
                                Else
                                    propertiesToCopy.Add(MAPI33.MapiTypes.Value.Create(currentProperty, Nothing))
                                End If
                            Next
                            CopiedMessageProperties = propertiesToCopy.ToArray
                            Return ImportedMessage.EntryID(True)
                        End Using
                    Finally
                        Try
                            TempFile.Delete()
                        Catch

                        End Try
                    End Try

                Else

                    Throw New FileLoadException("Could not save the message as an MSG file", TempFile.FullName)
                End If
            End Function

            ''' <summary>
            ''' Builds an in-memory copy of this message. It creates HGLOBAL-backed lock bytes, puts
            ''' a transacted docfile on them, writes the message there with SaveToIStorage, and
            ''' returns a MessageClass opened on that storage that disposes it with itself. Every
            ''' failure, thrown or returned, gives Nothing.
            ''' </summary>
            Public ReadOnly Property AsInMemoryMSG() As MessagesClass.MessageClass
                Get
                    Dim stgMedium As StructuredStorage.ILockBytes = Nothing
                    Dim stgPrefixStgDocFile As StructuredStorage.IStorage = Nothing
                    SetLastException(Nothing)
                    Try
                        Try
                            Dim resultCode As Int32

                            ' With fDeleteOnRelease True, the HGLOBAL memory is freed when the
                            ' lock bytes are finally released.
                            resultCode = StructuredStorage.API.CreateILockBytesOnHGlobal(IntPtr.Zero, True, stgMedium)
                            If resultCode = 0 Then

                                resultCode = StructuredStorage.API.StgCreateDocfileOnILockBytes(stgMedium _
                                                    , StructuredStorage.Modes.Create _
                                                    Or StructuredStorage.Modes.AccessReadWrite _
                                                    Or StructuredStorage.Modes.ModeTransacted, 0 _
                                                    , stgPrefixStgDocFile)

                                If resultCode = 0 Then
                                    stgPrefixStgDocFile.Commit(StructuredStorage.CommitFlags.Default)

                                    ' GetIUnknownForObject returns a pointer that carries its own
                                    ' added reference to the storage.
                                    Dim iStorage As IntPtr = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(stgPrefixStgDocFile)
                                    If Me.SaveToIStorage(iStorage, True) Then
                                        ' Flush pushes the committed docfile data into the lock
                                        ' bytes before the message is reopened on the storage.
                                        stgMedium.Flush()
                                        Return New MessagesClass.MessageClass(Me.thatFolder, MAPI33.IStorage.FromIntPtr(iStorage), True)
                                    End If
                                End If
                            End If

                        Catch
                        End Try
                    Catch
                    End Try
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' Copies through an in-memory structured-storage MSG. It writes this message into a
            ''' memory docfile, imports that storage into TargetFolder, and returns the new
            ''' message's entry ID along with any requested properties. The pointer and COM wrappers
            ''' are released in Finally. Any exception is stored through SetLastException and gives
            ''' Nothing.
            ''' </summary>
            Public Function CopyMessageBySStg(ByVal TargetFolder As FolderClass, ByVal CopyAsAssociatedMessage As Boolean _
                                   , ByRef CopiedMessageProperties As MAPI33.MapiTypes.Value() _
                                   , ByVal ParamArray CopiedMessagePropertiesToReturn() As MAPI33.Tags) As MAPI33.ENTRYID
                Dim stgMedium As StructuredStorage.ILockBytes = Nothing
                Dim stgPrefixStgDocFile As StructuredStorage.IStorage = Nothing
                Dim iStorage As IntPtr
                SetLastException(Nothing)

                Try
                    Try
                        Dim resultCode As Int32

                        resultCode = StructuredStorage.API.CreateILockBytesOnHGlobal(IntPtr.Zero, True, stgMedium)
                        If resultCode = 0 Then

                            resultCode = StructuredStorage.API.StgCreateDocfileOnILockBytes(stgMedium _
                                                , StructuredStorage.Modes.Create _
                                                Or StructuredStorage.Modes.AccessReadWrite _
                                                Or StructuredStorage.Modes.ModeTransacted, 0 _
                                                , stgPrefixStgDocFile)

                            If resultCode = 0 Then
                                stgPrefixStgDocFile.Commit(StructuredStorage.CommitFlags.Default)

                                iStorage = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(stgPrefixStgDocFile)

                                ' If SaveToIStorage returns False, or the import gives Nothing,
                                ' the function ends without a Return and gives Nothing.
                                If Me.SaveToIStorage(iStorage, True) Then
                                    stgMedium.Flush()

                                    Using iSS As MAPI33.IStorage = MAPI33.IStorage.FromIntPtr(iStorage)
                                        Using NewMessage As MessagesClass.MessageClass = TargetFolder.AddMessageFromMSG(iSS, CopyAsAssociatedMessage)

                                            If NewMessage Is Nothing Then

                                            Else

                                                ' With no requested tags, CopiedMessageProperties is
                                                ' left as the caller passed it.
                                                If CopiedMessagePropertiesToReturn Is Nothing OrElse _
                                                CopiedMessagePropertiesToReturn.Length = 0 Then
                                                    'Do Nothing.
                                                Else
                                                    Dim propertiesToCopy As New List(Of MAPI33.MapiTypes.Value)
                                                    For Each currentProperty As MAPI33.Tags In CopiedMessagePropertiesToReturn
                                                        If NewMessage.PropertyExists(currentProperty) Then
                                                            propertiesToCopy.Add(NewMessage.[Property](currentProperty, False).MapiPropValue)
                                                        Else
                                                            propertiesToCopy.Add(MAPI33.MapiTypes.Value.Create(currentProperty, Nothing))
                                                        End If
                                                    Next
                                                    CopiedMessageProperties = propertiesToCopy.ToArray
                                                End If

                                                Return NewMessage.EntryID(True)

                                            End If

                                        End Using
                                    End Using

                                End If
                            End If
                        End If
                    Finally
                        Dim releaseCount As Integer = 0
                        ' These releases run on every path, including the early Return above: the
                        ' pointer's added reference first, then the docfile and lock-bytes
                        ' wrappers.
                        If iStorage <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.Release(iStorage)
                        If stgPrefixStgDocFile IsNot Nothing Then releaseCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(stgPrefixStgDocFile)
                        If stgMedium IsNot Nothing Then releaseCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(stgMedium)
                        stgPrefixStgDocFile = Nothing
                        stgMedium = Nothing
                    End Try

                Catch ex As Exception
                    ' The exception is only stored, so callers detect failure by the Nothing
                    ' result and read the stored exception.
                    SetLastException(ex)
                End Try
            End Function

            ''' <summary>
            ''' Copies into a new temporary subfolder of TargetFolder and reads the copy there. The
            ''' copy is then moved into TargetFolder, whose ID for it is returned, and the subfolder
            ''' is deleted.
            ''' </summary>
            Public Function CopyMessageUsingTempFolder(ByVal TargetFolder As FolderClass, ByVal CopyAsAssociatedMessage As Boolean _
                                           , ByRef CopiedMessageProperties As MAPI33.MapiTypes.Value() _
                                           , ByVal ParamArray CopiedMessagePropertiesToReturn() As MAPI33.Tags) As MAPI33.ENTRYID


                ' The temporary folder's name is the current time's hash code followed by a
                ' non-breaking space character.
                Dim TempFolder As FolderClass = TargetFolder.NewSubFolder(Now.GetHashCode.ToString & ChrW(160) _
                                                                            , "", FolderClass.FolderTypes.Generic, True, False)

                Dim NewMessageEntryID As MAPI33.ENTRYID = Nothing
                Dim TempFolderID As MAPI33.ENTRYID = Nothing

                Try
                    Try
                        ' The ID is taken before any copying, so the Finally block can delete the
                        ' folder even when later steps fail.
                        TempFolderID = TempFolder.EntryID

                        ' The plain MapiResult overload is used, with no ID capture. The copy is
                        ' then found by listing the temporary folder, which was created empty for
                        ' this call.
                        Dim fR As MapiResult = Me.CopyMessage(TempFolder, CopyAsAssociatedMessage, False, Nothing)

                        If fR.Success = True Then
                            If CopyAsAssociatedMessage = True Then
                                If CopiedMessagePropertiesToReturn Is Nothing OrElse _
                                 CopiedMessagePropertiesToReturn.Length = 0 Then

                                    ' With no properties requested, only the ID is needed, so the
                                    ' first key of the associated-message list is taken without
                                    ' opening the message.
                                    For Each currentMessage As MAPI33.ENTRYID In TempFolder.MessageListAssociated().Keys
                                        NewMessageEntryID = currentMessage
                                        Exit For
                                    Next
                                Else
                                    ' The enumerator can yield Nothing for entries it skips, hence
                                    ' the check. The first message opened supplies the properties
                                    ' and the ID, and is disposed by Using.
                                    For Each currentMessage As MessagesClass.MessageClass In TempFolder.Messages(True, False)
                                        If currentMessage IsNot Nothing Then
                                            Using currentMessage
                                                Dim propertiesToCopy As New List(Of MAPI33.MapiTypes.Value)
                                                For Each currentProperty As MAPI33.Tags In CopiedMessagePropertiesToReturn
                                                    propertiesToCopy.Add(currentMessage.[Property](currentProperty, False).MapiPropValue)
                                                Next
                                                CopiedMessageProperties = propertiesToCopy.ToArray
                                                NewMessageEntryID = currentMessage.EntryID(True)
                                                Exit For
                                            End Using
                                        End If
                                    Next
                                End If
                            Else
                                If CopiedMessagePropertiesToReturn Is Nothing OrElse _
                                 CopiedMessagePropertiesToReturn.Length = 0 Then
                                    For Each currentMessage As MAPI33.ENTRYID In TempFolder.MessageList().Keys
                                        NewMessageEntryID = currentMessage
                                        Exit For
                                    Next
                                Else
                                    ' Same as the associated branch above, but over normal
                                    ' messages, with the associated argument False.
                                    For Each currentMessage As MessagesClass.MessageClass In TempFolder.Messages(False, False)
                                        If currentMessage IsNot Nothing Then
                                            Using currentMessage

                                                Dim propertiesToCopy As New List(Of MAPI33.MapiTypes.Value)
                                                For Each currentProperty As MAPI33.Tags In CopiedMessagePropertiesToReturn
                                                    propertiesToCopy.Add(currentMessage.[Property](currentProperty, False).MapiPropValue)
                                                Next
                                                CopiedMessageProperties = propertiesToCopy.ToArray
                                                NewMessageEntryID = currentMessage.EntryID(True)
                                                Exit For
                                            End Using
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Finally
                        ' The copy is moved out into TargetFolder before the temporary folder is
                        ' deleted, so deleting the folder does not take the copy with it. Its ID
                        ' there is the one TargetFolder did not list before the move.
                        If NewMessageEntryID IsNot Nothing Then
                            ' Snapshot of TargetFolder's normal or associated IDs, matching
                            ' CopyAsAssociatedMessage, taken just before the move.
                            Dim IDsBeforeMove As New HashSet(Of MAPI33.ENTRYID)(TargetFolder.MessageList(CopyAsAssociatedMessage).Keys)
                            ' The MoveMessage flag moves the copy out, so it no longer sits in the
                            ' temporary folder when that folder is deleted.
                            TempFolder.thisFolder.CopyMessages(New MAPI33.ENTRYID() {NewMessageEntryID} _
                                                    , Nothing, TargetFolder.IUknown, IntPtr.Zero, Nothing, __MAPI33__INTERNALS__.MAPIFolder.FLAGS.MoveMessage)
                            ' Example: TargetFolder lists x and y before the move and x, y and z
                            ' after it, so z is returned. If no new ID appears, FirstOrDefault
                            ' gives Nothing.
                            NewMessageEntryID = TargetFolder.MessageList(CopyAsAssociatedMessage).Keys.FirstOrDefault(Function(id) Not IDsBeforeMove.Contains(id))
                        End If
                        ' Runs even when the copy failed, so the temporary folder does not remain.
                        ' Any properties returned were read from the copy before it was moved.
                        TargetFolder.DeleteSubFolder(TempFolderID)
                    End Try
                Finally
                    If TempFolder IsNot Nothing Then
                        TempFolder.Dispose()
                    End If
                End Try
                Return NewMessageEntryID
            End Function

            Public Function CopyMessageUsingCopyTo(ByVal TargetFolder As FolderClass, ByVal CopyAsAssociatedMessage As Boolean _
                                               , ByRef CopiedMessageProperties As MAPI33.MapiTypes.Value() _
                                               , ByVal ParamArray CopiedMessagePropertiesToReturn() As MAPI33.Tags) As MAPI33.ENTRYID

                ' Delegates with no property list to set one by one, so only CopyTo and the sync
                ' stamps fill the new message.
                Return Me.CopyMessageUsingCopyTo(Nothing, TargetFolder, CopyAsAssociatedMessage, CopiedMessageProperties, CopiedMessagePropertiesToReturn)

            End Function

#End Region 'Public Members

#Region " Public Functions For Copying Messages "
            ''' <summary>
            ''' Selects where FolderPath starts. None and TopOfInformationStore both start at the
            ''' IPM subtree and differ only in the Boolean passed to FullPath; FullPath starts at
            ''' the non-IPM subtree.
            ''' </summary>
            Public Enum PathIncludes
                None
                TopOfInformationStore
                FullPath
            End Enum

            ''' <summary>
            ''' Opens the parent folder from parentFolderEntryID for each call and disposes it
            ''' afterwards. Only the session and store constructors save that ID.
            ''' </summary>
            Public ReadOnly Property FolderPath(Optional ByVal Delimiter As String = "\" _
                                                    , Optional ByVal IncludeInPath As PathIncludes = PathIncludes.None) As String
                Get
                    Using ParentFolder As FolderClass = thatStore.FolderFromID(parentFolderEntryID)
                        Select Case IncludeInPath
                            Case PathIncludes.None
                                Return ParentFolder.FullPath(Delimiter, StoresClass.StoreClass.WellKnownFolders.IpmSubtree, False)
                            Case PathIncludes.TopOfInformationStore
                                Return ParentFolder.FullPath(Delimiter, StoresClass.StoreClass.WellKnownFolders.IpmSubtree, True)
                            Case PathIncludes.FullPath
                                Return ParentFolder.FullPath(Delimiter, StoresClass.StoreClass.WellKnownFolders.NonIpmSubtree, True)
                        End Select
                    End Using
                End Get
            End Property

            ''' <summary>
            ''' Delegates with no property list, so only CopyTo and the sync stamps change
            ''' ExistingMsg.
            ''' </summary>
            Public Function CopyMessageOntoExistingItem(ByVal ExistingMsg As MessageClass) As Boolean
                Return CopyMessageOntoExistingItem(Nothing, ExistingMsg)
            End Function

#Region " Common Properties Used With Item Level Synchronization Tracking "
            ''' <summary>
            ''' Cached for the lifetime of this message object after the first registry read.
            ''' </summary>
            Private _itemSyncDateTimeBufferDelta As Integer?

            ''' <summary>
            ''' Seconds added to PR_LAST_MODIFICATION_TIME to form the buffered sync dates. The
            ''' value is read from a current-user registry key that CreateSubKey creates if needed,
            ''' defaulting to 1, and written back so the setting becomes visible and editable there.
            ''' </summary>
            Public ReadOnly Property ItemSyncDateTimeBufferDelta() As Integer
                Get
                    If Not _itemSyncDateTimeBufferDelta.HasValue Then
                        Using SettingsKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\MAPI\ItemSync")
                            _itemSyncDateTimeBufferDelta = CInt(SettingsKey.GetValue("ItemSyncDateTimeBufferDelta", 1))
                            SettingsKey.SetValue("ItemSyncDateTimeBufferDelta", _itemSyncDateTimeBufferDelta.Value)
                        End Using
                    End If
                    Return _itemSyncDateTimeBufferDelta.Value
                End Get
            End Property

#End Region


            ''' <summary>
            ''' Copies this message's properties onto an existing message rather than creating one.
            ''' CopyTo writes into ExistingMsg while skipping a shared exclusion list and the tags
            ''' in PropsToCopyUsingGetSet. Those tags are then written one by one, and sync tags are
            ''' stamped on both sides when tracking is on. It returns True on success; otherwise it
            ''' stores an exception through SetLastException and returns False.
            ''' </summary>
            Public Function CopyMessageOntoExistingItem(ByVal PropsToCopyUsingGetSet As List(Of MAPI33.MapiTypes.Value) _
                                                           , ByVal ExistingMsg As MessageClass) As Boolean

                Dim thisOrgID As Guid
                Dim syncPeerMessageTag As UInt32
                Dim syncFolderTag As UInt32
                Dim syncMessageTag As UInt32
                Dim syncModifiedDateTag As UInt32
                Dim syncBufferedDateTag As UInt32
                Dim peerSyncPeerMessageTag As UInt32
                Dim peerSyncFolderTag As UInt32
                Dim peerSyncMessageTag As UInt32
                Dim peerSyncModifiedDateTag As UInt32

                SetLastException(Nothing)

                Try

                    ' SourceMessage is the message receiving the copy: it is ExistingMsg, and
                    ' CopyTo writes from Me into it.
                    Dim SourceMessage As MessageClass = ExistingMsg
                    Dim commonExcludedTags As New List(Of MAPI33.Tags)


                    ' Identity, size, sender, recipient and timing tags are kept out of the copy
                    ' so the target keeps its own values for them.
                    commonExcludedTags.AddRange(New MAPI33.Tags() {Tags.PR_ENTRYID, Tags.PR_SEARCH_KEY _
                                                                        , Tags.PR_RECORD_KEY, Tags.PR_MAPPING_SIGNATURE _
                                                                        , Tags.PR_INTERNET_CPID, Tags.PR_CHANGE_KEY _
                                                                        , Tags.PR_MESSAGE_SIZE, Tags.PR_MESSAGE_SIZE_EXTENDED _
                                                                        , Tags.PR_ASSOCIATED_SIZE, Tags.PR_ADDITIONAL_REN_ENTRYIDS _
                                                                        , Tags.PR_ADDITIONAL_REN_ENTRYIDS_EX, Tags.PR_PARENT_ENTRYID _
                                                                        , Tags.PR_STORE_ENTRYID, Tags.PR_STORE_RECORD_KEY _
                                                                        , Tags.PR_OBJECT_TYPE _
                                                                        , Tags.PR_TRUST_SENDER, Tags.PR_SENT_REPRESENTING_ENTRYID _
                                                                        , Tags.PR_SENT_REPRESENTING_SEARCH_KEY, Tags.PR_SENT_REPRESENTING_ADDRTYPE_W _
                                                                        , Tags.PR_SENT_REPRESENTING_EMAIL_ADDRESS_W, Tags.PR_SENT_REPRESENTING_NAME_W _
                                                                        , Tags.PR_SENDER_ENTRYID, Tags.PR_SENDER_SEARCH_KEY _
                                                                        , Tags.PR_SENDER_ADDRTYPE_W, Tags.PR_SENDER_EMAIL_ADDRESS_W _
                                                                        , Tags.PR_SENDER_NAME_W, Tags.PR_CREATION_TIME _
                                                                        , Tags.PR_LAST_MODIFICATION_TIME, Tags.PR_MESSAGE_FLAGS _
                                                                        , Tags.PR_IMPORTANCE, Tags.PR_PRIORITY, Tags.PR_SENT_REPRESENTING_ENTRYID _
                                                                        , Tags.PR_RECEIVED_BY_ENTRYID, Tags.PR_RECEIVED_BY_SEARCH_KEY _
                                                                        , Tags.PR_RECEIVED_BY_ADDRTYPE_W, Tags.PR_RECEIVED_BY_EMAIL_ADDRESS_W _
                                                                        , Tags.PR_RECEIVED_BY_NAME_W, Tags.PR_RCVD_REPRESENTING_ENTRYID _
                                                                        , Tags.PR_RCVD_REPRESENTING_SEARCH_KEY, Tags.PR_RCVD_REPRESENTING_ADDRTYPE_W _
                                                                        , Tags.PR_RCVD_REPRESENTING_EMAIL_ADDRESS_W, Tags.PR_RCVD_REPRESENTING_NAME_W _
                                                                        , Tags.PR_MESSAGE_DELIVERY_TIME, Tags.PR_MESSAGE_RECIPIENT_COUNT _
                                                                        , Tags.PR_MESSAGE_ATTACHMENT_COUNT _
                                                                        , Tags.PR_CONTENT_CORRELATOR, Tags.PR_INSTANCE_KEY _
                                                                        , Tags.PR_LEGACY_EXCHANGE_DN _
                                                                        , Tags.PR_SEARCH_KEY _
                                                                        , Tags.PR_LONGTERM_ENTRYID_FROM_TABLE})

                    ' Sync tags are resolved in this message's folder. The peer-message tag and
                    ' the buffered-date tag are keyed by the target session's OrgID; the folder,
                    ' message and modified-date tags use a fixed property set.
                    If Me.thatStore.UseItemLevelSyncTracking Then
                        thisOrgID = Me.thatStore.Session.OrgID
                        Dim targetOrgID As Guid = ExistingMsg.thatFolder.thatStore.Session.OrgID

                        ' &H14 = PT_I8, &H40 = PT_SYSTIME
                        syncPeerMessageTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(targetOrgID, 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                        syncFolderTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 235471106, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                        syncMessageTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                        syncModifiedDateTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 805830720, MAPI33.TagTypes.SysTime), True) Or &H40UI
                        syncBufferedDateTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(targetOrgID, 1722351680, MAPI33.TagTypes.SysTime), True) Or &H40UI

                        ' Excluding this side's sync tags stops CopyTo from carrying this
                        ' message's tracking values onto the peer; fresh values are written after
                        ' the copy.
                        commonExcludedTags.AddRange(New MAPI33.Tags() {CType(syncPeerMessageTag, MAPI33.Tags) _
                                                                       , CType(syncMessageTag, MAPI33.Tags) _
                                                                       , CType(syncFolderTag, MAPI33.Tags) _
                                                                       , CType(syncModifiedDateTag, MAPI33.Tags) _
                                                                       , CType(syncBufferedDateTag, MAPI33.Tags)})

                        ' The peer's tags are resolved in ExistingMsg's folder, with this
                        ' session's OrgID for the peer-message tag, mirroring the tags above.
                        peerSyncPeerMessageTag = ExistingMsg.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(thisOrgID, 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                        peerSyncFolderTag = ExistingMsg.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 235471106, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                        peerSyncMessageTag = ExistingMsg.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                        peerSyncModifiedDateTag = ExistingMsg.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 805830720, MAPI33.TagTypes.SysTime), True) Or &H40UI
                    End If

                    ' Walks backward so RemoveAt does not shift entries not yet visited. Tags
                    ' already excluded are dropped from the list, and the rest are added to the
                    ' exclusion list so CopyTo skips them for the loop below. Example: [A,
                    ' PR_ENTRYID, B] becomes [A, B], and A and B are then excluded from CopyTo.
                    If PropsToCopyUsingGetSet IsNot Nothing AndAlso PropsToCopyUsingGetSet.Count <> 0 Then
                        Dim tagLength As Integer = PropsToCopyUsingGetSet.Count - 1
                        For i As Integer = tagLength To 0 Step -1
                            If commonExcludedTags.Contains(PropsToCopyUsingGetSet(i).PropTag) Then
                                PropsToCopyUsingGetSet.RemoveAt(i)
                            Else
                                commonExcludedTags.Add(PropsToCopyUsingGetSet(i).PropTag)
                            End If
                        Next
                    End If

                    Dim problems As MAPI33.SPropProblem()
                    ' The exclusion list is the second argument, and ExistingMsg's IUnknown is the
                    ' destination, with flags 0.
                    Dim retInt32 As MAPI33.Error = Me.thisMessage.CopyTo(Nothing, commonExcludedTags.ToArray, IntPtr.Zero, Nothing, MAPI33.IMessage.IID, SourceMessage.IUnknown, 0, problems)

                    ' On InvalidParameter, the property-list tags are taken back out of the
                    ' exclusion list (List.Remove drops one occurrence each) and CopyTo runs once
                    ' more. A Nothing list leaves the first result in place.
                    If retInt32 = MAPI33.Error.InvalidParameter Then
                        If PropsToCopyUsingGetSet IsNot Nothing Then
                            For Each CurTag As MAPI33.MapiTypes.Value In PropsToCopyUsingGetSet
                                If commonExcludedTags.Contains(CurTag.PropTag) Then commonExcludedTags.Remove(CurTag.PropTag)
                            Next
                            'First Time:  These are not yet present.  Second time, Copy them...
                            retInt32 = Me.thisMessage.CopyTo(Nothing _
                                                    , commonExcludedTags.ToArray, IntPtr.Zero, Nothing, MAPI33.IMessage.IID, SourceMessage.IUnknown, 0, problems)
                        End If
                    End If

                    If retInt32 = MAPI33.Error.Success Then

                        If Me.thatStore.UseItemLevelSyncTracking Then
                            ' Stamps this message with the peer's message counter, its own folder
                            ' and message counters and its modification time, then saves.
                            Me.AddProperty(Utility.GetGlobalCounterFromMessageID(SourceMessage.EntryID(True)), CType(syncPeerMessageTag, MAPI33.Tags))
                            Me.AddProperty(Utility.GetGlobalCounterFromFolderID(Me.thatFolder.EntryID), CType(syncFolderTag, MAPI33.Tags))
                            Me.AddProperty(Utility.GetGlobalCounterFromMessageID(Me.EntryID(True)), CType(syncMessageTag, MAPI33.Tags))
                            Me.AddProperty(Me.[Property](DateTags.PR_LAST_MODIFICATION_TIME), CType(syncModifiedDateTag, MAPI33.Tags))
                            ' Saving between the two stamps makes the buffered date use the
                            ' modification time read back after this save, plus the delta.
                            ' Example: a delta of 1 and a time of 10:00:00 store 10:00:01.
                            Me.SaveChanges()

                            Me.AddProperty(Me.[Property](DateTags.PR_LAST_MODIFICATION_TIME).AddSeconds(ItemSyncDateTimeBufferDelta), CType(syncBufferedDateTag, MAPI33.Tags))
                            Me.SaveChanges()

                            ' The peer's time is read before its own stamps are added, and stored
                            ' as the peer's modified-date value.
                            Dim SourceModifiedDate As Date = SourceMessage.[Property](DateTags.PR_LAST_MODIFICATION_TIME)

                            SourceMessage.AddProperty(Utility.GetGlobalCounterFromMessageID(Me.EntryID(True)), CType(peerSyncPeerMessageTag, MAPI33.Tags))
                            SourceMessage.AddProperty(Utility.GetGlobalCounterFromFolderID(ExistingMsg.thatFolder.EntryID), CType(peerSyncFolderTag, MAPI33.Tags))
                            SourceMessage.AddProperty(Utility.GetGlobalCounterFromMessageID(SourceMessage.EntryID(True)), CType(peerSyncMessageTag, MAPI33.Tags))
                            SourceMessage.AddProperty(SourceModifiedDate, CType(peerSyncModifiedDateTag, MAPI33.Tags))
                        End If

                        Dim peerSyncBufferedDateTag As UInt32

                        If PropsToCopyUsingGetSet IsNot Nothing AndAlso PropsToCopyUsingGetSet.Count <> 0 Then
                            For Each currentProp As MAPI33.MapiTypes.Value In PropsToCopyUsingGetSet
                                Try
                                    ' Tests whether the property ID, the high word, falls in the
                                    ' named-property range 0x8000 to 0xFFFE. Example: 0x8005001E
                                    ' has ID 0x8005 and takes the named path; 0x0037001F takes the
                                    ' other one.
                                    If (currentProp.PropTag And &HFFFF0000) >= &H80000000L AndAlso Not (currentProp.PropTag And &HFFFF0000) > &HFFFE0000L Then
                                        ' A MapiError entry means the value was not returned in
                                        ' the list, so the StringTags member with the same ID is
                                        ' read from Me and its value is written instead.
                                        If TypeOf currentProp Is MAPI33.MapiTypes.MapiError Then
                                            Dim testTag As MAPI33.Tags = currentProp.PropTag
                                            For Each curEnumItem As StringTags In [Enum].GetValues(GetType(StringTags))
                                                If (CUInt(curEnumItem) And &HFFFF0000UI) = (CUInt(testTag) And &HFFFF0000UI) Then
                                                    testTag = CType(CUInt(curEnumItem), MAPI33.Tags)
                                                    Exit For
                                                End If
                                            Next
                                            Dim testValue As PropertiesClass.PropertyClass = Me.[Property](testTag, False)
                                            ' The named ID is looked up on Me and its type taken
                                            ' from the list's tag. AddProperty with a MAPINAMEID
                                            ' places it in SourceMessage's own named-property
                                            ' mapping.
                                            Dim NamedPropID As MAPI33.MAPINAMEID = Me.GetNamedProp(currentProp.PropTag)
                                            NamedPropID.type = CType(currentProp.PropTag And &HFFFF, MAPI33.TagTypes)
                                            ' PT_STRING8 (0x1E) is raised to PT_UNICODE (0x1F), so
                                            ' 0x8005001E is written as type 0x1F.
                                            If (currentProp.PropTag And &HFF) = &H1E Then NamedPropID.type += 1

                                            SourceMessage.AddProperty(testValue.Value, NamedPropID)
                                        Else
                                            Dim NamedPropID As MAPI33.MAPINAMEID = Me.GetNamedProp(currentProp.PropTag)
                                            NamedPropID.type = CType(currentProp.PropTag And &HFFFF, MAPI33.TagTypes)
                                            If (currentProp.PropTag And &HFF) = &H1E Then NamedPropID.type += 1

                                            SourceMessage.AddProperty(CObj(currentProp).value, NamedPropID)
                                        End If
                                        'Valid PropType
                                    Else
                                        If TypeOf currentProp Is MAPI33.MapiTypes.MapiError Then
                                            Dim testTag As MAPI33.Tags = currentProp.PropTag
                                            Dim testLower As MAPI33.Tags = currentProp.PropTag
                                            For Each curEnumItem As StringTags In [Enum].GetValues(GetType(StringTags))
                                                If (CUInt(curEnumItem) And &HFFFF0000UI) = (CUInt(testLower) And &HFFFF0000UI) Then
                                                    testLower = CType(CUInt(curEnumItem), MAPI33.Tags)
                                                    Exit For
                                                End If
                                            Next
                                            Dim testValue As PropertiesClass.PropertyClass = Me.[Property](testLower, False)
                                            ' Same string-type raise for ordinary tags; for
                                            ' example, 0x0037001E becomes 0x0037001F.
                                            If (testTag And &HFF) = &H1E Then testTag += 1
                                            SourceMessage.AddProperty(testValue.Value, testTag)
                                        Else
                                            Dim testTag As MAPI33.Tags = currentProp.PropTag
                                            If (testTag And &HFF) = &H1E Then testTag += 1
                                            SourceMessage.AddProperty(CObj(currentProp).value, testTag)
                                        End If

                                    End If
                                Catch ex As Exception
                                    ' Logging happens only when copyto.log already exists in the
                                    ' application folder, so creating that file turns it on.
                                    ' Failures are otherwise skipped per property.
                                    If File.Exists(My.Application.Info.DirectoryPath & "\copyto.log") Then
                                        File.AppendAllText(My.Application.Info.DirectoryPath & "\copyto.log" _
                                                           , Now.ToString("s") & ":: " _
                                                           & Process.GetCurrentProcess.ProcessName _
                                                           & " - Current Method: MessageClass.CopyMessageUsingCopyTo: Property: " _
                                                           & currentProp.PropTag.ToString & " [" & CUInt(currentProp.PropTag).ToString("X8") & "]" & vbCrLf _
                                                           & vbTab & ex.Message & vbCrLf _
                                                           & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                                    End If
                                End Try
                            Next

                        End If

                        ' One save covers all the per-property writes and the peer's sync stamps
                        ' above.
                        SourceMessage.SaveChanges()

                        If Me.thatStore.UseItemLevelSyncTracking Then
                            ' The peer's buffered date is computed after that save, from its
                            ' resulting modification time plus the delta, then saved again.
                            peerSyncBufferedDateTag = ExistingMsg.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(thisOrgID, 1722351680, MAPI33.TagTypes.SysTime), True) Or &H40UI
                            SourceMessage.AddProperty(SourceMessage.[Property](DateTags.PR_LAST_MODIFICATION_TIME).AddSeconds(ItemSyncDateTimeBufferDelta), CType(peerSyncBufferedDateTag, MAPI33.Tags))
                            SourceMessage.SaveChanges()

                        End If

                        Return True
                    End If

                    ' Reached only when CopyTo did not succeed. The function returns False, and
                    ' the error name and hexadecimal code go into the stored exception.
                    SetLastException(New MapiException("Method - CopyMessageOntoExistingItem - failed to copy the message to the target folder: " & [Enum].GetName(GetType(MAPI33.Error), retInt32) & " [" & retInt32.ToString("X") & "]", CType(retInt32, UInt32)))

                Catch ex As Exception
                    SetLastException(ex)
                End Try
            End Function


            ''' <summary>
            ''' Creates a new message in TargetFolder and fills it with CopyTo, skipping a shared
            ''' exclusion list and the PropsToCopyUsingGetSet tags, which are then copied one by
            ''' one. Sync stamps go on both sides, optional registry-controlled extras are added,
            ''' and the copy's ID and requested properties are returned. On failure, the half-built
            ''' copy is deleted, the exception is stored and Nothing is returned.
            ''' </summary>
            Public Function CopyMessageUsingCopyTo(ByVal PropsToCopyUsingGetSet As List(Of MAPI33.MapiTypes.Value) _
                                                   , ByVal TargetFolder As FolderClass, ByVal CopyAsAssociatedMessage As Boolean _
                                                   , ByRef CopiedMessageProperties As MAPI33.MapiTypes.Value() _
                                                   , ByVal ParamArray CopiedMessagePropertiesToReturn() As MAPI33.Tags) As MAPI33.ENTRYID
                Dim OriginalEntryID As MAPI33.ENTRYID = Nothing
                Dim thisOrgID As Guid
                Dim syncPeerMessageTag As UInt32
                Dim syncFolderTag As UInt32
                Dim syncMessageTag As UInt32
                Dim syncModifiedDateTag As UInt32
                Dim syncBufferedDateTag As UInt32
                Dim peerSyncModifiedDateTag As UInt32
                Dim peerSyncMessageTag As UInt32
                Dim peerSyncFolderTag As UInt32
                Dim peerSyncPeerMessageTag As UInt32
                Dim syncSessionTag As UInt32
                Dim peerSyncSessionTag As UInt32
                Dim resultCode As MAPI33.Error

                SetLastException(Nothing)

                Try
                    ' The new message gets this message's PR_MESSAGE_FLAGS at creation, because
                    ' that tag is in the exclusion list and CopyTo will not carry it.
                    Using CopiedMessage As MessageClass = TargetFolder.NewMessage(CopyAsAssociatedMessage _
                                                                , CType(Me.[Property](Int32Tags.PR_MESSAGE_FLAGS), MAPI33.WellKnownValues.PR_MESSAGE_FLAGS))
                        ' Kept so the outer Catch can delete the new message if anything after its
                        ' creation throws.
                        OriginalEntryID = CopiedMessage.EntryID(True)

                        Dim commonExcludedTags As New List(Of MAPI33.Tags)


                        commonExcludedTags.AddRange(New MAPI33.Tags() {Tags.PR_ENTRYID, Tags.PR_SEARCH_KEY _
                                                                        , Tags.PR_RECORD_KEY, Tags.PR_MAPPING_SIGNATURE _
                                                                        , Tags.PR_INTERNET_CPID, Tags.PR_CHANGE_KEY _
                                                                        , Tags.PR_MESSAGE_SIZE, Tags.PR_MESSAGE_SIZE_EXTENDED _
                                                                        , Tags.PR_ASSOCIATED_SIZE, Tags.PR_ADDITIONAL_REN_ENTRYIDS _
                                                                        , Tags.PR_ADDITIONAL_REN_ENTRYIDS_EX, Tags.PR_PARENT_ENTRYID _
                                                                        , Tags.PR_STORE_ENTRYID, Tags.PR_STORE_RECORD_KEY _
                                                                        , Tags.PR_OBJECT_TYPE _
                                                                        , Tags.PR_ICON, Tags.PR_TRUST_SENDER, Tags.PR_SENT_REPRESENTING_ENTRYID _
                                                                        , Tags.PR_SENT_REPRESENTING_SEARCH_KEY, Tags.PR_SENT_REPRESENTING_ADDRTYPE_W _
                                                                        , Tags.PR_SENT_REPRESENTING_EMAIL_ADDRESS_W, Tags.PR_SENT_REPRESENTING_NAME_W _
                                                                        , Tags.PR_SENDER_ENTRYID, Tags.PR_SENDER_SEARCH_KEY _
                                                                        , Tags.PR_SENDER_ADDRTYPE_W, Tags.PR_SENDER_EMAIL_ADDRESS_W _
                                                                        , Tags.PR_SENDER_NAME_W, Tags.PR_CREATION_TIME _
                                                                        , Tags.PR_HEADER_FOLDER_ENTRYID _
                                                                        , Tags.PR_LAST_MODIFICATION_TIME, Tags.PR_MESSAGE_FLAGS _
                                                                        , Tags.PR_IMPORTANCE, Tags.PR_PRIORITY, Tags.PR_SENT_REPRESENTING_ENTRYID _
                                                                        , Tags.PR_RECEIVED_BY_ENTRYID, Tags.PR_RECEIVED_BY_SEARCH_KEY _
                                                                        , Tags.PR_RECEIVED_BY_ADDRTYPE_W, Tags.PR_RECEIVED_BY_EMAIL_ADDRESS_W _
                                                                        , Tags.PR_RECEIVED_BY_NAME_W, Tags.PR_RCVD_REPRESENTING_ENTRYID _
                                                                        , Tags.PR_RCVD_REPRESENTING_SEARCH_KEY, Tags.PR_RCVD_REPRESENTING_ADDRTYPE_W _
                                                                        , Tags.PR_RCVD_REPRESENTING_EMAIL_ADDRESS_W, Tags.PR_RCVD_REPRESENTING_NAME_W _
                                                                        , Tags.PR_MESSAGE_DELIVERY_TIME, Tags.PR_MESSAGE_RECIPIENT_COUNT _
                                                                        , Tags.PR_MESSAGE_ATTACHMENT_COUNT _
                                                                        , Tags.PR_INTERNET_ARTICLE_NUMBER _
                                                                        , Tags.PR_CONTENT_CORRELATOR, Tags.PR_CHANGE_NUMBER _
                                                                        , Tags.PR_INSTANCE_KEY, Tags.PR_ADDRESS_BOOK_ENTRYID _
                                                                        , Tags.PR_ADDRESS_BOOK_ENTRYID, Tags.PR_ADDRESS_BOOK_ENTRYID _
                                                                        , Tags.PR_SEARCH_KEY, Tags.PR_SEARCH_KEY _
                                                                        , Tags.PR_PROVIDER_SUBMIT_TIME, Tags.PR_PROVIDER_SUBMIT_TIME})

                        If Me.thatStore.UseItemLevelSyncTracking Then
                            thisOrgID = Me.thatStore.Session.OrgID
                            Dim targetOrgID As Guid = TargetFolder.thatStore.Session.OrgID

                            ' &H14 = PT_I8, &H40 = PT_SYSTIME, &H48 = PT_CLSID
                            syncPeerMessageTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(targetOrgID, 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                            syncFolderTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 235471106, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                            syncMessageTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                            syncModifiedDateTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 805830720, MAPI33.TagTypes.SysTime), True) Or &H40UI
                            syncBufferedDateTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(targetOrgID, 1722351680, MAPI33.TagTypes.SysTime), True) Or &H40UI
                            ' Extra session tag of type &H48 that the CopyOnto variant does not
                            ' stamp. It is excluded here and written on both messages after the
                            ' copy.
                            syncSessionTag = Me.thatFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(targetOrgID, 524318, CType(&H48, MAPI33.TagTypes)), True) Or &H48UI

                            commonExcludedTags.AddRange(New MAPI33.Tags() {CType(syncPeerMessageTag, MAPI33.Tags) _
                                                                           , CType(syncMessageTag, MAPI33.Tags) _
                                                                           , CType(syncFolderTag, MAPI33.Tags) _
                                                                           , CType(syncModifiedDateTag, MAPI33.Tags) _
                                                                           , CType(syncBufferedDateTag, MAPI33.Tags) _
                                                                           , CType(syncSessionTag, MAPI33.Tags)})

                            peerSyncSessionTag = TargetFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(thisOrgID, 524318, CType(&H48, MAPI33.TagTypes)), True) Or &H48UI
                            peerSyncPeerMessageTag = TargetFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(thisOrgID, 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                            peerSyncFolderTag = TargetFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 235471106, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                            peerSyncMessageTag = TargetFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 268370178, CType(&H14, MAPI33.TagTypes)), True) Or &H14UI
                            peerSyncModifiedDateTag = TargetFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(New Guid(1, 0S, 0S, New Byte() {1, 0, 0, 1, 0, 0, 1, 1}), 805830720, MAPI33.TagTypes.SysTime), True) Or &H40UI
                        End If

                        ' Marks where the fixed and sync exclusions end, so the per-property loop
                        ' can tell them apart from tags added below for the property list.
                        Dim CommonExcludedTagLastIndex As Int32 = commonExcludedTags.Count - 1
                        If PropsToCopyUsingGetSet IsNot Nothing AndAlso PropsToCopyUsingGetSet.Count <> 0 Then
                            Dim tagLength As Integer = PropsToCopyUsingGetSet.Count - 1
                            For i As Integer = tagLength To 0 Step -1
                                If commonExcludedTags.Contains(PropsToCopyUsingGetSet(i).PropTag) Then
                                    PropsToCopyUsingGetSet.RemoveAt(i)
                                Else
                                    commonExcludedTags.Add(PropsToCopyUsingGetSet(i).PropTag)
                                End If
                            Next
                        Else

                        End If

                        Dim problems As MAPI33.SPropProblem()
                        Dim CopyTo_FLAGS As __MAPI33__INTERNALS__.MAPIProp.FLAGS = 0

                        ' Flags 0; the new message's IUnknown is the destination.
                        resultCode = Me.thisMessage.CopyTo(Nothing, commonExcludedTags.ToArray, IntPtr.Zero, Nothing, MAPI33.IMessage.IID, CopiedMessage.IUnknown, CopyTo_FLAGS, problems)

                        If resultCode = MAPI33.Error.InvalidParameter Then

                            If PropsToCopyUsingGetSet IsNot Nothing Then
                                For Each CurTag As MAPI33.MapiTypes.Value In PropsToCopyUsingGetSet
                                    If commonExcludedTags.Contains(CurTag.PropTag) Then commonExcludedTags.Remove(CurTag.PropTag)
                                Next
                                'First Time:  These are not yet present.  Second time, Copy them...
                                resultCode = Me.thisMessage.CopyTo(Nothing _
                                              , commonExcludedTags.ToArray, IntPtr.Zero, Nothing, MAPI33.IMessage.IID, CopiedMessage.IUnknown, CopyTo_FLAGS, problems)
                            End If
                        End If

                        If resultCode = MAPI33.Error.Success Then

                            If Me.thatStore.UseItemLevelSyncTracking Then
                                ' Stamps this message with the folder's sync session ID, the
                                ' copy's and its own counters and its modification time, then
                                ' saves. The buffered date is added after that save, as in
                                ' CopyMessageOntoExistingItem.
                                Me.AddProperty(Me.thatFolder.SyncTrackingSessionID, CType(syncSessionTag, MAPI33.Tags))
                                Me.AddProperty(Utility.GetGlobalCounterFromMessageID(CopiedMessage.EntryID(True)), CType(syncPeerMessageTag, MAPI33.Tags))
                                Me.AddProperty(Utility.GetGlobalCounterFromFolderID(Me.thatFolder.EntryID), CType(syncFolderTag, MAPI33.Tags))
                                Me.AddProperty(Utility.GetGlobalCounterFromMessageID(Me.EntryID(True)), CType(syncMessageTag, MAPI33.Tags))

                                Me.AddProperty(Me.[Property](DateTags.PR_LAST_MODIFICATION_TIME), CType(syncModifiedDateTag, MAPI33.Tags))
                                Me.SaveChanges()

                                Me.AddProperty(Me.[Property](DateTags.PR_LAST_MODIFICATION_TIME).AddSeconds(ItemSyncDateTimeBufferDelta), CType(syncBufferedDateTag, MAPI33.Tags))
                                Me.SaveChanges()

                                ' The copy's modification time is read before its sync stamps are
                                ' written and stored as its peer modified date.
                                Dim CopiedModifiedDate As Date = CopiedMessage.[Property](DateTags.PR_LAST_MODIFICATION_TIME)
                                CopiedMessage.AddProperty(Utility.GetGlobalCounterFromMessageID(Me.EntryID(True)), CType(peerSyncPeerMessageTag, MAPI33.Tags))
                                CopiedMessage.AddProperty(Utility.GetGlobalCounterFromFolderID(TargetFolder.EntryID), CType(peerSyncFolderTag, MAPI33.Tags))
                                CopiedMessage.AddProperty(Utility.GetGlobalCounterFromMessageID(CopiedMessage.EntryID(True)), CType(peerSyncMessageTag, MAPI33.Tags))
                                CopiedMessage.AddProperty(CopiedModifiedDate, CType(peerSyncModifiedDateTag, MAPI33.Tags))
                                CopiedMessage.AddProperty(Me.thatFolder.SyncTrackingSessionID, CType(peerSyncSessionTag, MAPI33.Tags))
                            End If

                            Dim _PR_LAST_MODIFICATION_TIME_Flag As Boolean
                            ' Optional behaviour set under a current-user registry key: when
                            ' enabled, this message's modification time is also written to an
                            ' extra tag on the copy.
                            Using CumulativeRegistryKeys As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\MAPI\MessageCopy\Options")
                                _PR_LAST_MODIFICATION_TIME_Flag = CBool(CumulativeRegistryKeys.GetValue("CopyModifiedDateToAdditionalProp", False))
                                If _PR_LAST_MODIFICATION_TIME_Flag Then
                                    Dim PS_PRIVATE_PR_LAST_MODIFICATION_TIME As Integer = CInt(CumulativeRegistryKeys.GetValue("ModifiedDateAdditionalProp", 1835072))

                                    ' The tag is used only when its low byte is &H40, the
                                    ' PT_SYSTIME type, and is then written back so it appears in
                                    ' the registry. Any other value is neither used nor stored.
                                    If (PS_PRIVATE_PR_LAST_MODIFICATION_TIME And &HFF) = &H40 Then
                                        CumulativeRegistryKeys.SetValue("ModifiedDateAdditionalProp", PS_PRIVATE_PR_LAST_MODIFICATION_TIME, Microsoft.Win32.RegistryValueKind.DWord)
                                        CopiedMessage.AddProperty(Me.[Property](DateTags.PR_LAST_MODIFICATION_TIME), CType(PS_PRIVATE_PR_LAST_MODIFICATION_TIME, MAPI33.Tags))
                                    End If
                                End If
                                ' CInt(True) is -1 in VB, so Math.Abs stores 1 for enabled and 0
                                ' for disabled, keeping the flag readable as a DWORD.
                                CumulativeRegistryKeys.SetValue("CopyModifiedDateToAdditionalProp", Math.Abs(CInt(_PR_LAST_MODIFICATION_TIME_Flag)), Microsoft.Win32.RegistryValueKind.DWord)
                            End Using


                            If PropsToCopyUsingGetSet IsNot Nothing AndAlso PropsToCopyUsingGetSet.Count <> 0 Then
                                ' Property-list refreshes stay suspended during the many single
                                ' writes. Each write has its own Try, so the flag is restored
                                ' after the loop.
                                CopiedMessage.PropListUpdatingSuspended = True
                                For Each currentProp As MAPI33.MapiTypes.Value In PropsToCopyUsingGetSet
                                    ' Tags at or before CommonExcludedTagLastIndex come from the
                                    ' fixed or sync lists and are never written here; only tags
                                    ' added from the property list pass.
                                    If commonExcludedTags.Contains(currentProp.PropTag) AndAlso commonExcludedTags.IndexOf(currentProp.PropTag) <= CommonExcludedTagLastIndex Then
                                    Else
                                        Try
                                            If (currentProp.PropTag And &HFFFF0000) >= &H80000000L AndAlso Not (currentProp.PropTag And &HFFFF0000) > &HFFFE0000L Then
                                                If TypeOf currentProp Is MAPI33.MapiTypes.MapiError Then
                                                    ' Only NotEnoughMemory and NotEnoughDisk errors are
                                                    ' retried through the StringTags lookup; other
                                                    ' MapiError entries are skipped for this property.
                                                    If CType(currentProp, MAPI33.MapiTypes.MapiError).Value = MAPI33.Error.NotEnoughMemory _
                                                        OrElse CType(currentProp, MAPI33.MapiTypes.MapiError).Value = MAPI33.Error.NotEnoughDisk Then

                                                        ' This log line is written only while the
                                                        ' application domain holds a Boolean under that data
                                                        ' name.
                                                        If TypeOf AppDomain.CurrentDomain.GetData("CopyTo-NotEnoughMemory") Is Boolean Then
                                                            File.AppendAllText(My.Application.Info.DirectoryPath & "\CopyTo-NotEnoughMemory.log" _
                                                                               , Now.ToString("s") & ":: " _
                                                                               & Process.GetCurrentProcess.ProcessName _
                                                                               & " - Current Method: MessageClass.CopyMessageUsingCopyTo encountered a 'NotEnoughMemory' result: " _
                                                                               & currentProp.PropTag.ToString & " [" & CUInt(currentProp.PropTag).ToString("X8") & "]" & vbCrLf)
                                                        End If

                                                        Dim testTag As MAPI33.Tags = currentProp.PropTag
                                                        For Each curEnumItem As StringTags In [Enum].GetValues(GetType(StringTags))
                                                            If (CUInt(curEnumItem) And &HFFFF0000UI) = (CUInt(testTag) And &HFFFF0000UI) Then
                                                                testTag = CType(CUInt(curEnumItem), MAPI33.Tags)
                                                                Exit For
                                                            End If
                                                        Next
                                                        Dim testValue As PropertiesClass.PropertyClass = Me.[Property](testTag, False)
                                                        Dim NamedPropID As MAPI33.MAPINAMEID = Me.GetNamedProp(currentProp.PropTag)
                                                        NamedPropID.type = CType(currentProp.PropTag And &HFFFF, MAPI33.TagTypes)
                                                        If (currentProp.PropTag And &HFF) = &H1E Then NamedPropID.type += 1

                                                        CopiedMessage.AddProperty(testValue.Value, NamedPropID)
                                                    End If
                                                ElseIf TypeOf currentProp Is PropertiesClass.MapiStreamRequired Then
                                                    ' Values that need a stream are copied byte for
                                                    ' byte. If the source stream is empty, a PT_STRING8
                                                    ' tag is retried as its Unicode form (+1); a Unicode
                                                    ' tag falls to its PT_STRING8 form (-1).
                                                    Using binReader As New IO.BinaryReader(MyBase.PropStream(currentProp.PropTag))
                                                        If binReader.BaseStream.Length > 0 Then
                                                            Using writeStream As MapiStream = CopiedMessage.PropStream(currentProp.PropTag)
                                                                writeStream.Write(binReader.ReadBytes(CInt(binReader.BaseStream.Length)), 0, CInt(binReader.BaseStream.Length))
                                                            End Using
                                                        ElseIf (currentProp.PropTag And &HFF) = &H1E Then
                                                            Using binReaderUnicode As New IO.BinaryReader(MyBase.PropStream(CType(currentProp.PropTag + 1, Tags)))
                                                                If binReaderUnicode.BaseStream.Length > 0 Then
                                                                    Using writeStream As MapiStream = CopiedMessage.PropStream(CType(currentProp.PropTag + 1, Tags))
                                                                        writeStream.Write(binReaderUnicode.ReadBytes(CInt(binReaderUnicode.BaseStream.Length)), 0, CInt(binReaderUnicode.BaseStream.Length))
                                                                    End Using
                                                                End If
                                                            End Using
                                                        ElseIf (currentProp.PropTag And &HFF) = &H1F Then
                                                            Using binReaderString8 As New IO.BinaryReader(MyBase.PropStream(CType(currentProp.PropTag - 1, Tags)))
                                                                Using writeStream As MapiStream = CopiedMessage.PropStream(CType(currentProp.PropTag - 1, Tags))
                                                                    writeStream.Write(binReaderString8.ReadBytes(CInt(binReaderString8.BaseStream.Length)), 0, CInt(binReaderString8.BaseStream.Length))
                                                                End Using
                                                            End Using
                                                        End If
                                                    End Using

                                                Else

                                                    ' Ordinary named values are copied through the named
                                                    ' ID found on Me, with PT_STRING8 raised to
                                                    ' PT_UNICODE as in the MapiError branch.
                                                    Dim NamedPropID As MAPI33.MAPINAMEID = Me.GetNamedProp(currentProp.PropTag)
                                                    NamedPropID.type = CType(currentProp.PropTag And &HFFFF, MAPI33.TagTypes)
                                                    If (currentProp.PropTag And &HFF) = &H1E Then NamedPropID.type += 1

                                                    CopiedMessage.AddProperty(CObj(currentProp).value, NamedPropID)
                                                End If
                                                'Valid PropType
                                            Else
                                                If TypeOf currentProp Is MAPI33.MapiTypes.MapiError Then

                                                    If CType(currentProp, MAPI33.MapiTypes.MapiError).Value = MAPI33.Error.NotEnoughMemory _
                                                        OrElse CType(currentProp, MAPI33.MapiTypes.MapiError).Value = MAPI33.Error.NotEnoughDisk Then

                                                        If TypeOf AppDomain.CurrentDomain.GetData("CopyTo-NotEnoughMemory") Is Boolean Then
                                                            File.AppendAllText(My.Application.Info.DirectoryPath & "\CopyTo-NotEnoughMemory.log" _
                                                                               , Now.ToString("s") & ":: " _
                                                                               & Process.GetCurrentProcess.ProcessName _
                                                                               & " - Current Method: MessageClass.CopyMessageUsingCopyTo encountered a 'NotEnoughMemory' result: " _
                                                                               & currentProp.PropTag.ToString & " [" & CUInt(currentProp.PropTag).ToString("X8") & "]" & vbCrLf)
                                                        End If

                                                        Dim testTag As MAPI33.Tags = currentProp.PropTag
                                                        Dim testLower As MAPI33.Tags = currentProp.PropTag
                                                        For Each curEnumItem As StringTags In [Enum].GetValues(GetType(StringTags))
                                                            If (CUInt(curEnumItem) And &HFFFF0000UI) = (CUInt(testLower) And &HFFFF0000UI) Then
                                                                testLower = CType(CUInt(curEnumItem), MAPI33.Tags)
                                                                Exit For
                                                            End If
                                                        Next
                                                        Dim testValue As PropertiesClass.PropertyClass = Me.[Property](testLower, False)
                                                        If (testTag And &HFF) = &H1E Then testTag += 1

                                                        CopiedMessage.AddProperty(testValue.Value, testTag)

                                                    End If

                                                ElseIf TypeOf currentProp Is PropertiesClass.MapiStreamRequired Then
                                                    Using binReader As New IO.BinaryReader(MyBase.PropStream(currentProp.PropTag))
                                                        If binReader.BaseStream.Length > 0 Then
                                                            Using writeStream As MapiStream = CopiedMessage.PropStream(currentProp.PropTag)
                                                                writeStream.Write(binReader.ReadBytes(CInt(binReader.BaseStream.Length)), 0, CInt(binReader.BaseStream.Length))
                                                            End Using
                                                        ElseIf (currentProp.PropTag And &HFF) = &H1E Then
                                                            Using binReaderUnicode As New IO.BinaryReader(MyBase.PropStream(CType(currentProp.PropTag + 1, Tags)))
                                                                If binReaderUnicode.BaseStream.Length > 0 Then
                                                                    Using writeStream As MapiStream = CopiedMessage.PropStream(CType(currentProp.PropTag + 1, Tags))
                                                                        writeStream.Write(binReaderUnicode.ReadBytes(CInt(binReaderUnicode.BaseStream.Length)), 0, CInt(binReaderUnicode.BaseStream.Length))
                                                                    End Using
                                                                End If
                                                            End Using
                                                        ElseIf (currentProp.PropTag And &HFF) = &H1F Then
                                                            Using binReaderString8 As New IO.BinaryReader(MyBase.PropStream(CType(currentProp.PropTag - 1, Tags)))
                                                                Using writeStream As MapiStream = CopiedMessage.PropStream(CType(currentProp.PropTag - 1, Tags))
                                                                    writeStream.Write(binReaderString8.ReadBytes(CInt(binReaderString8.BaseStream.Length)), 0, CInt(binReaderString8.BaseStream.Length))
                                                                End Using
                                                            End Using
                                                        End If
                                                    End Using

                                                Else
                                                    ' Ordinary tags outside the named range are written
                                                    ' with the same tag, PT_STRING8 being raised to
                                                    ' PT_UNICODE.
                                                    Dim testTag As MAPI33.Tags = currentProp.PropTag
                                                    If (testTag And &HFF) = &H1E Then testTag += 1
                                                    CopiedMessage.AddProperty(CObj(currentProp).value, testTag)
                                                End If

                                            End If
                                        Catch ex As Exception
                                            ' As in CopyMessageOntoExistingItem, failures are
                                            ' logged only when copyto.log already exists, and the
                                            ' property is skipped.
                                            If File.Exists(My.Application.Info.DirectoryPath & "\copyto.log") Then
                                                File.AppendAllText(My.Application.Info.DirectoryPath & "\copyto.log" _
                                                                   , Now.ToString("s") & ":: " _
                                                                   & Process.GetCurrentProcess.ProcessName _
                                                                   & " - Current Method: MessageClass.CopyMessageUsingCopyTo: Property: " _
                                                                   & currentProp.PropTag.ToString & " [" & CUInt(currentProp.PropTag).ToString("X8") & "]" & vbCrLf _
                                                                   & vbTab & ex.Message & vbCrLf _
                                                                   & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                                            End If
                                        End Try
                                    End If
                                Next
                                CopiedMessage.PropListUpdatingSuspended = False
                            End If

                            ' One save commits the copied, stamped and per-property values before
                            ' the buffered date is computed.
                            CopiedMessage.SaveChanges()

                            If Me.thatStore.UseItemLevelSyncTracking Then
                                'Update the modified date on the destination message...
                                Dim peerSyncBufferedDateTag As UInt32
                                ' The copy's buffered date uses its modification time after that
                                ' save plus the delta, then the copy is saved again.
                                peerSyncBufferedDateTag = TargetFolder.GetNamedPropID(New MAPI33.MAPINAMEIDInt(thisOrgID, 1722351680, MAPI33.TagTypes.SysTime), True) Or &H40UI
                                CopiedMessage.AddProperty(CopiedMessage.[Property](DateTags.PR_LAST_MODIFICATION_TIME).AddSeconds(ItemSyncDateTimeBufferDelta), CType(peerSyncBufferedDateTag, MAPI33.Tags))
                                CopiedMessage.SaveChanges()
                            End If

                            Try
                                ' Requested properties are read from the saved copy. A missing
                                ' tag, or one that throws, gives a value with a Nothing payload,
                                ' so the array keeps one entry per requested tag.
                                If CopiedMessagePropertiesToReturn IsNot Nothing AndAlso CopiedMessagePropertiesToReturn.Length > 0 Then
                                    Dim propertiesToCopy As New List(Of MAPI33.MapiTypes.Value)
                                    For Each currentProperty As MAPI33.Tags In CopiedMessagePropertiesToReturn
                                        Try
                                            If CopiedMessage.PropertyExists(currentProperty) Then
                                                propertiesToCopy.Add(CopiedMessage.[Property](currentProperty, False).MapiPropValue)
                                            Else
                                                propertiesToCopy.Add(MAPI33.MapiTypes.Value.Create(currentProperty, Nothing))
                                            End If
                                        Catch
                                            propertiesToCopy.Add(MAPI33.MapiTypes.Value.Create(currentProperty, Nothing))
                                        End Try
                                    Next
                                    CopiedMessageProperties = propertiesToCopy.ToArray
                                End If
                            Catch

                            End Try
                            Return CopiedMessage.EntryID(True)
                        Else
                            ' A failed CopyTo deletes the new message and stores an exception
                            ' carrying the error name and code; the function then returns Nothing.
                            TargetFolder.DeleteMessage(CopiedMessage.EntryID(True), True)
                            SetLastException(New MapiException("Method - CopyMessageUsingCopyTo - failed to copy the message to the target folder: " & [Enum].GetName(GetType(MAPI33.Error), resultCode) & " [" & resultCode.ToString("X") & "]", CType(resultCode, UInt32)))
                        End If

                    End Using

                Catch ex As Exception
                    ' Any exception after creation deletes the new message by its saved ID before
                    ' the exception is stored.
                    If OriginalEntryID IsNot Nothing Then TargetFolder.DeleteMessage(OriginalEntryID, True)
                    SetLastException(ex)
                End Try
            End Function


            ''' <summary>
            ''' Copies with CopyMessages, then reads TargetFolder's contents table, sorted ascending
            ''' by PR_SUBJECT_W, up to the first row whose entry ID the folder did not hold before
            ''' the copy. That row's entry ID and any requested columns are returned. Returns Nothing
            ''' when any step fails.
            ''' </summary>
            Public Function CopyMessage(ByVal TargetFolder As FolderClass, ByVal CopyAsAssociatedMessage As Boolean _
                                   , ByRef CopiedMessageProperties As MAPI33.MapiTypes.Value() _
                                   , ByVal ParamArray CopiedMessagePropertiesToReturn() As MAPI33.Tags) As MAPI33.ENTRYID
                ' AssociatedMessages makes CopyMessages treat the source as an associated message;
                ' 0 copies a normal one.
                Dim CopyFlags As __MAPI33__INTERNALS__.MAPIFolder.FLAGS

                If CopyAsAssociatedMessage Then
                    CopyFlags = __MAPI33__INTERNALS__.MAPIFolder.FLAGS.AssociatedMessages
                Else
                    CopyFlags = 0
                End If


                ' The target's contents table is used as it stands after
                ' BeginContentsTableSession. Any nonzero result here, or in a later step, ends the
                ' function with Nothing.
                Dim resultCode As MAPI33.Error = TargetFolder.BeginContentsTableSession()
                If resultCode = 0 Then

                    Dim theContentsTable As MAPI33.IMAPITable = TargetFolder.MapiContentsTable
                    ' Snapshot of every entry ID in the target before the copy; the row search
                    ' below skips these.
                    Dim IDsBeforeCopy As New HashSet(Of MAPI33.ENTRYID)(Utility.GetListFromTable(Of MAPI33.ENTRYID)(theContentsTable, MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE, Nothing, 200, Nothing))

                    Dim tagsList As New List(Of MAPI33.Tags)
                    tagsList.Add(MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE)
                    tagsList.Add(MAPI33.Tags.PR_SUBJECT_W)
                    If CopiedMessagePropertiesToReturn IsNot Nothing AndAlso _
                    CopiedMessagePropertiesToReturn.Length <> 0 Then
                        tagsList.AddRange(CopiedMessagePropertiesToReturn)
                    End If
                    ' Columns are the entry ID, the subject, then the requested tags, so requested
                    ' values start at column index 2.
                    resultCode = theContentsTable.SetColumns(tagsList.ToArray, 0)
                    If resultCode = 0 Then

                        Dim mySortOrderSet As New MAPI33.SortOrderSet(1)
                        mySortOrderSet.Segments(0) = New MAPI33.SortOrder
                        mySortOrderSet.Segments(0).Order = MAPI33.SortOrder.TYPE.Ascending
                        mySortOrderSet.Segments(0).Tag = MAPI33.Tags.PR_SUBJECT_W
                        resultCode = theContentsTable.SortTable(mySortOrderSet, 0)

                        If resultCode = 0 Then

                            ' Messages opened from a session or store have no folder, so the
                            ' parent folder is opened from its saved ID and marked for disposal in
                            ' Dispose.
                            If thatFolder Is Nothing Then
                                If parentFolderEntryID IsNot Nothing Then
                                    thatFolder = New FolderClass(thatStore, parentFolderEntryID, False)
                                    thatFolderNeedsDisposing = True
                                End If
                            End If

                            ' Copies by the cached _messageID, not by a fresh EntryID read, with
                            ' the session's window handle for any UI.
                            resultCode = thatFolder.thisFolder.CopyMessages(New MAPI33.ENTRYID() {Me._messageID}, Nothing _
                                                    , TargetFolder.IUknown, thatFolder.thatStore.thatSession.WindowHandle, Nothing, CopyFlags)

                            If resultCode = 0 Then


                                ' The table is moved back to its start and read row by row up to
                                ' the first row that was not in the folder before, the copy.
                                Dim seekResult As MAPI33.Error = theContentsTable.SeekRow(0, 0, Nothing)
                                If seekResult = 0 Then
                                    Dim CopiedMessageIDResult(0, 0) As MAPI33.MapiTypes.Value
                                    Do
                                        ' Reads one row at a time until a row is returned whose
                                        ' entry ID was not in the snapshot, or until the table is
                                        ' exhausted or an error occurs.
                                        seekResult = theContentsTable.QueryRows(1, 0, CopiedMessageIDResult)
                                    Loop While seekResult = 0 AndAlso CopiedMessageIDResult.GetLength(0) = 1 AndAlso IDsBeforeCopy.Contains(MAPI33.ENTRYID.Create(CopiedMessageIDResult(0, 0)))
                                    ' No new row found, or a failed read, leaves the function to
                                    ' end with Nothing.
                                    If seekResult = 0 AndAlso CopiedMessageIDResult.GetLength(0) = 1 Then

                                        If CopiedMessagePropertiesToReturn IsNot Nothing AndAlso _
                                         CopiedMessagePropertiesToReturn.Length <> 0 Then
                                            ' Example: three requested tags give tagsList a count
                                            ' of 5, so columns 2, 3 and 4 fill output slots 0, 1
                                            ' and 2.
                                            ReDim CopiedMessageProperties(CopiedMessagePropertiesToReturn.Length - 1)
                                            For ValueIndex As Int32 = 2 To tagsList.Count - 1
                                                CopiedMessageProperties(ValueIndex - 2) = CopiedMessageIDResult(0, ValueIndex)
                                            Next
                                        End If

                                        Return MAPI33.ENTRYID.Create(CopiedMessageIDResult(0, 0))

                                    End If
                                End If
                            Else
                                ' Only a failed CopyMessages stores an exception; failed table
                                ' steps return Nothing without one.
                                SetLastException(New MapiException("Message Copy was not successful: " & resultCode.ToString _
                                                                    & " [" & CType(resultCode, UInt32).ToString("X"), CType(resultCode, UInt32)))
                            End If
                        End If
                    End If
                    theContentsTable = Nothing
                End If
            End Function

            ''' <summary>
            ''' Copies with CopyMessages and returns its MapiResult. When
            ''' ReturnEntryIDOfCopiedMessage is True, it also finds the copy's ID by comparing the
            ''' target's contents table before and after the copy, and passes it out through
            ''' CopiedMessageEntryID. Without a new row found, that argument is left as passed.
            ''' </summary>
            Public Function CopyMessage(ByVal TargetFolder As FolderClass, Optional ByVal CopyAsAssociatedMessage As Boolean = False _
                                       , Optional ByVal ReturnEntryIDOfCopiedMessage As Boolean = False _
                                       , Optional ByRef CopiedMessageEntryID As MAPI33.ENTRYID = Nothing) As MapiResult


                'Match the format of the original message if there was one (which it _should_ be...).
                Dim CopyFlags As __MAPI33__INTERNALS__.MAPIFolder.FLAGS

                If CopyAsAssociatedMessage Then
                    CopyFlags = __MAPI33__INTERNALS__.MAPIFolder.FLAGS.AssociatedMessages
                Else
                    CopyFlags = 0
                End If

                ' Messages opened from a session or a store have no folder. As in the overload
                ' above, the parent folder is opened from the saved PR_PARENT_ENTRYID here and
                ' released in Dispose.
                If thatFolder Is Nothing Then
                    If parentFolderEntryID IsNot Nothing Then
                        thatFolder = New FolderClass(thatStore, parentFolderEntryID, False)
                        thatFolderNeedsDisposing = True
                    End If
                End If

                If ReturnEntryIDOfCopiedMessage Then

                    ' This following block is used to capture the EntryID of the copied message:

                    Dim resultCode As MAPI33.Error = TargetFolder.BeginContentsTableSession()
                    If resultCode = 0 Then

                        Dim theContentsTable As MAPI33.IMAPITable = TargetFolder.MapiContentsTable
                        Dim IDsBeforeCopy As New HashSet(Of MAPI33.ENTRYID)(Utility.GetListFromTable(Of MAPI33.ENTRYID)(theContentsTable, MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE, Nothing, 200, Nothing))

                        ' Only the entry ID and subject columns are set, since this overload
                        ' returns no property values.
                        resultCode = theContentsTable.SetColumns(New MAPI33.Tags() {MAPI33.Tags.PR_LONGTERM_ENTRYID_FROM_TABLE, _
                                                                                MAPI33.Tags.PR_SUBJECT_W}, 0)
                        If resultCode = 0 Then

                            Dim mySortOrderSet As New MAPI33.SortOrderSet(1)
                            mySortOrderSet.Segments(0) = New MAPI33.SortOrder
                            mySortOrderSet.Segments(0).Order = MAPI33.SortOrder.TYPE.Ascending
                            mySortOrderSet.Segments(0).Tag = MAPI33.Tags.PR_SUBJECT_W
                            resultCode = theContentsTable.SortTable(mySortOrderSet, 0)

                            If resultCode = 0 Then

                                ' This path copies by _messageID, while the plain path below reads
                                ' EntryID, which can refresh the ID first.
                                resultCode = thatFolder.thisFolder.CopyMessages(New MAPI33.ENTRYID() {Me._messageID}, Nothing _
                                                        , TargetFolder.IUknown, thatFolder.thatStore.thatSession.WindowHandle, Nothing, CopyFlags)
                                If resultCode = 0 Then


                                    ' The copy is the first row that was not in the folder before.
                                    Dim seekResult As MAPI33.Error = theContentsTable.SeekRow(0, 0, Nothing)
                                    If seekResult = 0 Then
                                        Dim CopiedMessageIDResult(0, 0) As MAPI33.MapiTypes.Value
                                        Do
                                            seekResult = theContentsTable.QueryRows(1, 0, CopiedMessageIDResult)
                                        Loop While seekResult = 0 AndAlso CopiedMessageIDResult.GetLength(0) = 1 AndAlso IDsBeforeCopy.Contains(MAPI33.ENTRYID.Create(CopiedMessageIDResult(0, 0)))
                                        If seekResult = 0 AndAlso CopiedMessageIDResult.GetLength(0) = 1 Then CopiedMessageEntryID = MAPI33.ENTRYID.Create(CopiedMessageIDResult(0, 0))
                                    End If
                                End If
                            End If
                        End If
                        theContentsTable = Nothing

                    End If
                    ' Returns the last result code reached, so a failed table step yields a failed
                    ' result even though no copy was attempted.
                    Return New MapiResult(resultCode)
                Else
                    Dim SourceEntryID As MAPI33.ENTRYID = Me.EntryID
                    ' With no ID capture, the copy is made directly, and its result is the only
                    ' outcome reported.
                    Return New MapiResult(thatFolder.thisFolder.CopyMessages(New MAPI33.ENTRYID() {SourceEntryID} _
                                                            , Guid.Empty, TargetFolder.IUknown, thatFolder.thatStore.thatSession.WindowHandle _
                                                            , Nothing, CopyFlags))
                End If
            End Function 'CopyMessage - Variant/Overloaded.

#End Region 'Public Functions For Copying Messages

            ''' <summary>
            ''' Releases and reopens the message and any store or folder this object owns. It then
            ''' opens the message again through the folder by _messageID with Modify and BestAccess,
            ''' and rebuilds the property base. Failures throw through ThrowErrorOnFail.
            ''' </summary>
            Public Sub ReOpen()

                ' A store or folder owned by this object is released and then opened again, since
                ' the message is reopened through them.
                Dim ownedSession As Session = Nothing
                Dim ownedStoreID As MAPI33.ENTRYID = Nothing
                ' The session and the store ID are captured while the message is still open,
                ' because PR_STORE_ENTRYID cannot be read once it is disposed below.
                If thatStoreNeedsDisposing Then
                    ownedSession = thatStore.Session
                    ownedStoreID = MAPI33.ENTRYID.Create(Me.[Property](BinaryTags.PR_STORE_ENTRYID))
                End If
                ' Release order: owned folder, owned store, message wrappers, then the IMsg
                ' session and storage, as in Dispose.
                If thatFolderNeedsDisposing Then thatFolder.Dispose()
                If thatStoreNeedsDisposing Then thatStore.Dispose()
                If Me.thisMessage IsNot Nothing Then Me.thisMessage.Dispose()
                If Me._IUnknown IsNot Nothing Then Me._IUnknown.Dispose()
                If IsIStorageBacked Then MAPI33.EDK.STORAGE.CloseIMsgSession(iStorageSession)
                If disposeIStorageWithMessage AndAlso Me.iStg IsNot Nothing Then Me.iStg.Dispose()
                If thatStoreNeedsDisposing Then
                    ' The owned store is reopened with the same NoMail, BestAccess and NoDialog
                    ' flags the session constructor used.
                    thatStore = New StoresClass.StoreClass(ownedSession, ownedStoreID, "", "" _
                                                           , __MAPI33__INTERNALS__.MAPISession.FLAGS.NoMail _
                                                           Or __MAPI33__INTERNALS__.MAPISession.FLAGS.BestAccess _
                                                           Or __MAPI33__INTERNALS__.MAPISession.FLAGS.NoDialog, "")
                End If
                ' The folder is reopened on the new store. A message that had no folder and none
                ' opened for it has nothing to open through here.
                If thatFolderNeedsDisposing Then thatFolder = New FolderClass(thatStore, parentFolderEntryID, False)

                Dim objType As MAPI33.MAPI.TYPE
                Dim tmSession As Session.MapiCallResultsTracker = Nothing
                If thatStore IsNot Nothing Then tmSession = thatStore.Session.CallResultsTracker
                Utility.ThrowErrorOnFail(thatFolder.thisFolder.OpenEntry(Me._messageID, Nothing _
                                                                         , __MAPI33__INTERNALS__.MAPIContainer.FLAGS.Modify _
                                                                         Or __MAPI33__INTERNALS__.MAPIContainer.FLAGS.BestAccess _
                                                                         , objType, Me._IUnknown), tmSession)

                Me.thisMessage = Me._IUnknown
                System.GC.SuppressFinalize(Me.thisMessage)
                System.GC.SuppressFinalize(Me._IUnknown)
                MyBase.ObjectWithProperties(thisMessage, thatStore.Session, Me.storeUnicodeOK)
            End Sub 'ReOpen          

            ''' <summary>
            ''' Saves with Commit and ForceSave and records the result with the session's tracker.
            ''' On success, it reloads the property base from the saved object so later reads see
            ''' the stored values; a failure stores an exception and returns False.
            ''' </summary>
            Public Function SaveChanges() As Boolean
                Dim retInt32 As MAPI33.Error
                retInt32 = thisMessage.SaveChanges(__MAPI33__INTERNALS__.MAPIProp.FLAGS.Commit Or __MAPI33__INTERNALS__.MAPIProp.FLAGS.ForceSave)
                thatStore.Session.CallResultsTracker.AddResult(retInt32)
                If retInt32 = 0 Then
                    Me.ObjectWithProperties(Me.thatObject, thatStore.Session, Me.storeUnicodeOK)
                Else
                    SetLastException(New MapiException("Failed to save changes to the item ''.  Error: [" _
                                        & retInt32.ToString("X") & "] " & retInt32.ToString))
                End If
                Return retInt32 = 0
            End Function 'SaveChanges

            ''' <summary>
            ''' With DeleteAfterSubmit, PR_DELETE_AFTER_SUBMIT is set and saved before submitting,
            ''' so the flag goes with the submitted message. It returns True only when SubmitMessage
            ''' succeeds.
            ''' </summary>
            Public Function Submit(Optional ByVal DeleteAfterSubmit As Boolean = True, Optional ByVal DeleteIfFailed As Boolean = False) As Boolean
                If DeleteAfterSubmit Then
                    Me.[Property](BooleanTags.PR_DELETE_AFTER_SUBMIT) = True
                    Me.SaveChanges()
                End If
                Dim resultCode As MAPI33.Error = thisMessage.SubmitMessage(0)

                ' On failure with DeleteIfFailed, the exception is stored and the message is
                ' deleted from its folder; without DeleteIfFailed, only False is returned.
                If resultCode <> 0 AndAlso DeleteIfFailed Then
                    SetLastException(New MapiException("Failed to Submit Message for sending. ERROR: " & resultCode.ToString, resultCode))
                    thatFolder.DeleteMessage(Me.EntryID(True), True)
                End If
                Return resultCode = 0
            End Function

            Private _disposed As Boolean
            Public ReadOnly Property IsDisposed() As Boolean
                Get
                    Return _disposed
                End Get
            End Property

            ''' <summary>
            ''' Releases the owned folder and store, both message wrappers, the IMsg session and,
            ''' when requested, the storage, and then the property base.
            ''' </summary>
            Public Sub Dispose() Implements System.IDisposable.Dispose
                ' On Error Resume Next lets every release step run even when an earlier one
                ' throws, so one failure does not leave the rest open.
                On Error Resume Next
                If thatFolderNeedsDisposing Then thatFolder.Dispose()
                If thatStoreNeedsDisposing Then thatStore.Dispose()
                If Me.thisMessage IsNot Nothing Then Me.thisMessage.Dispose()
                If Me._IUnknown IsNot Nothing Then Me._IUnknown.Dispose()
                If IsIStorageBacked Then MAPI33.EDK.STORAGE.CloseIMsgSession(iStorageSession)
                If disposeIStorageWithMessage AndAlso Me.iStg IsNot Nothing Then Me.iStg.Dispose()

                DisposeIProp()
                ' Finalization is suppressed, so calling Dispose is the only way these resources
                ' are released.
                GC.SuppressFinalize(Me)
                Me._disposed = True
            End Sub

#Region " Recipient Members "
            ''' <summary>
            ''' Recipients is Nothing when the recipient table cannot be read, in which case nothing
            ''' is removed; otherwise the list is cleared and saved.
            ''' </summary>
            Public Sub RemoveAllRecipients()
                Dim Recs As RecipientsClass = Me.Recipients
                If Recs Is Nothing Then Exit Sub
                Recs.Clear()
                Recs.SaveChanges()
            End Sub

#End Region

#Region " Attachment Members "

            ''' <summary>
            ''' Clears through a new AttachmentsClass, with NotFound errors not suppressed.
            ''' </summary>
            Public Sub RemoveAllAttachments()
                Dim Atts As AttachmentsClass = Me.Attachments(False)
                Atts.Clear()
            End Sub

            ''' <summary>
            ''' A new AttachmentsClass is built on each read, so changes made through one instance
            ''' are not seen by an instance built earlier.
            ''' </summary>
            Public ReadOnly Property Attachments(Optional ByVal SuppressNotFoundErrors As Boolean = False) As AttachmentsClass
                Get
                    Return New AttachmentsClass(Me, SuppressNotFoundErrors)
                End Get
            End Property

            ''' <summary>
            ''' The getter builds a new descriptor from this message on every read. The setter
            ''' writes by asking the given descriptor to update this message, so a Nothing value
            ''' throws.
            ''' </summary>
            Public Property SecurityDescriptor() As NTSecurityDescriptor
                Get
                    Return New NTSecurityDescriptor(Me)
                End Get
                Set(ByVal value As NTSecurityDescriptor)
                    value.UpdateSecurityDescriptor(Me)
                End Set
            End Property

#End Region 'Attachment Members

#Region " Recipient Members "

            ''' <summary>
            ''' The enumerator position this message was opened at, set by MessageEnumerator; it
            ''' stays 0 for messages opened any other way.
            ''' </summary>
            Public ReadOnly Property MessageNumber() As Integer
                Get
                    Return _messageNumber
                End Get
            End Property

            Friend Sub SetMessageNumber(ByVal Number As Integer)
                _messageNumber = Number
            End Sub

            ''' <summary>
            ''' Reads the recipient table into a DataTable and wraps it, disposing the table
            ''' afterwards. A failed GetRecipientTable ends without a Return and an exception
            ''' returns Nothing, so both give Nothing.
            ''' </summary>
            Public ReadOnly Property Recipients() As RecipientsClass
                Get
                    Dim theTable As MAPI33.IMAPITable
                    Try
                        If Utility.Success(Me.thisMessage.GetRecipientTable(0, theTable)) Then
                            Using theTable
                                Return New RecipientsClass(Utility.GetTableAsDataTable(theTable, False, Nothing, Nothing), Me)
                            End Using
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
            End Property
#End Region 'Recipient Members

#Region " Specific Properties "

            Private _tag As Object
            ''' <summary>
            ''' A slot for caller data that this class only stores and returns.
            ''' </summary>
            Public Property Tag() As Object
                Get
                    Return _tag
                End Get
                Set(ByVal value As Object)
                    _tag = value
                End Set
            End Property

            Private _messageNumber As Int32
#End Region

        End Class 'MessageClass

    End Class 'MessagesClass
End Namespace
