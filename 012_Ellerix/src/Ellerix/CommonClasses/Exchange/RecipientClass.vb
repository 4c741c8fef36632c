' Holds a message's recipients as an array of RecipientClass snapshots, one per DataRow of the
' recipient table, whose column names are property tags in eight-digit hex. Reads come from that
' snapshot, while writes go straight to the message through ModifyRecipients. Add and a successful
' SaveChanges then call Refresh, which re-reads the table and rebuilds the array, so
' RecipientClass objects held from before are no longer in it. Option Compare Text makes string =
' tests here, such as column-name matches, case-insensitive.
Option Compare Text
Imports MAPI33
Imports MAPI33.MapiTypes
Imports System.Collections.Generic
Imports System.Text.Encoding
Namespace Ellerix.CommonClasses.Exchange

    Public Class RecipientsClass
        Implements System.Collections.IList
#Region "Class Declarations"
        ''' <summary>
        ''' One recipient row copied into a tag-keyed dictionary of PropertyClass objects.
        ''' Enumerating it yields those objects, and its ADRENTRY turns them back into a row for
        ''' ModifyRecipients.
        ''' </summary>
        Public Class RecipientClass
            Implements IEnumerable(Of PropertiesClass.PropertyClass)
#Region "Class Variables and Properties"

            Private _property As PropertiesClass.PropertyClass
            ''' <summary>
            ''' Keyed by the tag parsed from each column name; a tag is stored at most once, since
            ''' Dictionary.Add rejects duplicates.
            ''' </summary>
            Private recipProps As New Dictionary(Of MAPI33.Tags, PropertiesClass.PropertyClass)
            ''' <summary>
            ''' The same table passed in by the owning message; it is used only to find a MAPINAMEID
            ''' for a tag when a PropertyClass is built.
            ''' </summary>
            Private namedPropsTable As Dictionary(Of MAPI33.Tags, MAPI33.MAPINAMEID)
            ''' <summary>
            ''' Read from the row index column; Remove sends it back to MAPI to identify the row.
            ''' </summary>
            Private _index As Integer
            Private _entryID As MAPI33.ENTRYID

            ''' <summary>
            ''' Every column name must be a hex tag: the UInteger.Parse calls in the nameID lookup
            ''' run outside any Try, so a non-hex name ends construction with a FormatException.
            ''' </summary>
            Public Sub New(ByVal RecipientProperties As System.Data.DataRow, ByVal namedPropsTable As Dictionary(Of MAPI33.Tags, MAPI33.MAPINAMEID))
                Me.namedPropsTable = namedPropsTable
                For Each col As System.Data.DataColumn In RecipientProperties.Table.Columns
                    Try
                        ' &H30000003UI.ToString("X8") gives "30000003", which is matched against
                        ' the column name. Failure to build the entry ID is swallowed and leaves
                        ' _entryID as Nothing.
                        If col.ColumnName = &HFFF0102UI.ToString("X8") Then
                            _entryID = MAPI33.ENTRYID.Create(RecipientProperties(&HFFF0102UI.ToString("X8")))
                        End If
                    Catch
                    End Try
                    Try
                        ' Unlike the entry ID, a bad value here is fatal: the late-bound .value
                        ' read is wrapped in RecipientException.
                        If col.ColumnName = &H30000003UI.ToString("X8") Then
                            _index = RecipientProperties(&H30000003UI.ToString("X8")).value
                        End If
                    Catch ex As Exception
                        Throw New RecipientException("Could not create the recipient.  MAPI has returned an invalid Row Index.", ex)
                    End Try
                    Dim nameID As MAPINAMEID = Nothing
                    ' nameID stays Nothing for tags the message's table does not list.
                    If namedPropsTable.ContainsKey(UInteger.Parse(col.ColumnName, System.Globalization.NumberStyles.HexNumber)) Then nameID = namedPropsTable(UInteger.Parse(col.ColumnName, System.Globalization.NumberStyles.HexNumber))
                    ' Duplicate tags and failed PropertyClass constructions are dropped silently,
                    ' so the dictionary may hold fewer entries than the row has columns.
                    Try
                        recipProps.Add(UInteger.Parse(col.ColumnName, System.Globalization.NumberStyles.HexNumber), New PropertiesClass.PropertyClass(RecipientProperties(col.ColumnName), nameID))
                    Catch
                    End Try
                Next
            End Sub


            ''' <summary>
            ''' Builds a new ADRENTRY sized to the property count and fills it with each
            ''' MapiPropValue in dictionary enumeration order; SaveChanges reads it once per
            ''' recipient.
            ''' </summary>
            Friend ReadOnly Property ADRENTRY As MAPI33.ADRENTRY
                Get
                    Dim entry As New MAPI33.ADRENTRY(recipProps.Count)
                    Dim x As Integer = 0
                    For Each record As PropertiesClass.PropertyClass In recipProps.Values
                        entry.PropVals(x) = record.MapiPropValue
                        x += 1
                    Next
                    Return entry
                End Get
            End Property


            Public ReadOnly Property Index() As Integer
                Get
                    Return _index
                End Get
            End Property

            Public ReadOnly Property EntryID() As MAPI33.ENTRYID
                Get
                    Return _entryID
                End Get
            End Property

#End Region
#Region "Class Methods and Constructors"
            Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
                Return GetEnumerator()

            End Function
            Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of PropertiesClass.PropertyClass) Implements IEnumerable(Of PropertiesClass.PropertyClass).GetEnumerator
                Return New PropertyEnumerator(Me)
            End Function

            ''' <summary>
            ''' Exact-tag lookup only: there is no fallback to the other string type as in
            ''' PropExists, and a missing tag throws KeyNotFoundException.
            ''' </summary>
            Default Public ReadOnly Property [Property](ByVal Tag As MAPI33.Tags) As PropertiesClass.PropertyClass
                Get
                    Return recipProps(Tag)
                End Get
            End Property

            ''' <summary>
            ''' The low byte of a tag is its type, so a string property is found under either string
            ''' type. If a PT_STRING8 tag T is absent, T+1 is checked; if a PT_UNICODE tag is
            ''' absent, T-1 is checked.
            ''' </summary>
            Public Function PropExists(ByVal tag As MAPI33.Tags) As Boolean
                If (tag And &HFF) = MAPI33.PropTypes.PT_STRING8 AndAlso Not recipProps.ContainsKey(tag) Then
                    Return recipProps.ContainsKey(tag + 1)
                ElseIf (tag And &HFF) = MAPI33.PropTypes.PT_UNICODE AndAlso Not recipProps.ContainsKey(tag) Then
                    Return recipProps.ContainsKey(tag - 1)
                Else
                    Return recipProps.ContainsKey(tag)
                End If
            End Function

            ''' <summary>
            ''' Updates in place when the exact tag, or its twin of the other string type, is
            ''' stored, re-creating the value under the stored tag. Otherwise a new PropertyClass is
            ''' added. Changes stay local until SaveChanges, and every path that completes returns
            ''' True.
            ''' </summary>
            Public Function SetProperty(ByVal Tag As MAPI33.Tags, ByVal Value As Object) As Boolean
                If recipProps.ContainsKey(Tag) Then
                    recipProps(Tag).SetMapiValue(MapiTypes.Value.Create(Tag, Value))
                ElseIf (Tag And &HFF) = MAPI33.PropTypes.PT_STRING8 AndAlso recipProps.ContainsKey(Tag + 1) Then
                    recipProps(Tag + 1).SetMapiValue(MapiTypes.Value.Create(Tag + 1, Value))
                ElseIf (Tag And &HFF) = MAPI33.PropTypes.PT_UNICODE AndAlso recipProps.ContainsKey(Tag - 1) Then
                    recipProps(Tag - 1).SetMapiValue(MapiTypes.Value.Create(Tag - 1, Value))
                Else
                    Dim nameID As MAPINAMEID
                    If Me.namedPropsTable.ContainsKey(Tag) Then nameID = Me.namedPropsTable(Tag)
                    Me.recipProps.Add(Tag, New PropertiesClass.PropertyClass(MapiTypes.Value.Create(Tag, Value), nameID))
                End If
                Return True
            End Function

            ''' <summary>
            ''' Absent tags are ignored, and no string-type fallback is applied.
            ''' </summary>
            Public Sub RemoveProperty(ByVal tag As MAPI33.Tags)
                If recipProps.ContainsKey(tag) Then recipProps.Remove(tag)
            End Sub
#End Region
#Region "MAPI Property Enumerator"
            ''' <summary>
            ''' Walks recipProps.Values by position. Position starts at -1 and MoveNext advances it.
            ''' Current fetches the element with ElementAt, which scans from the start, so a full
            ''' pass costs time quadratic in the property count.
            ''' </summary>
            Public Class PropertyEnumerator
                Implements IDisposable
                Implements IEnumerator(Of PropertiesClass.PropertyClass)
                Private Position As Integer = -1
                Private tags() As MAPI33.Tags
                Private thatObject As RecipientClass
                Private theProperty As PropertiesClass.PropertyClass

                Public Sub New(ByVal theObject As RecipientClass)
                    thatObject = theObject
                End Sub

                Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                    Position += 1
                    ' Past the end the function exits without a Return, so it yields the default
                    ' False.
                    If thatObject.recipProps.Count <> 0 AndAlso Position < thatObject.recipProps.Count Then
                        Return True
                    End If
                End Function

                Public Sub Dispose() Implements IDisposable.Dispose
                End Sub

                Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                    Position = -1
                End Sub

                Public ReadOnly Property Current() As PropertiesClass.PropertyClass Implements IEnumerator(Of PropertiesClass.PropertyClass).Current
                    Get
                        ' Reading Current before the first MoveNext, or after MoveNext has
                        ' returned False, throws.
                        If Position = -1 OrElse Position >= thatObject.recipProps.Count Then
                            Throw New IndexOutOfRangeException("No current object yet exists")
                        Else
                            theProperty = thatObject.recipProps.Values.ElementAt(Position)
                        End If
                        Return theProperty
                    End Get
                End Property

                Private ReadOnly Property _Current() As Object Implements System.Collections.IEnumerator.Current
                    Get
                        Return Me.Current
                    End Get
                End Property
            End Class
