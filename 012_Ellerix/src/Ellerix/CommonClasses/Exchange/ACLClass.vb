' Reads, edits and writes back the permission entries of an Exchange folder through the MAPI ACL
' modify-table. ACLClass opens PR_ACL_TABLE on the folder, reads its rows with GetTableRows and
' wraps each row in a nested ACEClass, held in a hashtable keyed by user DN or by the fixed keys
' "Anonymous" and "Default". Callers change that in-memory set with AddACE, DeleteACE and the
' Rights setter, which mark entries new, dirty or deleted. SaveChanges turns those marks into
' ROW_ADD, ROW_MODIFY and ROW_REMOVE rows, writes the anonymous (member ID -1) and default (member
' ID 0) entries separately afterwards, and reloads the table. Each entry ID is kept behind an
' eight-byte header whose first byte serves as the entry's "new" flag.
Imports System.Collections.Specialized
Imports MAPI33
Imports MAPI33.Helpers
Imports MAPI33.Helpers.[Property]
Imports MAPI33.WellKnownValues
Imports MAPI33.MapiTypes
Imports __MAPI33__INTERNALS__

Namespace Ellerix.CommonClasses.Exchange


    ''' <summary>
    ''' Caches one folder's permission entries; every method here that writes to the server ends by
    ''' calling LoadACEs, so the cache again matches the store and all pending new, dirty and
    ''' deleted marks are dropped.
    ''' </summary>
    Public Class ACLClass
        Implements IDisposable

        ''' <summary>
        ''' Its thisFolder is opened for PR_ACL_TABLE and its SaveChanges is called after anonymous
        ''' or default writes; the Friend constructor does not set it.
        ''' </summary>
        Private thatFolder As FolderClass
        Private aclHelper As Helpers.Acl.MapiAcl
        ''' <summary>
        ''' Each MAPI result code from opening or modifying the table is added to this session's
        ''' CallResultsTracker.
        ''' </summary>
        Private thatSession As Session
        ''' <summary>
        ''' Values are ACEClass; keys are UserDN or "Anonymous"/"Default". The public constructor
        ''' makes the table case-insensitive, while the Friend constructor uses a plain Hashtable
        ''' whose string keys compare by case.
        ''' </summary>
        Private theseACEs As Hashtable
        ''' <summary>
        ''' Optional progress sink, invoked only from LoadACEs and left Nothing by the Friend
        ''' constructor.
        ''' </summary>
        Private _loadAcesCallback As LoadAcesCallbackDelegate

        ''' <summary>
        ''' Builds the raw address-book entry ID for a DN that is not yet in the ACL table: four
        ''' zero bytes, the EmsAb MUID bytes, eight fixed bytes, the DN upper-cased in the system
        ''' default code page, and one zero terminator. AddACE stores it so SaveChanges can send the
        ''' user with ROW_ADD.
        ''' </summary>
        Private Function EntryIDFromDN(ByVal DN As String) As Byte()
            Dim MemStream As New System.IO.MemoryStream()
            Dim binfile As New System.IO.BinaryWriter(MemStream)
            ' MASK
            binfile.Write(New Byte() {0, 0, 0, 0})
            binfile.Write(MUIDS.EmsAb)
            binfile.Write(New Byte() {1, 0, 0, 0, 0, 0, 0, 0})
            binfile.Write(System.Text.Encoding.Default.GetBytes(DN.ToUpper))
            ' Byte.Parse receives the text "0", so Write(Byte) emits exactly one zero byte that
            ' ends the DN string.
            binfile.Write(Byte.Parse(0))
            Return MemStream.ToArray
        End Function

        ''' <summary>
        ''' Clears the cache before opening anything, so if OpenProperty or GetTable fails the
        ''' instance is left with no entries at all, not even the anonymous and default ones.
        ''' </summary>
        Private Sub LoadACEs()
            Me.theseACEs.Clear()

            ' Wraps the optional callback so each progress report below does not have to test for
            ' Nothing.
            Dim EmptyCh As Action(Of String, Int32, Int32) = Sub(msg, number, count)
                                                                 If _loadAcesCallback IsNot Nothing Then
                                                                     _loadAcesCallback.Invoke(msg, number, count)
                                                                 End If
                                                             End Sub

            Dim IModifyTable As IExchangeModifyTable
            Dim ITable As IMAPITable = Nothing
            Dim uknwn As MAPI33.IUnknown = Nothing

            EmptyCh.Invoke("Opening ACL table for folder...", 0, 0)
            ' Opens the folder's ACL table as an IExchangeModifyTable; the same open sequence is
            ' repeated in Clear and SaveChanges.
            Dim res As New MapiResult(CType(Me.thatFolder.thisFolder, MAPIProp).OpenProperty(Tags.PR_ACL_TABLE, IExchangeModifyTable.IID, 0, 0, uknwn))
            thatSession.CallResultsTracker.AddResult(res.ResultCode)

            If res.Success Then
                Using uknwn
                    IModifyTable = DirectCast(uknwn, IExchangeModifyTable)
                End Using
                Using IModifyTable
                    ' Each successful open sets the flag back to False, so IsDisposed reads False
                    ' after any reload even if Dispose was called earlier.
                    _Disposed = False
                    Dim hr As [Error] = CType(IModifyTable, ExchangeModifyTable).GetTable(ITable)
                    thatSession.CallResultsTracker.AddResult(hr)
                    If Success(hr) Then
                        EmptyCh.Invoke("Opened ACL table...enumerating entries...", 0, 0)
                        Using ITable
                            Dim oTable As MapiTypes.Value(,) = GetTableRows(ITable, thatSession, True, Nothing)
                            ' Rows run along the first dimension; an upper bound of 4 gives 5
                            ' entries and progress reports 1 of 5 through 5 of 5. An array with no
                            ' rows gives -1, so the count is 0 and the loop body never runs.
                            Dim totalEntries As Int32 = oTable.GetUpperBound(0) + 1
                            Dim fldrname As String = Me.thatFolder.DisplayName

                            For Row As Int32 = 0 To oTable.GetUpperBound(0)
                                Try
                                    EmptyCh.Invoke("Collecting permission entry from folder '" & fldrname & "'", Row + 1, totalEntries)
                                    ' Rows already exist on the server, so each one is marked not
                                    ' new at once; SaveChanges then only sends it again if it is
                                    ' later made dirty or deleted.
                                    Dim AC As New ACEClass(Row, oTable)
                                    AC.NotNew()
                                    ' Only the first anonymous and the first default row take the
                                    ' fixed keys; any later such row falls to the Else branch and
                                    ' is keyed by its UserDN, if it has one.
                                    If AC.IsAnonymousUser AndAlso (Not theseACEs.ContainsKey("Anonymous")) Then
                                        theseACEs.Add("Anonymous", AC)
                                    ElseIf AC.IsDefaultUser AndAlso (Not theseACEs.ContainsKey("Default")) Then
                                        theseACEs.Add("Default", AC)
                                    Else
                                        ' Hashtable.Add throws on a duplicate key and the empty
                                        ' Catch skips that row. The outer Catch also skips any row
                                        ' whose ACEClass constructor throws, so one bad row does
                                        ' not stop the load. A named row with an empty UserDN is
                                        ' not kept.
                                        Try
                                            If Not String.IsNullOrEmpty(AC.UserDN) Then
                                                theseACEs.Add(AC.UserDN, AC)
                                            End If
                                        Catch
                                            ' name already added
                                            ' can happen with 9x clients when
                                            ' an alias was used to add the client
                                            ' instead of the DN
                                        End Try
                                    End If
                                Catch
                                End Try
                            Next
                            ' if Anonymous and Default users do not exist, add the with "NONE" rights
                            If Not theseACEs.ContainsKey("Anonymous") Then
                                ' Placeholders built by name get member IDs -1 and 0 and keep
                                ' their new flag. After a load that reaches this point,
                                ' AnonymousUser and DefaultUser both find an entry, and DirtyCount
                                ' counts each placeholder as pending.
                                theseACEs.Add("Anonymous", New ACEClass("Anonymous", ACEClass.AceRights.RightsNone, ACEClass.AceRoles.RoleNone))
                            End If
                            If Not theseACEs.ContainsKey("Default") Then
                                theseACEs.Add("Default", New ACEClass("Default", ACEClass.AceRights.RightsNone, ACEClass.AceRoles.RoleNone))
                            End If
                        End Using
                    End If
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Loads the table during construction, so a new instance already holds the folder's
        ''' current entries; the session is taken from the folder's store.
        ''' </summary>
        Sub New(ByVal theFolder As FolderClass, Optional ByVal LoadAcesProgressCallback As LoadAcesCallbackDelegate = Nothing)
            Me.thatFolder = theFolder
            Me.thatSession = theFolder.thatStore.Session
            Me.aclHelper = New Helpers.Acl.MapiAcl
            ' Case-insensitive keys let "anonymous", "DEFAULT" or a DN in any letter case find the
            ' same entry.
            Me.theseACEs = CollectionsUtil.CreateCaseInsensitiveHashtable
            _loadAcesCallback = LoadAcesProgressCallback
            ' Any exception from LoadACEs is rethrown unchanged to the caller.
            Try
                LoadACEs()
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the whole ACL with two rows. Under ROWLIST_REPLACE the server swaps the table's
        ''' rows for the list passed, so every named user is dropped and only the anonymous (-1) and
        ''' default (0) members remain, each with rights 0.
        ''' </summary>
        Sub Clear()
            Dim IModifyTable As IExchangeModifyTable
            Dim uknwn As MAPI33.IUnknown = Nothing
            Dim res As New MapiResult(CType(Me.thatFolder.thisFolder, MAPIProp).OpenProperty(Tags.PR_ACL_TABLE, IExchangeModifyTable.IID, 0, 0, uknwn))
            If res.Success Then
                Using uknwn
                    IModifyTable = DirectCast(uknwn, IExchangeModifyTable)
                End Using
                Using IModifyTable
                    Dim ITable As IMAPITable = Nothing
                    If CType(IModifyTable, ExchangeModifyTable).GetTable(ITable) = [Error].NoError Then
                        Using ITable
                            Dim row As ROWENTRY
                            Dim rows As New List(Of ROWENTRY)

                            ' reset both ANONYMOUS and DEFAULT to no rights
                            row = New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                            ' Rights 0 is the same value as RightsNone.
                            row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, -1)
                            row.PropVals(1) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, 0)
                            rows.Add(row)

                            row = New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                            row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, 0)
                            row.PropVals(1) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, 0)
                            rows.Add(row)

                            Try
                                Dim rs As Session.MapiCallResultsTracker = Nothing
                                If thatSession IsNot Nothing Then
                                    rs = thatSession.CallResultsTracker
                                End If
                                ' rs stays Nothing when the instance has no session. A NotFound
                                ' result is ignored and any other exception is rethrown.
                                ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(ExchangeModifyTable.FLAGS.ROWLIST_REPLACE, rows.ToArray()), "", rs)
                            Catch ex As MapiException When ex.ErrorCode = MAPI33.Error.NotFound
                                ' no rows to delete
                            Catch ex As Exception
                                Throw
                            End Try

                            ' after issuing the ModifyTable, submitchanges must be 
                            ' called to refresh the properties of the folder.  The
                            ' cached messagestoremessagingobject may need to be released
                            ' after doing something like this...
                            Try
                                ' Errors from the folder's own SaveChanges are ignored, so the ACL
                                ' reload below still runs.
                                Me.thatFolder.SaveChanges()
                            Catch ex As Exception
                            End Try
                        End Using
                        ' Rebuilds the cache from the server, which now holds only the two reset
                        ' entries.
                        LoadACEs()
                    End If
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Reads the ACL of any MAPI property object without a FolderClass. Unlike LoadACEs it
        ''' reports no progress and adds no placeholder entries. Anonymous and default rows are
        ''' added without a key check, and row construction is not wrapped in Try, so a second
        ''' anonymous or default row, or a row that fails to parse, ends the constructor with an
        ''' exception.
        ''' </summary>
        Friend Sub New(ByVal IMapiProp As MAPIProp, ByVal sess As Session)

            theseACEs = New Hashtable
            thatSession = sess
            Dim uknwn As MAPI33.IUnknown = Nothing
            Dim mresult As New MapiResult(IMapiProp.OpenProperty(Tags.PR_ACL_TABLE, IExchangeModifyTable.IID, 0, 0, uknwn))
            sess.CallResultsTracker.AddResult(mresult.ResultCode)
            Dim IModifyTable As IExchangeModifyTable
            If mresult.Success Then

                Using uknwn
                    IModifyTable = DirectCast(uknwn, IExchangeModifyTable)
                End Using
                _Disposed = False
                Using IModifyTable
                    Dim ITable As IMAPITable = Nothing
                    Dim hr As [Error]
                    hr = CType(IModifyTable, ExchangeModifyTable).GetTable(ITable)
                    sess.CallResultsTracker.AddResult(hr)
                    If Success(hr) Then

                        Dim oTable As Value(,) = GetTableRows(ITable, sess, True, Nothing)
                        ' Only the copied array is used after this point, so the table is released
                        ' before the rows are processed.
                        ITable.Dispose()
                        For Row As Int32 = 0 To oTable.GetUpperBound(0)
                            Dim MAC As New ACLClass.ACEClass(Row, oTable)
                            MAC.NotNew()
                            If MAC.IsAnonymousUser Then
                                theseACEs.Add("Anonymous", MAC)
                            ElseIf MAC.IsDefaultUser Then
                                theseACEs.Add("Default", MAC)
                            Else

                                Try
                                    If Not String.IsNullOrEmpty(MAC.UserDN) Then
                                        theseACEs.Add(MAC.UserDN, MAC)
                                    End If
                                Catch
                                    ' oops...name already added to colleciton
                                    ' probably bacause of an alias being used
                                    ' on 9x client to add instead of dn
                                End Try
                            End If

                        Next

                    End If
                End Using

            End If

        End Sub


        ''' <summary>
        ''' Lists named users only: anonymous, default and any DN starting with "NT USER:"
        ''' (case-insensitive) are left out. Entries marked deleted but not yet saved are still
        ''' included.
        ''' </summary>
        Public ReadOnly Property UserDNs() As String()
            Get
                Dim DNList As New List(Of String)
                For Each aC As ACEClass In Me.theseACEs.Values
                    If (Not aC.IsAnonymousUser) AndAlso (Not aC.IsDefaultUser) AndAlso (Not aC.UserDN.StartsWith("NT USER:", StringComparison.CurrentCultureIgnoreCase)) Then
                        DNList.Add(aC.UserDN)
                    End If
                Next
                Return DNList.ToArray
            End Get
        End Property

        ''' <summary>
        ''' Returns a new list on each call, so adding to or removing from it does not change the
        ''' cache. The ACEClass objects are shared, however, so setting Rights on one is tracked and
        ''' saved.
        ''' </summary>
        Public ReadOnly Property ACEs() As System.Collections.IEnumerable
            Get
                ' return the collection of ACEs that are not marked DELETED
                ' note: at this time, DELETED permission are not returned using the ACEs collection...should they be??
                Dim list As New List(Of ACEClass)
                For Each aceItem As ACEClass In theseACEs.Values

                    If Not aceItem.Deleted Then
                        list.Add(aceItem)
                    End If

                Next
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Counts every cached entry, including those marked deleted, so it can be larger than the
        ''' number of items ACEs returns.
        ''' </summary>
        Public ReadOnly Property ACECount() As Int32
            Get
                Return theseACEs.Count
            End Get
        End Property

        ''' <summary>
        ''' Copies only the rights of the given ACE, always with RoleNone, and keys it by the fixed
        ''' name or by its UserDN.
        ''' </summary>
        Public Sub AddACE(ByVal ACE As ACEClass)

            ' Note: PR_MEMBER_ID of -1 and 0 (zero) denote Anon and default,
            ' hence we pick up name and set values accordingly
            If ACE.IsAnonymousUser Then
                Me.AddACE("Anonymous", ACE.Rights, ACEClass.AceRoles.RoleNone)
            ElseIf ACE.IsDefaultUser Then
                ' A loaded default entry goes through the replace path in AddACE(String), which
                ' keeps member ID 0. These two lines then force it to not-new and dirty, so
                ' SaveChanges sends a ROW_MODIFY for member 0 rather than an add.
                Me.AddACE("Default", ACE.Rights, ACEClass.AceRoles.RoleNone)
                ' need to flag this modified
                CType(Me.theseACEs.Item("Default"), ACEClass).NotNew()
                CType(Me.theseACEs.Item("Default"), ACEClass).Dirty = True
            Else
                Me.AddACE(ACE.UserDN, ACE.Rights, ACEClass.AceRoles.RoleNone)
            End If

        End Sub

        ''' <summary>
        ''' Stores Rights Or Roles as a single mask; for example RightsCreateItems (2) with
        ''' RoleReviewer (1025) gives 1027. A key that is already present is replaced in place, and
        ''' any other key is added as a new entry.
        ''' </summary>
        Public Sub AddACE(ByVal UserDN As String, ByVal Rights As ACEClass.AceRights, ByVal Roles As ACEClass.AceRoles)
            ' find the existing ace and get the memberID
            ' before replacing it with the new permissions
            ' (this is more or less wipes out any previous
            ' permissions altogether
            If Me.theseACEs.ContainsKey(UserDN) Then
                Dim old As ACEClass = CType(Me.theseACEs(UserDN), ACEClass)
                Dim mid As Long = old.MemberID
                ' The existing entry is replaced with a new object. Its member ID is kept and it
                ' is marked dirty. An unsaved new named entry stays new with its entry ID payload,
                ' so SaveChanges adds it; any other entry is marked not new, so SaveChanges sends
                ' a modify, and its entry ID payload is lost. The name, the type and any Deleted
                ' flag are lost, so re-adding a deleted user cancels the delete.
                Me.theseACEs(UserDN) = New ACEClass(UserDN, Rights, Roles)
                With CType(Me.theseACEs(UserDN), ACEClass)
                    ' A member ID of -2 is the unset default of ACEClass, meaning a named entry
                    ' that was created here and never read from the table.
                    If old.IsNew AndAlso mid = -2 Then
                        .SetEntryID(old.EntryID)
                    Else
                        .NotNew()
                    End If
                    .Dirty = True
                    .SetMemberID(mid)
                End With

            Else
                ' not found, add a new one
                Dim newACE As New ACEClass(UserDN, Rights, Roles)
                ' A new entry keeps its new flag and is not dirty; DirtyCount still counts it, and
                ' SaveChanges sends it with ROW_ADD using this DN-built entry ID.
                newACE.SetEntryID(EntryIDFromDN(UserDN))
                Me.theseACEs.Add(UserDN, newACE)
            End If
        End Sub


        ''' <summary>
        ''' Keys the entry by the entry ID's Addr and then overwrites the DN-built payload with the
        ''' bytes of the given entry ID. SetEntryID keeps the header, so the entry's new or not-new
        ''' state does not change.
        ''' </summary>
        Public Sub AddACE(ByVal UserEntryID As MAPI33.EntryIds.ABUSERPERMANENTENTRYID, ByVal Rights As ACEClass.AceRights, ByVal Role As ACEClass.AceRoles)
            Me.AddACE(UserEntryID.Addr, Rights, Role)
            CType(theseACEs(UserEntryID.Addr), ACEClass).SetEntryID(New MapiTypes.MapiBinary(Tags.PR_ENTRYID, UserEntryID).Value)
        End Sub

        <Obsolete("should be deprecated...no current callers.  uses MAPI33 helper which is untrusted in its operation")> _
        Public Sub AddACEs(ByVal newACEs() As ACEClass)
            Dim rows As ROWENTRY() = Array.CreateInstance(GetType(ROWENTRY), newACEs.Length)

            Dim MAC As Helpers.Acl.MapiAcl = Helpers.Acl.MapiAcl.Get(thatFolder.thisFolder)
            For i As Int32 = 0 To newACEs.GetUpperBound(0)
                rows(i) = New ROWENTRY(ROWENTRY.FLAGS.ROW_ADD, 2)
                If newACEs(i).IsAnonymousUser Then
                    MAC.Anonymous = CType(newACEs(i).Rights, PR_MEMBER_RIGHTS)
                ElseIf newACEs(i).IsDefaultUser Then
                    MAC.[Default] = CType(newACEs(i).Rights, PR_MEMBER_RIGHTS)
                Else
                    MAC.Ace(newACEs(i).UserDN) = CType(newACEs(i).Rights, PR_MEMBER_RIGHTS)
                End If
            Next
            MAC.Set(thatFolder.thisFolder)
            LoadACEs()
        End Sub

        ''' <summary>
        ''' Changes only the cache and sends nothing until SaveChanges runs; a DN that is not cached
        ''' is ignored. A named entry stays in the cache, marked deleted, until the reload after a
        ''' save.
        ''' </summary>
        Public Sub DeleteACE(ByVal UserDN As String)
            If Me.theseACEs.ContainsKey(UserDN) Then
                Dim aC As ACLClass.ACEClass = CType(Me.theseACEs(UserDN), ACLClass.ACEClass)
                If aC.IsDefaultUser OrElse aC.IsAnonymousUser Then
                    ' cannot remove so simply clear rights
                    aC.Rights = ACLClass.ACEClass.AceRights.RightsNone
                Else
                    aC._deleted = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Looks the entry up by the ACE's UserDN, not by the fixed "Anonymous" or "Default" keys.
        ''' </summary>
        Public Sub DeleteACE(ByVal ACE As ACLClass.ACEClass)
            Me.DeleteACE(ACE.UserDN)
        End Sub

        Friend Function DirtyCount() As Int32
            For Each thisACE As ACLClass.ACEClass In theseACEs.Values
                ' Not (Not Dirty And Not IsNew) is the same as Dirty Or IsNew, so an entry counts
                ' when it is dirty, new or deleted. The function's return variable starts at 0 and
                ' is incremented for each such entry.
                If Not (Not thisACE.Dirty AndAlso Not thisACE.IsNew) OrElse thisACE.Deleted Then
                    DirtyCount += 1
                End If
            Next
        End Function

        Public Sub SaveChanges()
            ' Skips opening the table when there is nothing to send, so an unchanged cache is
            ' neither written nor reloaded.
            If DirtyCount() = 0 Then Exit Sub

            Dim IModifyTable As IExchangeModifyTable
            Dim uknwn As MAPI33.IUnknown = Nothing
            Dim rs As Session.MapiCallResultsTracker = Nothing
            If thatSession IsNot Nothing Then rs = thatSession.CallResultsTracker
            Dim res As New MapiResult(CType(Me.thatFolder.thisFolder, MAPIProp).OpenProperty(Tags.PR_ACL_TABLE, IExchangeModifyTable.IID, 0, 0, uknwn))

            thatSession.CallResultsTracker.AddResult(res.ResultCode)
            If res.Success Then
                Using uknwn
                    IModifyTable = IExchangeModifyTable.FromIUnknown(uknwn)
                End Using
                Using IModifyTable
                    Dim ITable As IMAPITable = Nothing
                    Dim res2 As [Error] = DirectCast(IModifyTable, ExchangeModifyTable).GetTable(ITable)
                    thatSession.CallResultsTracker.AddResult(res2)
                    If res2 = [Error].NoError Then
                        ' Anonymous and default changes are only collected during the loop and are
                        ' written after the named batches, each in its own call.
                        Dim Anonymous As Int32
                        Dim anonymousUpdated As Boolean
                        Dim anonymousNew As Boolean
                        Dim [Default] As Int32
                        Dim defaultUpdated As Boolean
                        Dim defaultNew As Boolean

                        Using ITable
                            Dim sRows As New List(Of ROWENTRY)
                            Dim dRows As New List(Of ROWENTRY)
                            Dim delRows As New List(Of ROWENTRY)

                            For Each aceItem As ACEClass In theseACEs.Values
                                ' A dirty mark is tested before the new flag, so a LoadACEs
                                ' placeholder whose rights were changed goes out as ROW_MODIFY. A
                                ' placeholder that was never edited is new and not dirty, so every
                                ' save that reaches this point sends it as an add with its rights,
                                ' which are 0.
                                If aceItem.IsAnonymousUser AndAlso aceItem.Dirty Then
                                    Anonymous = aceItem.Rights
                                    anonymousUpdated = True
                                ElseIf aceItem.IsAnonymousUser AndAlso aceItem.IsNew Then
                                    Anonymous = aceItem.Rights
                                    anonymousNew = True
                                ElseIf aceItem.IsDefaultUser AndAlso aceItem.Dirty Then
                                    [Default] = aceItem.Rights
                                    defaultUpdated = True
                                ElseIf aceItem.IsDefaultUser AndAlso aceItem.IsNew Then
                                    [Default] = aceItem.Rights
                                    defaultNew = True
                                Else
                                    ' Deleted is tested first, so a deleted entry is removed even
                                    ' if it is also dirty; an unsaved new entry is simply dropped.
                                    If aceItem.Deleted Then
                                        ' delete this entry
                                        If aceItem.IsNew Then Continue For
                                        ' Member ID 0 belongs to the default entry, so a row for
                                        ' it is never removed here.
                                        If aceItem.MemberID = 0 Then Continue For
                                        ' dont save collision when anon or def exists
                                        Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_REMOVE, 1)
                                        ' A removal row is identified only by PR_MEMBER_ID; the
                                        ' removed entry disappears from the cache on the reload at
                                        ' the end.
                                        row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, aceItem.MemberID)
                                        delRows.Add(row)

                                    ElseIf aceItem.UserDN IsNot Nothing _
                                        AndAlso Not aceItem.UserDN.StartsWith("nt user:", StringComparison.CurrentCultureIgnoreCase) _
                                        AndAlso Not aceItem.IsNew AndAlso aceItem.Dirty Then
                                        ' modify this entry
                                        If aceItem.MemberID = 0 Then Continue For
                                        ' don't save collision when anon or def exists

                                        Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                                        With row
                                            .PropVals(1) = New MapiInt64(Tags.PR_MEMBER_ID, aceItem.MemberID)
                                            .PropVals(0) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, CType(aceItem.Rights, Int32))
                                        End With
                                        dRows.Add(row)

                                    ElseIf aceItem.IsNew Then
                                        ' add this entry
                                        If aceItem.MemberID = 0 Then Continue For
                                        ' dont save collision when anon or def exists
                                        If aceItem.MemberID = -1 Then Continue For
                                        ' dont save collision when anon or def exists

                                        Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_ADD, 2)
                                        With row
                                            ' EntryID returns the stored bytes without their
                                            ' eight-byte header, which is the form sent to the
                                            ' server.
                                            .PropVals(1) = New MapiBinary(Tags.PR_ENTRYID, aceItem.EntryID)
                                            .PropVals(0) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, CType(aceItem.Rights, Int32))
                                        End With
                                        sRows.Add(row)

                                    End If
                                End If
                            Next

                            ' Process new records...if failure occurs, it is by design
                            If sRows.Count Then ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, sRows.ToArray), "", rs)

                            ' Process modified records...if failure occurs, it is by design
                            If dRows.Count Then ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, dRows.ToArray), "", rs)

                            ' Process deletes...if there are any...if failure occurs, it is by design
                            If delRows.Count Then ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, delRows.ToArray), "", rs)
                        End Using

                        ' process anonymous flagged entry (if neccessary)
                        ' Then make sure the get table call to update the
                        ' table source is made prior tto the 
                        res2 = CType(IModifyTable, ExchangeModifyTable).GetTable(ITable)
                        thatSession.CallResultsTracker.AddResult(res2)
                        Using ITable
                            ' Using the Modify Table call, if You seek
                            ' to modify the Anonymous ACE then call with ADD
                            ' flag, otherwise, attemping to do an Update
                            ' results in a PR_ACL NOT FOUND error....curious!
                            ' 3/2/09

                            If anonymousUpdated Then
