Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>
    ''' Helpers shared by the MAPI classes: result checks, reading values and tables, and the parts of
    ''' entry IDs the copy code records.
    ''' </summary>
    Public NotInheritable Class Utility

        ''' <summary>A tag and its value, as ConfigureService takes them.</summary>
        Public Class MapiProp
            Public ReadOnly Value As MapiTypes.Value
            Public Sub New(ByVal tag As MAPI33.Tags, ByVal value As Object)
                ' The tag and value are combined once, when the object is built; the field is
                ' read-only, so the pair stays fixed afterwards.
                Me.Value = MapiTypes.Value.Create(tag, value)
            End Sub
        End Class

        ''' <summary>Holds a named mutex for as long as it is not disposed.</summary>
        Public Class MutexThis
            Implements IDisposable
            ''' <summary>
            ''' The held mutex, or Nothing once Dispose has run; Dispose checks it so that a second
            ''' call does nothing.
            ''' </summary>
            Private m As Threading.Mutex
            Public Sub New(ByVal Name As String)
                Try
                    ' Colons and backslashes in the name become underscores, e.g. "C:\x" becomes
                    ' "C__x", because a backslash in a mutex name is read as a namespace prefix
                    ' such as Global\.
                    m = New Threading.Mutex(False, Name.Replace(":", "_").Replace("\", "_"))
                    ' WaitOne has no timeout, so the constructor blocks until any other holder
                    ' releases the mutex.
                    m.WaitOne()
                Catch ex As Threading.AbandonedMutexException
                End Try
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
                If m IsNot Nothing Then
                    ' ReleaseMutex throws if the calling thread does not own the mutex, so its
                    ' errors are swallowed and the handle is still disposed.
                    Try : m.ReleaseMutex() : Catch : End Try
                    m.Dispose()
                    m = Nothing
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Shared across all threads: the number of Initialize calls not yet matched by
        ''' Uninitialize.
        ''' </summary>
        Private Shared _initializeCount As Integer

        ''' <summary>MAPI is initialized once per process; the count pairs Initialize with Uninitialize.</summary>
        Public Shared Sub Initialize(ByVal ProfileKey As Microsoft.Win32.RegistryKey, ByVal CalledFromOtherThanMainThread As Boolean, ByVal Service As Boolean)
            ' Interlocked.Increment makes concurrent calls each count once.
            Threading.Interlocked.Increment(_initializeCount)
        End Sub

        Public Shared Sub Initialize(ByVal CalledFromOtherThanMainThread As Boolean, ByVal Service As Boolean)
            Initialize(Nothing, CalledFromOtherThanMainThread, Service)
        End Sub

        Public Shared Sub Uninitialize(ByVal CalledFromOtherThanMainThread As Boolean)
            ' An Uninitialize with no outstanding Initialize leaves the count at zero.
            If _initializeCount > 0 Then Threading.Interlocked.Decrement(_initializeCount)
        End Sub

        ''' <summary>True for success and for the warnings (codes without the severity bit).</summary>
        Public Shared Function Success(ByVal hr As MAPI33.Error) As Boolean
            ' Only bit 31 decides. For example, 0x00040380 has it clear and counts as success,
            ' while 0x80004005 has it set and fails.
            Return (CUInt(hr) And &H80000000UI) = 0
        End Function

        Public Shared Sub ThrowErrorOnFail(ByVal hr As MAPI33.Error, ByVal tracker As Session.MapiCallResultsTracker)
            ThrowErrorOnFail(hr, Nothing, tracker)
        End Sub

        Public Shared Sub ThrowErrorOnFail(ByVal hr As MAPI33.Error, ByVal message As String, ByVal tracker As Session.MapiCallResultsTracker)
            ' Every result, successes included, goes to the tracker before the check, so it is
            ' recorded even when an exception follows.
            If tracker IsNot Nothing Then tracker.AddResult(hr)
            If Not Success(hr) Then
                ' With no message given, both the enum name and the hex code are used, giving text
                ' such as "... [0x80004005]".
                If String.IsNullOrEmpty(message) Then message = "MAPI call failed with " & hr.ToString & " [0x" & hr.ToString("X") & "]"
                Throw New MapiException(message, CUInt(hr))
            End If
        End Sub

        Private Shared Function Raw(ByVal v As Object) As Object
            ' A MapiError stands for a property that came back as an error; it is mapped to
            ' Nothing so the Get helpers return their defaults instead of failing.
            If v Is Nothing OrElse TypeOf v Is MapiTypes.MapiError Then Return Nothing
            If TypeOf v Is MapiTypes.Value Then Return v.Value
            Return v
        End Function

        Public Shared Function GetString(ByVal v As Object) As String
            Dim r = Raw(v)
            ' ToString turns non-string values such as numbers into text; a missing value gives
            ' Nothing.
            Return If(r Is Nothing, Nothing, r.ToString)
        End Function

        Public Shared Function GetBinary(ByVal v As Object) As Byte()
            ' TryCast gives Nothing for any value that is not a byte array, instead of throwing.
            Return TryCast(Raw(v), Byte())
        End Function

        Public Shared Function GetInteger(ByVal v As Object) As Integer
            Dim r = Raw(v)
            ' A missing value gives 0, but CInt still throws for a value outside the Integer range
            ' or one that is not numeric.
            Return If(r Is Nothing, 0, CInt(r))
        End Function

        Public Shared Function GetLong(ByVal v As Object) As Long
            Dim r = Raw(v)
            Return If(r Is Nothing, 0L, CLng(r))
        End Function

        Public Shared Function GetBoolean(ByVal v As Object) As Boolean
            Dim r = Raw(v)
            ' AndAlso short-circuits, so a missing value is False without CBool running.
            Return r IsNot Nothing AndAlso CBool(r)
        End Function

        Public Shared Function GetDate(ByVal v As Object) As Date
            Dim r = Raw(v)
            ' Date.MinValue marks a missing date, so callers should compare against it.
            Return If(r Is Nothing, Date.MinValue, CDate(r))
        End Function

        Public Shared Function TagsArray(ByVal ParamArray tags() As MAPI33.Tags) As MAPI33.Tags()
            ' ParamArray lets callers write TagsArray(a, b, c) to get an array inline.
            Return tags
        End Function

        ''' <summary>All rows of a table as values(row, column), in the table's columns.</summary>
        Public Shared Function GetTableRows(ByVal table As MAPI33.IMAPITable, ByVal sess As Session, ByVal Columns() As MAPI33.Tags) As MapiTypes.Value(,)
            ' With Columns set to Nothing, the table keeps its current column set.
            If Columns IsNot Nothing Then ThrowErrorOnFail(table.SetColumns(Columns, 0), If(sess Is Nothing, Nothing, sess.CallResultsTracker))
            Dim rows As MapiTypes.Value(,) = Nothing
            ' Integer.MaxValue asks for all rows from the table's current position in one call; no
            ' SeekRow is done, so rows already passed are not returned.
            ThrowErrorOnFail(table.QueryRows(Integer.MaxValue, 0, rows), If(sess Is Nothing, Nothing, sess.CallResultsTracker))
            Return rows
        End Function

        Public Shared Function GetTableRows(ByVal table As MAPI33.IMAPITable, ByVal sess As Session, ByVal Unicode As Boolean, ByVal Restriction As MapiRestrictions.Restriction) As MapiTypes.Value(,)
            If Restriction IsNot Nothing Then ThrowErrorOnFail(table.Restrict(Restriction, 0), If(sess Is Nothing, Nothing, sess.CallResultsTracker))
            ' Passing Nothing for the columns keeps whatever columns the table already has.
            Return GetTableRows(table, sess, CType(Nothing, MAPI33.Tags()))
        End Function

        ''' <summary>One column of a table as a list, read in batches.</summary>
        Public Shared Function GetListFromTable(Of T)(ByVal table As MAPI33.IMAPITable, ByVal Column As MAPI33.Tags, ByVal Restriction As MapiRestrictions.Restriction, ByVal BatchSize As Integer, ByVal sess As Session) As T()
            If Restriction IsNot Nothing Then table.Restrict(Restriction, 0)
            table.SetColumns(New MAPI33.Tags() {Column}, 0)
            Dim result As New List(Of T)
            Do
                Dim rows As MapiTypes.Value(,) = Nothing
                ' Math.Max keeps the batch size at least 1, so a BatchSize of 0 or less reads one
                ' row at a time; the loop ends on the first empty batch.
                ThrowErrorOnFail(table.QueryRows(Math.Max(1, BatchSize), 0, rows), If(sess Is Nothing, Nothing, sess.CallResultsTracker))
                If rows.GetLength(0) = 0 Then Exit Do
                For r = 0 To rows.GetUpperBound(0)
                    Dim v = Raw(rows(r, 0))
                    ' Rows whose value is missing or an error are skipped, so the result can be
                    ' shorter than the table.
                    If v Is Nothing Then Continue For
                    If GetType(T) Is GetType(MAPI33.ENTRYID) Then
                        ' For ENTRYID the raw bytes are wrapped with ENTRYID.Create; any other T
                        ' is converted with CType, which throws if the value does not fit.
                        result.Add(CType(CObj(MAPI33.ENTRYID.Create(DirectCast(v, Byte()))), T))
                    Else
                        result.Add(CType(v, T))
                    End If
                Next
            Loop
            Return result.ToArray
        End Function

        ''' <summary>A table as a DataTable: one column per tag, named by the tag in 8 hex digits,
        ''' holding the MAPI values.</summary>
        Public Shared Function GetTableAsDataTable(ByVal table As MAPI33.IMAPITable, ByVal Unicode As Boolean, ByVal Restriction As MapiRestrictions.Restriction, ByVal Columns() As MAPI33.Tags) As DataTable
            If Restriction IsNot Nothing Then table.Restrict(Restriction, 0)
            If Columns IsNot Nothing Then table.SetColumns(Columns, 0)
            Dim cols() As MAPI33.Tags = Nothing
            ' QueryColumns returns the column set actually in force after SetColumns, and that set
            ' defines the DataTable columns.
            table.QueryColumns(0, cols)
            ' No session is passed, so nothing is tracked, but failures still throw.
            Dim rows As MapiTypes.Value(,) = GetTableRows(table, Nothing, CType(Nothing, MAPI33.Tags()))
            Dim dt As New DataTable
            For Each c In cols
                ' Each column is named by its tag in 8 hex digits, e.g. 0x0037001F gives
                ' "0037001F"; a repeated tag adds only one column.
                If Not dt.Columns.Contains(CUInt(c).ToString("X8")) Then dt.Columns.Add(CUInt(c).ToString("X8"), GetType(Object))
            Next
            For r = 0 To rows.GetUpperBound(0)
                Dim newRow = dt.NewRow
                ' Math.Min caps the copy at whichever is smaller, the row width or the DataTable
                ' column count, so neither index runs past its end; values are placed by position.
                For c = 0 To Math.Min(rows.GetUpperBound(1), dt.Columns.Count - 1)
                    newRow(c) = rows(r, c)
                Next
                dt.Rows.Add(newRow)
            Next
            Return dt
        End Function

        Public Shared Function GetTableAsDataTable(ByVal table As MAPI33.IMAPITable, ByVal Columns() As MAPI33.Tags) As DataTable
            ' Applies no restriction and uses no Unicode flag.
            Return GetTableAsDataTable(table, False, Nothing, Columns)
        End Function

        ''' <summary>The 6-byte global counter of a folder entry ID (bytes 38 to 43), as a number.</summary>
        Public Shared Function GetGlobalCounterFromFolderID(ByVal FolderID As MAPI33.ENTRYID) As Long
            ' The counter is read from the entry ID's bytes by the ExchangeFolderEntryID class.
            Return (New MapiNET.EIDs.ExchangeFolderEntryID With {.Bytes = FolderID.ab}).FolderGlobalCounter
        End Function

        ''' <summary>The 6-byte global counter of the message in a message entry ID (bytes 62 to 67).</summary>
        Public Shared Function GetGlobalCounterFromMessageID(ByVal MessageID As MAPI33.ENTRYID) As Long
            Return (New MapiNET.EIDs.ExchangeMessageEntryID With {.Bytes = MessageID.ab}).MessageGlobalCounter
        End Function

        Public Shared Function HexStringToBytes(ByVal hex As String) As Byte()
            ' The parsing of the hex text is left to ENTRYID.Create.
            Return MAPI33.ENTRYID.Create(hex).ab
        End Function

        Public Shared Function EntryIDToBytes(ByVal eid As MAPI33.ENTRYID) As Byte()
            ' A Nothing entry ID gives Nothing rather than throwing.
            Return If(eid Is Nothing, Nothing, eid.ab)
        End Function

    End Class

End Namespace