#End Region

            ''' <summary>
            ''' Raised by the RecipientClass constructor when the row index column cannot be read.
            ''' </summary>
            <Serializable()> _
            Public Class RecipientException
                Inherits MapiException
                Public Sub New()
                    MyBase.New()
                End Sub

                Public Sub New(ByVal message As String)
                    MyBase.New(message)
                End Sub

                Public Sub New(ByVal message As String, ByVal innerException As Exception)
                    MyBase.New(message, innerException)
                End Sub

                Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                    MyBase.New(info, context)
                End Sub

            End Class

        End Class

#End Region
#Region "Class Variables and Properties"
        ''' <summary>
        ''' Snapshot of the recipient table: replaced whole by RefreshFromTable and emptied by
        ''' Clear.
        ''' </summary>
        Private theseRecipients() As RecipientClass
        Private thatMessage As MessagesClass.MessageClass
        ''' <summary>
        ''' Set by OpenRecipientTable and disposed by CloseRecipientTable when recipientTableIsOpen
        ''' is True.
        ''' </summary>
        Private thisRecipientTable As IMAPITable
        Private recipientTableIsOpen As Boolean
#End Region

#Region "Class Methods and Constructors"


        Public Sub New(ByVal RecipientsTable As System.Data.DataTable, ByVal theMessage As MessagesClass.MessageClass)
            Me.thatMessage = theMessage
            RefreshFromTable(RecipientsTable)
        End Sub

        Private Sub RefreshFromTable(ByVal table As System.Data.DataTable)
            ' An empty table gives ReDim a bound of -1, a zero-length array, so Count reports 0.
            ReDim theseRecipients(table.Rows.Count - 1)
            For x As Integer = 0 To table.Rows.Count - 1
                theseRecipients(x) = New RecipientClass(table.Rows(x), Me.thatMessage.namedPropsTable)
            Next
        End Sub
        ''' <summary>
        ''' Exceptions are stored on the message through SetLastException and not rethrown. In that
        ''' case thistbl stays Nothing and the snapshot is left as it was.
        ''' </summary>
        Public Sub Refresh()
            Dim temptbl As IMAPITable
            Dim thistbl As System.Data.DataTable = Nothing
            Try
                If Success(thatMessage.thisMessage.GetRecipientTable(Nothing, temptbl)) Then
                    ' Using disposes the MAPI table as soon as it has been copied into a
                    ' DataTable.
                    Using temptbl
                        thistbl = GetTableAsDataTable(temptbl, False, Nothing, Nothing)
                    End Using
                End If
            Catch ex As Exception
                Me.thatMessage.SetLastException(ex)
            End Try
            If thistbl IsNot Nothing Then RefreshFromTable(thistbl)
        End Sub
        ''' <summary>
        ''' Sends every recipient back as a full ADRENTRY in one ModifyRecipients call with flag
        ''' value 4. The snapshot is re-read only on Success; otherwise local edits stay in place
        ''' and False is returned.
        ''' </summary>
        Public Function SaveChanges() As Boolean
            Dim chRis As New List(Of MAPI33.ADRENTRY)
            For Each r As RecipientClass In theseRecipients
                chRis.Add(r.ADRENTRY)

            Next
            If thatMessage.thisMessage.ModifyRecipients(4, chRis.ToArray) = MAPI33.Error.Success Then
                Refresh()
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Only RecipientClass values are accepted, and they are re-added by their EntryID. The
        ''' result is the matching recipient's position in the refreshed array, or -1 for another
        ''' type or no match.
        ''' </summary>
        Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
            If TypeOf value Is RecipientClass Then
                Dim added As RecipientClass = Add(DirectCast(value, RecipientClass).EntryID)
                If added IsNot Nothing Then Return System.Array.IndexOf(theseRecipients, added)
            End If
            Return -1
        End Function

        Private Function OpenRecipientTable() As Boolean
            recipientTableIsOpen = thatMessage.thisMessage.GetRecipientTable(Nothing, thisRecipientTable) = MAPI33.Error.Success
            ' SuppressFinalize leaves release of the table to CloseRecipientTable.
            If recipientTableIsOpen Then GC.SuppressFinalize(thisRecipientTable)
            Return recipientTableIsOpen
        End Function
        Private Function CloseRecipientTable() As Boolean
            If recipientTableIsOpen Then thisRecipientTable.Dispose()
        End Function

        Public Function Add(ByVal Recipient As RecipientClass) As Boolean
            Return (Add(Recipient.EntryID) IsNot Nothing)
        End Function

        ''' <summary>
        ''' DirectCast requires an ABUSERPERMANENTENTRYID and throws InvalidCastException for any
        ''' other entry ID type. The Addr, prefixed with "=", is resolved to properties through the
        ''' session, added with flag value 2, and the table is then re-read whatever the call
        ''' returned.
        ''' </summary>
        Public Function Add(ByVal RecipientEntryID As MAPI33.ENTRYID) As RecipientClass
            Dim strTmp As String = "=" & DirectCast(RecipientEntryID, MAPI33.EntryIds.ABUSERPERMANENTENTRYID).Addr
            Dim pVals() As Value = thatMessage.thatStore.thatSession.ResolveNameToProps(strTmp, 0)
            Dim chRi As New ADRENTRY(pVals.Length)
            chRi.PropVals = pVals
            Dim mr As MAPI33.Error = thatMessage.thisMessage.ModifyRecipients(2, New ADRENTRY() {chRi})
            Refresh()
            ' Compares each Addr case-insensitively with strTmp minus its "=" (for example "=X"
            ' gives "X"). Returns Nothing if none match, and every recipient's EntryID must cast
            ' to ABUSERPERMANENTENTRYID for the search to complete.
            Return theseRecipients.FirstOrDefault(Function(__) (DirectCast(__.EntryID, MAPI33.EntryIds.ABUSERPERMANENTENTRYID).Addr).Equals(strTmp.Substring(1), StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains

        End Function


        ''' <summary>
        ''' Enumerates the array snapshot, so recipient changes made through MAPI since the last
        ''' Refresh are not seen.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return theseRecipients.GetEnumerator
        End Function

        Private Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf

        End Function

        ''' <summary>
        ''' Removes every snapshot recipient in one ModifyRecipients call with flag value 8, naming
        ''' each row only by PR_ROWID. The indexer throws KeyNotFoundException for a recipient
        ''' without that property.
        ''' </summary>
        Public Sub Clear() Implements System.Collections.IList.Clear
            Dim chRis As New List(Of MAPI33.ADRENTRY)
            Dim tracker As Session.MapiCallResultsTracker
            For Each r As RecipientClass In theseRecipients
                chRis.Add(New MAPI33.ADRENTRY(1) _
                      With {.PropVals = New MAPI33.MapiTypes.Value() {MAPI33.MapiTypes.Value.Create(MAPI33.Tags.PR_ROWID, r(MAPI33.Tags.PR_ROWID).ValueAsInt32)}})
            Next
            ' tracker is passed to ThrowErrorOnFail with the call result; it stays unassigned when
            ' thatMessage is Nothing.
            If thatMessage IsNot Nothing Then tracker = thatMessage.thatStore.Session.CallResultsTracker

            ThrowErrorOnFail(thatMessage.thisMessage.ModifyRecipients(8, chRis.ToArray), tracker)
            ' The array is emptied only once ThrowErrorOnFail returns, giving Count 0 without a
            ' re-read.
            ReDim theseRecipients(-1)
        End Sub

        Private Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo

        End Sub

        Private Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert

        End Sub


        Public Function Remove(ByVal Recipient As RecipientClass) As Boolean

        End Function
        ''' <summary>
        ''' Matches entry IDs by decoding both byte arrays with Encoding.Default, turning nulls into
        ''' spaces and comparing with case ignored. The first match is removed by its row index with
        ''' flag value 8.
        ''' </summary>
        Public Function Remove(ByVal RecipientEntryID As MAPI33.ENTRYID) As Boolean
            For Each MyRecipient As RecipientClass In theseRecipients
                If String.Compare(System.Text.Encoding.Default.GetString(New MapiBinary(Tags.PR_ENTRYID, RecipientEntryID).Value).Replace(vbNullChar, " "), _
                                  System.Text.Encoding.Default.GetString(New MapiBinary(Tags.PR_ENTRYID, MyRecipient.EntryID).Value).Replace(vbNullChar, " "), True) = 0 Then

                    Dim _to_remove As New ADRENTRY(1)
                    _to_remove.PropVals(0) = Value.Create(Tags.PR_ROWID, MyRecipient.Index)
                    Dim hr As MAPI33.Error = thatMessage.thisMessage.ModifyRecipients(8, New ADRENTRY() {_to_remove})
                    ' The snapshot is not re-read here, so Count includes the removed recipient
                    ' until Refresh runs. If nothing matches, the loop ends and the function
                    ' yields False.
                    Return hr = MAPI33.Error.Success
                End If
            Next
        End Function


        Private Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove

        End Sub

        Private Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt

        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
            Get
                Return theseRecipients.Length

            End Get
        End Property

        Private ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
            Get

            End Get
        End Property

        Private ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
            Get

            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get

            End Get
        End Property

        Private Property Values(ByVal index As Integer) As Object Implements System.Collections.IList.Item
            Get

            End Get
            Set(ByVal value As Object)

            End Set
        End Property

        Private ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get

            End Get
        End Property
#End Region
    End Class

End Namespace