Drop1:
                                ' The anonymous entry is addressed by member ID -1. A NotFound
                                ' result is ignored and any other failure is rethrown.
                                Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                                row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, -1)
                                row.PropVals(1) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, Anonymous)
                                Try
                                    ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, {row}), "", rs)
                                Catch ex As MapiException When ex.ErrorCode = MAPI33.Error.NotFound
                                    ' no rows to delete
                                Catch ex As Exception
                                    Throw
                                End Try
                            ElseIf anonymousNew Then
Add1:
                                ' If adding the anonymous row fails with anything other than
                                ' NotFound, control jumps to Drop1 and the same rights are sent
                                ' again as ROW_MODIFY.
                                Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_ADD, 2)
                                row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, -1)
                                row.PropVals(1) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, Anonymous)
                                Try
                                    ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, {row}), "", rs)
                                Catch ex As MapiException When ex.ErrorCode = MAPI33.Error.NotFound
                                    ' no rows to delete
                                Catch ex As Exception
                                    GoTo Drop1
                                End Try
                            End If

                            ' process default flagged entry (if neccessary)
                            If defaultUpdated Then
Drop2:
                                ' The default entry is addressed by member ID 0 and handled the
                                ' same way as the anonymous modify above.
                                Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_MODIFY, 2)
                                row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, 0)
                                row.PropVals(1) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, [Default])
                                Try
                                    ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, {row}), "", rs)
                                Catch ex As MapiException When ex.ErrorCode = MAPI33.Error.NotFound
                                    ' no rows to delete
                                Catch ex As Exception
                                    Throw
                                End Try

                            ElseIf defaultNew Then
