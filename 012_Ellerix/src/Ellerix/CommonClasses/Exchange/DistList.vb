' Defines an exception that carries an entry ID, a distribution list wrapper, a change-tracked
' item record with a serializable subclass, and a builder for sort orders. The distribution list
' constructor reads the list's contents table once and keeps its members' entry IDs as a snapshot,
' which Members later wraps. DupeTableItem stores modified date, subject, parent folder ID and
' entry ID, and its setters raise a dirty flag when a value changes. SortCriteria records
' properties and directions in the order they are added, and SortSet turns them into a MAPI
' SortOrderSet.
Imports System.Runtime.InteropServices
Imports MAPI33
Imports MAPI33.MapiTypes
Imports MAPI33.Tags
Imports Ellerix.CommonClasses.Exchange

Namespace Ellerix.CommonClasses.Exchange

    Public Class LongTermEntryIDExpectedException
        Inherits System.Exception

        Public EntryID As ENTRYID

        Public Sub New(ByVal entryID As ENTRYID)
            Me.EntryID = entryID
        End Sub
    End Class

    Public Class DistListEntry
        Inherits AddressEntryClass

        Private _members As ENTRYID()

        ''' <summary>
        ''' The member array is filled only when GetContentsTable succeeds; otherwise it is left
        ''' unassigned.
        ''' </summary>
        Public Sub New(ByVal MapiDistList As IDistList, ByVal sess As Session, Optional ByVal DisposeOnError As Boolean = False)
            MyBase.New(MapiDistList, sess, DisposeOnError)
            Dim objTable As IMAPITable
            Dim objRes As New MapiResult(MapiDistList.GetContentsTable(Nothing, objTable))
            If objRes.Success Then
                Dim intCount As Integer
                objTable.GetRowCount(intCount)
                ' Sized from the row count, so 3 rows give indices 0 to 2, and 0 rows give ReDim
                ' to -1, which is an empty array.
                ReDim _members(intCount - 1)

                Dim intCounter As Integer
                Try
                ' Each row's PR_ENTRYID binary becomes one ENTRYID, stored in table order.
                For Each entry As MapiBinary In Utility.GetTableRows(objTable, sess, Utility.TagsArray(PR_ENTRYID))
                    _members(intCounter) = ENTRYID.Create(entry)
                    intCounter += 1
                Next
                Finally
                ' The Finally block disposes the table even if reading the rows or converting an
                ' entry throws.
                objTable.Dispose()
                End Try
            End If
            objRes = Nothing
        End Sub

        Public ReadOnly Property Members(ByVal MapiSession As Session) As MembersClass
            Get
                ' Each access builds a new MembersClass from the stored snapshot, using the
                ' session the caller passes rather than the one given to the constructor.
                Return New MembersClass(_members, MapiSession)
            End Get
        End Property

    End Class

    Public Class DupeTableItem

        ''' <summary>
        ''' Raised by the EntryID, Modified and Subject setters; nothing shown here clears it.
        ''' </summary>
        Friend dirty As Boolean
        Friend _entryID As String
        Friend _modified As Date
        Friend _subject As String
        Friend _parentFolderEntryID As String

        ''' <summary>
        ''' Do not use this constructor
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(modified As Date, subject As String, parentFolderEntryID As String, EntryID As String)
            _modified = modified
            ' Dates earlier than 1/1/1601 are raised to that value, so Date.MinValue is stored as
            ' 1/1/1601.
            If _modified < #1/1/1601# Then _modified = #1/1/1601#
            _subject = subject
            ' Interning lets items from the same folder share one string instance. Passing Nothing
            ' here throws ArgumentNullException.
            _parentFolderEntryID = String.Intern(parentFolderEntryID)
            _entryID = EntryID
        End Sub

        Public Property EntryID As String
            Get
                Return _entryID
            End Get
            Set(value As String)
                ' The dirty flag stays raised once any assignment changes a value, so setting back an
                ' equal value does not clear a flag raised by an earlier change.
                dirty = dirty Or Not _entryID.Equals(value)
                _entryID = value
            End Set
        End Property

        ''' <summary>
        ''' Last modification date and time
        ''' </summary>
        Public Property Modified As Date
            Get
                Return _modified
            End Get
            Set(value As Date)
                ' The comparison runs before clamping. If 1/1/1601 is stored and Date.MinValue is
                ' assigned, dirty becomes True even though the stored date stays 1/1/1601.
                dirty = dirty Or Not _modified.Equals(value)
                _modified = value
                If _modified < #1/1/1601# Then _modified = #1/1/1601#
            End Set
        End Property

        ''' <summary>
        ''' Subject
        ''' </summary>
        ''' <value>The subject property is OrdinalInsensitve</value>
        Public Property Subject As String
            Get
                Return _subject
            End Get
            Set(value As String)
                ' The comparison ignores case, so changing "Re: hi" to "RE: HI" stores the new
                ' casing without raising dirty.
                dirty = dirty Or Not _subject.Equals(value, StringComparison.OrdinalIgnoreCase)
                _subject = value
            End Set
        End Property

        ''' <summary>
        ''' Found in which folder
        ''' </summary>
        Public ReadOnly Property ParentFolderEntryID As String
            Get
                ' The getter interns again, so callers get the shared instance.
                Return String.Intern(_parentFolderEntryID)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Internally used
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never) _
     , System.ComponentModel.Browsable(False)> _
    Public Class SerializableDupeTableItem
        Inherits DupeTableItem

        Private _sourceEntryID As String

        Private Sub New()
            ' The base constructor clamps Date.MinValue to 1/1/1601 and uses empty strings for the
            ' other fields.
            MyBase.New(Date.MinValue, "", "", "")
        End Sub

        Friend Sub New(Table As DupeTableItem, SourceEntryID As String)
            ' Values are copied through the public getters, so the clamped date and interned
            ' folder ID carry over. The dirty flag is not copied and starts as False.
            MyBase.New(Table.Modified, Table.Subject, Table.ParentFolderEntryID, Table.EntryID)
            _sourceEntryID = SourceEntryID
        End Sub

        Public Property SourceEntryID As String
            Get
                Return _sourceEntryID
            End Get
            Set(value As String)
                ' Unlike the base setters, this one does not touch dirty.
                _sourceEntryID = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Sorts in the particular order
    ''' </summary>
    Public Class SortCriteria

        ''' <summary>
        ''' Position in the list sets sort priority: the first entry is the primary key.
        ''' </summary>
        Private _criteria As List(Of Criteria)

        Private Structure Criteria
            Public Prop As Tags
            Public Descending As Boolean

            Public Sub New(prop As Tags, Optional descending As Boolean = False)
                Me.Prop = prop
                Me.Descending = descending
            End Sub
        End Structure

        Public Sub New()
            _criteria = New List(Of Criteria)
        End Sub

        Public Sub Reset()
            _criteria.Clear()
        End Sub

        ''' <summary>
        ''' Add sort properties in particular order if the callee desires to sort the items. 
        ''' </summary>
        Public Sub AddAscending(Prop As Tags)
            _criteria.Add(New Criteria(Prop))
        End Sub

        ''' <summary>
        ''' Add sort properties in particular order if the callee desires to sort the items. 
        ''' </summary>
        Public Sub AddDescending(Prop As Tags)
            _criteria.Add(New Criteria(Prop, True))
        End Sub

        Friend ReadOnly Property SortSet As SortOrderSet
            Get
                ' One segment is made per criterion, in the order added. AddDescending(A) then
                ' AddAscending(B) gives segment 0 as A descending and segment 1 as B ascending, so
                ' B only orders rows that tie on A.
                Dim sortSetResult As New SortOrderSet(_criteria.Count)
                For i As Integer = 0 To _criteria.Count - 1
                    sortSetResult.Segments(i) = New SortOrder()
                    If _criteria(i).Descending Then
                        sortSetResult.Segments(i).Order = SortOrder.TYPE.Descending
                    Else
                        sortSetResult.Segments(i).Order = SortOrder.TYPE.Ascending
                    End If
                    sortSetResult.Segments(i).Tag = CType(_criteria(i).Prop, MAPI33.Tags)
                Next
                Return sortSetResult
            End Get
        End Property
    End Class
End Namespace