Add2:
                                ' A failed default add falls back to Drop2 and is retried as a
                                ' modify, in the same way as the anonymous add.
                                Dim row As New ROWENTRY(ROWENTRY.FLAGS.ROW_ADD, 2)
                                row.PropVals(0) = New MapiInt64(Tags.PR_MEMBER_ID, 0)
                                row.PropVals(1) = New MapiInt32(Tags.PR_MEMBER_RIGHTS, [Default])
                                Try
                                    ThrowErrorOnFail(CType(IModifyTable, ExchangeModifyTable).ModifyTable(0, {row}), "", rs)
                                Catch ex As MapiException When ex.ErrorCode = MAPI33.Error.NotFound
                                    ' no rows to delete
                                Catch ex As Exception
                                    GoTo Drop2
                                End Try

                            End If

                            ' after issuing the ModifyTable, submitchanges must be 
                            ' called to refresh the properties of the folder.  The
                            ' cached messagestoremessagingobject may need to be released
                            ' after doing something like this...
                            If anonymousUpdated OrElse anonymousNew OrElse defaultUpdated OrElse defaultNew Then
                                Try
                                    Me.thatFolder.SaveChanges()
                                Catch ex As Exception
                                End Try
                            End If

                        End Using
                        ' after issuing the ModifyTable, submitchanges must be 
                        ' called to refresh the properties of the folder.  The
                        ' cached messagestoremessagingobject may need to be released
                        ' after doing something like this...
                        ' Not all changes to a folder will need to flush the cached index, 
                        ' the rule table, and permissions...however, in a complex manner any
                        ' change may or may not ... for now, the cache is flushed after all changes
                        ' are made...this could be isolated later
                        LoadACEs()
                    End If
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Hashtable returns Nothing for a missing key, so this is Nothing only when the last load
        ''' failed or the Friend constructor found no anonymous row.
        ''' </summary>
        Public ReadOnly Property AnonymousUser() As ACEClass
            Get
                Return CType(Me.theseACEs("Anonymous"), ACEClass)
            End Get
        End Property

        Public ReadOnly Property DefaultUser() As ACEClass
            Get
                Return CType(Me.theseACEs("Default"), ACEClass)
            End Get
        End Property

        ''' <summary>
        ''' The default indexer of the class: a missing DN gives Nothing, and any exception thrown
        ''' by the lookup is swallowed and also gives Nothing.
        ''' </summary>
        Default Public ReadOnly Property ACE(ByVal UserDN As String) As ACLClass.ACEClass
            Get
                Try
                    Return CType(Me.theseACEs(UserDN), ACEClass)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
        End Property

#Region " IDisposable Support "
        ''' <summary>
        ''' Set by Dispose and set back to False by LoadACEs and the Friend constructor whenever the
        ''' table opens.
        ''' </summary>
        Private _Disposed As Boolean

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _Disposed
            End Get
        End Property

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            _Disposed = True
            Try
            Catch ex As Exception
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' One permission entry. Rights are kept as an integer mask. _entryID holds an eight-byte
        ''' header whose byte 0 is the new flag, followed by the entry ID payload.
        ''' </summary>
        <Serializable()> _
        Public Class ACEClass

            ''' <summary>
            ''' Filled from the Type of a parsed user entry ID in the row constructor; entries built
            ''' by name keep 0, which is MailUser.
            ''' </summary>
            Public Enum ACETypes
                AddressBookContainer = 256
                AddressBookOOUser = 258
                AddressBookSearch = 512
                AddressBookTemplate = 257
                Agent = 3
                DistList = 1
                Folder = 16777216
                FolderLink = 33554432
                FolderSpecial = 67108864
                Forum = 2
                [Global] = 131072
                Local = 196608
                MailUser = 0
                Modifiable = 65536
                NotSpecific = 327680
                Organization = 4
                PrivateDistList = 5
                RemoteMailUser = 6
                Wan = 262144
            End Enum

            ''' <summary>
            ''' RightsAll is 1531, the sum 1+2+8+16+32+64+128+256+1024 of every right except
            ''' RightsFolderContact (512).
            ''' </summary>
            <Flags()> _
            Public Enum AceRights
                RightsAll = 1531
                RightsCreateItems = 2
                RightsCreateSubfolders = 128
                RightsDeleteAll = 64
                RightsDeleteOwn = 16
                RightsEditAll = 32
                RightsEditOwn = 8
                RightsFolderContact = 512
                RightsFolderOwner = 256
                RightsFolderVisible = 1024
                RightsNone = 0
                RightsReadItems = 1
            End Enum
            ''' <summary>
            ''' Each role is a fixed rights mask. For example RoleReviewer 1025 is RightsReadItems 1
            ''' plus RightsFolderVisible 1024, and RoleOwner equals RightsAll. Custom is what Role
            ''' returns when a mask matches no named role.
            ''' </summary>
            Public Enum AceRoles
                RoleAuthor = 1051
                RoleContributor = 2
                RoleContributorAndVisible = 1026
                RoleEditor = 1147
                RoleNone = 0
                RoleVisibleOnly = 1024
                RoleNoneditingAuthor = 1043
                RoleOwner = 1531
                RolePublishAuthor = 1179
                RolePublishEditor = 1275
                RoleReviewer = 1025
                Custom = 65534
            End Enum
            ''' <summary>
            ''' Friend so that DeleteACE can mark an entry without a public setter.
            ''' </summary>
            Friend _deleted As Boolean
            Private _aCEType As ACETypes
            Private _isAnonymousUser As Boolean
            Private _isDefaultUser As Boolean
            ''' <summary>
            ''' -2 means no member ID yet; -1 and 0 mark the anonymous and default entries, and
            ''' IsAnonymousUser and IsDefaultUser test only this field.
            ''' </summary>
            Private _memberID As Long = -2
            Private _dirty As Boolean
            Private _name As String
            Private _rights As Int32
            Private _userDN As String
            ''' <summary>
            ''' Never shorter than eight bytes once a constructor has run; bytes 8 onward are the
            ''' payload returned by EntryID.
            ''' </summary>
            Private _entryID As Byte()
            Private _hasRight As Boolean
            Private _hasRole As Boolean

            ''' <summary>
            ''' Builds an entry from one row of the ACL table. A member ID that is not a 64-bit
            ''' value raises FormatException, because every later save addresses rows by that ID.
            ''' </summary>
            Friend Sub New(ByVal Row As Int32, ByRef Values(,) As Value)
                Dim value As Value
                value = FindProp(Values, Row, Tags.PR_MEMBER_NAME)
                Me._name = GetString(value)
                value = FindProp(Values, Row, Tags.PR_MEMBER_RIGHTS)
                Me._rights = GetInteger(value)
                value = FindProp(Values, Row, Tags.PR_MEMBER_ID)
                If TypeOf value Is MapiInt64 Then
                    Me._memberID = GetLong(value)
                    Me._isAnonymousUser = (_memberID = -1)
                    Me._isDefaultUser = (_memberID = 0)
                Else
                    Throw New FormatException("Required value, PR_MEMBER_ID, could not be found in the table.")
                End If

                ' Line ADDED 3/4/09 for use with modify table calls that
                ' require each row element to have an entryid which must
                ' be in the form generated by a call to GetTable...not
                ' the case for ANONYMOUS and DEFAULT users when not defined.
                Try

                    ' Starts with the header alone. When the row carries an entry ID, the array is
                    ' regrown to its length plus 8 with the ID copied after the header; a 40-byte
                    ' ID gives a 48-byte array.
                    Me._entryID = New Byte(7) {}
                    Dim b() As Byte = GetBinary(FindProp(Values, Row, Tags.PR_ENTRYID))
                    If b Is Nothing OrElse b.Length = 0 Then
                        ' we are keeping the entryid as an 8-byte
                        ' key, this allows us to write it beyond the two
                        ' ACL flag bytes in all instances but when
                        ' writing the entryid back to the table
                        ' when the flag bytes must 0x00 and 0x00 indiciating
                        ' to the AB provider, find this object and convert
                        ' the entryid to the raw form required for MAPI
                    Else
                        ReDim Me._entryID(b.GetUpperBound(0) + 8)
                        Buffer.BlockCopy(b, 0, Me._entryID, 8, b.Length)

                        ' Parsing the entry ID supplies the type and the DN. If the ID is not a
                        ' user entry ID, the cast fails and is reported as a FormatException that
                        ' shows the member ID, name and rights in hex.
                        Dim userEntryID As EntryIds.ABUSERPERMANENTENTRYID = CType(MAPI33.ENTRYID.Create(b), EntryIds.ABUSERPERMANENTENTRYID)
                        Me._aCEType = CType(userEntryID.Type, Int32)
                        Me._userDN = userEntryID.Addr
                    End If
                Catch ex As Exception
                    Throw New FormatException("Cannot create the new ACE.  An error occurred trying to " + _
                                              "get the EntryID of the ACE; parameters: MemberID=" + CStr(Me._memberID) + "; " + _
                                              "Name=" + _name + "; Rights=" + Me._rights.ToString("X"))
                End Try
                ' Marks the entry new; LoadACEs and the Friend constructor call NotNew straight
                ' after construction.
                Me._entryID(0) = 1
            End Sub

            ''' <summary>
            ''' "anonymous" or "default" in any letter case gets member ID -1 or 0; any other name
            ''' keeps -2. The entry starts new, not dirty, with an empty payload.
            ''' </summary>
            Public Sub New(ByVal UserDN As String, ByVal Rights As AceRights, ByVal Roles As AceRoles)

                Me._isAnonymousUser = UserDN.Equals("anonymous", StringComparison.OrdinalIgnoreCase)
                If Me._isAnonymousUser Then Me._memberID = -1
                Me._isDefaultUser = UserDN.Equals("default", StringComparison.OrdinalIgnoreCase)
                If Me._isDefaultUser Then Me._memberID = 0

                Me._userDN = UserDN
                Me._rights = Rights Or Roles
                Me._entryID = New Byte(7) {}

                ' this flags this ACE as New
                Me._entryID(0) = 1

            End Sub

            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return _deleted
                End Get
            End Property

            Public ReadOnly Property ACEType() As ACETypes
                Get
                    Return _aCEType
                End Get
            End Property

            Public ReadOnly Property IsAnonymousUser() As Boolean
                Get
                    Return _memberID = -1
                End Get
            End Property

            Public ReadOnly Property IsDefaultUser() As Boolean
                Get
                    Return _memberID = 0
                End Get
            End Property

            Friend ReadOnly Property MemberID() As Long
                Get
                    Return _memberID
                End Get
            End Property

            Public Function IsNew() As Boolean
                ' The flag byte converts to Boolean, so any nonzero value reads as True.
                Return _entryID(0)
            End Function

            Friend Sub NotNew()
                _entryID(0) = 0
            End Sub

            Friend Property Dirty() As Boolean
                Get
                    Return _dirty
                End Get
                Set(ByVal value As Boolean)
                    _dirty = value
                End Set
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return _name
                End Get
            End Property

            Public Property Rights() As AceRights
                Get
                    Return CType(Me._rights, AceRights)
                End Get
                Set(ByVal value As AceRights)
                    ' (_rights = value) = True means not a change
                    ' thus dirty set to "false" 
                    ' 6/29/2007
                    If Not _dirty Then _dirty = Not (_rights = value)
                    _rights = value
                End Set
            End Property

            Public ReadOnly Property Role() As AceRoles
                Get
                    ' return a predefined role for only the apporpirate
                    ' PR_MEMBER_ROLE values
                    If IsNumeric(CType(Rights, AceRoles).ToString()) Then
                        Return AceRoles.Custom
                    Else
                        Return CType(Rights, AceRoles)
                    End If
                End Get
            End Property

            Public ReadOnly Property UserDN() As String
                Get
                    Return Me._userDN
                End Get
            End Property

            Public ReadOnly Property EntryID() As Byte()
                Get
                    ' need to trim the "flag" bytes added
                    ' 4-bytes for PR_ROWID and 4-bytes for PR_ROW_STATUS
                    Dim result() As Byte
                    ' Returns only the bytes after the header. With just the eight header bytes,
                    ' result is never assigned and Nothing is returned; a 48-byte array gives 40
                    ' bytes.
                    If Me._entryID.Length > 8 Then
                        ReDim result(Me._entryID.Length - 8 - 1)
                        Buffer.BlockCopy(Me._entryID, 8, result, 0, result.Length)
                    End If

                    Return result

                End Get
            End Property

            ''' <summary>
            ''' Replaces the payload while copying the eight header bytes, including the new flag,
            ''' into the new array. A Nothing or empty ID leaves only the header.
            ''' </summary>
            Friend Sub SetEntryID(ByVal ID() As Byte)
                If Me._entryID Is Nothing OrElse Me._entryID.Length = 0 Then
                    Me._entryID = New Byte(7) {}
                End If
                If ID Is Nothing OrElse ID.Length = 0 Then
                    Dim ar(7) As Byte
                    Buffer.BlockCopy(Me._entryID, 0, ar, 0, 8)
                    Me._entryID = New Byte(7) {}
                    Buffer.BlockCopy(ar, 0, Me._entryID, 0, 8)
                Else

                    Dim ar(7) As Byte

                    Buffer.BlockCopy(Me._entryID, 0, ar, 0, 8)
                    ReDim Me._entryID(ID.GetUpperBound(0) + 8)
                    Buffer.BlockCopy(ID, 0, Me._entryID, 8, ID.Length)
                    Buffer.BlockCopy(ar, 0, Me._entryID, 0, 8)
                End If

            End Sub

            Friend Sub SetMemberID(ByVal value As Long)
                Me._memberID = value
            End Sub

            ''' <summary>
            ''' True only when every requested bit is set: rights 3 has RightsReadItems (1), but
            ''' asking for 1 Or 8 gives False. Asking for RightsNone is always True.
            ''' </summary>
            Default Public ReadOnly Property HasRight(ByVal ACERights As AceRights) As Boolean
                Get
                    Return (Me._rights And ACERights) = ACERights
                End Get
            End Property

            ''' <summary>
            ''' Tests a role's whole mask the same way, so rights 1531 has RoleReviewer (1025) as
            ''' well as RoleOwner.
            ''' </summary>
            Public ReadOnly Property HasRole(ByVal AceRoles As AceRoles) As Boolean
                Get
                    Return (Me._rights And AceRoles) = AceRoles
                End Get
            End Property
        End Class

        ''' <summary>
        ''' LoadACEs passes 0 and 0 for status messages, and a 1-based row number with the row total
        ''' for each entry it collects.
        ''' </summary>
        Public Delegate Sub LoadAcesCallbackDelegate(ByVal msg As String, ByVal number As Int32, ByVal count As Int32)
    End Class

End Namespace
