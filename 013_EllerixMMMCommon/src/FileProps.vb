' Keeps a case-insensitive dictionary of named values and saves it to, or loads it from, one
' binary file whose path is fixed at construction. Callers use SetProp, GetProp, RemoveProp and
' HasProp, where changes mark the object dirty, then call WriteDataToFIle to persist the values.
' GetDatafromFile replaces the in-memory values with the file's contents and clears the dirty
' flag. Unless opened only for reading, the object holds a named system mutex derived from the
' path from construction until Dispose, so other writable instances for the same file wait in
' their constructor, even in other processes. The file starts with a __PROPLEN__ marker and an
' entry count, then holds each entry's name, type full name and value; files without the marker
' are read in an older layout.
Imports System.IO
Imports System.Threading

Public Class FileProps
    Implements IDisposable


    Private _File As String
    ''' <summary>
    ''' Keys ignore case, so "Name" and "NAME" address the same entry; the constructor replaces this
    ''' dictionary with another one that also ignores case.
    ''' </summary>
    Private _Data As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Stays Nothing for read-only instances; otherwise it owns the mutex until Dispose.
    ''' </summary>
    Private _M As MutexThis = Nothing
    Private _OnlyReading As Boolean = False

    ''' <summary>
    ''' Copies every entry into a new dictionary that, unlike _Data, compares keys case-sensitively;
    ''' values are not cloned. Returns Nothing if copying throws, for example after Dispose has set
    ''' _Data to Nothing.
    ''' </summary>
    Public ReadOnly Property CopyAllDataToNewDictionary() As Dictionary(Of String, Object)
        Get
            Try
                Dim ret As New Dictionary(Of String, Object)
                For Each di As Object In _Data
                    ret.Add(di.key, di.value)
                Next

                Return ret
            Catch ex As Exception
                Return Nothing
            End Try
        End Get

    End Property

    Public ReadOnly Property File() As String
        Get
            Return _File
        End Get
    End Property

    Public Sub New(ByVal File As String, Optional ByVal OnlyReading As Boolean = False)
        _File = String.Copy(File)
        _Data = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        If Not OnlyReading Then
            ' Constructing MutexThis blocks until the path-derived mutex is free, so this
            ' constructor can wait indefinitely.
            _M = New MutexThis(String.Copy(_File))
        End If

        _OnlyReading = OnlyReading
    End Sub

    Public ReadOnly Property PropNames() As String()
        Get
            ' Returns a snapshot of the keys, so the array is unaffected by later additions or
            ' removals.
            Return New List(Of String)(_Data.Keys()).ToArray()
        End Get
    End Property

    Public Function SetProp(ByVal Name As String, ByVal Value As Object) As Boolean
        ' These two names are the marker strings of the file layout. The comparison here is
        ' case-sensitive even though _Data is not.
        If Name = "__PROPLEN__" OrElse Name = "__USING_OLD_PROPS_METHOD__" Then
            Throw New NotSupportedException("Cannot use the reserved name of __PROPLEN__ or __USING_OLD_PROPS_METHOD__ for property names")
        End If
        Return SetData(Name, Value)
    End Function

    ''' <summary>
    ''' Adds or overwrites the value and sets the dirty flag either way, even if the value is
    ''' unchanged. Returns False only when the dictionary throws, such as for a Nothing name.
    ''' </summary>
    Private Function SetData(ByVal Name As String, ByVal Value As Object) As Boolean
        Try
            If _Data.ContainsKey(Name) Then
                _dirty = True
                _Data.Item(Name) = Value
            Else
                _dirty = True
                _Data.Add(Name, Value)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing name and a stored Nothing both return Nothing; HasProp tells them apart.
    ''' </summary>
    Public Function GetProp(ByVal Name As String) As Object
        If _Data.ContainsKey(Name) Then
            Return _Data(Name)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns True whether or not the name existed; the dirty flag is set only when an entry is
    ''' actually removed.
    ''' </summary>
    Public Function RemoveProp(ByVal Prop As String) As Boolean
        If _Data Is Nothing Then
            Return True
        End If
        If _Data.ContainsKey(Prop) Then
            _dirty = True
            _Data.Remove(Prop)
            Return True
        Else
            Return True 
        End If
    End Function

    Public Function HasProp(ByVal Prop As String) As Boolean
        If _Data Is Nothing Then
            Return False
        End If
        Return _Data.ContainsKey(Prop)
    End Function

    Private _dirty As Boolean
    Public ReadOnly Property Dirty() As Boolean
        Get
            Return _dirty
        End Get
    End Property
    ''' <summary>
    ''' With ThrowExceptionIfDirty set, unsaved changes raise an exception instead of being
    ''' discarded; otherwise they are lost once the file is read. A missing file returns True and
    ''' leaves the current values and dirty flag untouched.
    ''' </summary>
    Public Function GetDatafromFile(Optional ByVal ThrowExceptionIfDirty As Boolean = False) As Boolean
        If _dirty AndAlso ThrowExceptionIfDirty Then
            Throw New Exception("FileProps has unsaved changes")
        End If
        If System.IO.File.Exists(_File) Then
            ' Values are cleared before reading, so a read that fails part way returns False
            ' holding only the entries read so far.
            _Data.Clear()
            _dirty = False
            Try
                ' FileShare.ReadWrite lets the file be read while a writer has it open, which
                ' WriteDataToFIle allows by sharing it with FileShare.Read.
                Using fs As New FileStream(_File, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim br As New BinaryReader(fs)
                    Dim proptype As String = br.ReadString()
                    ' If the first string is not the marker, the stream is rewound so that string
                    ' is read again as the first property name of the older layout.
                    If proptype <> "__PROPLEN__" Then
                        proptype = "__USING_OLD_PROPS_METHOD__"
                        fs.Position = 0
                    End If
                    Dim dictcount As Int32
                    Dim countoffset As String
                    If proptype = "__PROPLEN__" Then
                        ' countoffset receives the type name written after the marker and is not
                        ' used further.
                        countoffset = br.ReadString()
                        dictcount = br.ReadInt32()

                    Else
                        ' The older layout stores no count, so the loop runs on stream position
                        ' instead: for a 100-byte file, reading stops once the position reaches
                        ' 99.
                        dictcount = fs.Length - 1
                    End If
                    Dim prop As Integer = 0

                    While prop < dictcount
                        Dim name, type As String
                        name = br.ReadString()
                        type = br.ReadString()

                        ' The type name decides how the value bytes are read. A type name that
                        ' matches no case reads no value, so the next ReadString starts where that
                        ' value's bytes begin.
                        Select Case type
                            Case GetType(String).FullName
                                _Data.Add(name, br.ReadString())
                            Case GetType(Int32).FullName
                                _Data.Add(name, br.ReadInt32())
                            Case GetType(Int64).FullName
                                _Data.Add(name, br.ReadInt64())
                            Case GetType(Byte).FullName
                                _Data.Add(name, br.ReadByte())
                            Case GetType(DateTime).FullName
                                ' Dates are stored as Ticks, so the DateTime built here has
                                ' Unspecified kind whatever the original's kind was.
                                _Data.Add(name, New DateTime(br.ReadInt64()))
                            Case GetType(Guid).FullName
                                _Data.Add(name, New Guid(br.ReadBytes(16)))
                            Case GetType(UInt32).FullName
                                _Data.Add(name, br.ReadUInt32())
                            Case GetType(UInt64).FullName
                                _Data.Add(name, br.ReadUInt64())
                            Case GetType(SByte).FullName
                                _Data.Add(name, br.ReadSByte())
                            Case GetType(Int16).FullName
                                _Data.Add(name, br.ReadInt16())
                            Case GetType(UInt16).FullName
                                _Data.Add(name, br.ReadUInt16())
                            Case GetType(Single).FullName
                                _Data.Add(name, br.ReadSingle())
                            Case GetType(Double).FullName
                                _Data.Add(name, br.ReadDouble())
                            Case GetType(Decimal).FullName
                                _Data.Add(name, br.ReadDecimal())
                            Case GetType(Boolean).FullName
                                _Data.Add(name, br.ReadBoolean())
                            Case GetType(Byte()).FullName
                                ' Byte and Char arrays are preceded by the Int32 length that
                                ' WriteDataToFIle writes before them.
                                _Data.Add(name, br.ReadBytes(br.ReadInt32()))
                            Case GetType(Char).FullName
                                _Data.Add(name, br.ReadChar())
                            Case GetType(Char()).FullName
                                _Data.Add(name, br.ReadChars(br.ReadInt32()))
                            ' Values that could not be written were stored under the Exception
                            ' type name with the error message, so they come back as that message
                            ' string.
                            Case GetType(Exception).FullName
                                _Data.Add(name, br.ReadString())
                        End Select

                        ' In the marker layout the loop counts entries; in the older layout it
                        ' follows the stream position.
                        If proptype = "__PROPLEN__" Then
                            prop += 1
                        Else
                            prop = fs.Position
                        End If

                    End While
                End Using
            Catch
                ' Any read error, including reading past the end of the file, returns False rather
                ' than throwing.
                Return False
            End Try
            Return True
        Else
            Return True  
        End If
    End Function

    Public Function WriteDataToFIle() As Boolean
        ' With nothing to save, the file is not touched and the dirty flag keeps its value.
        If _Data Is Nothing OrElse _Data.Count = 0 Then
            Return True
        End If
        Try
            ' OpenOrCreate writes from the start of an existing file without truncating it. Bytes
            ' left beyond the new content are never reached, because the reader stops at the
            ' stored entry count.
            Using fs As New FileStream(File, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read)
                Dim bw As BinaryWriter = New BinaryWriter(fs)
                bw.Write("__PROPLEN__")
                ' This type name follows the name/type pattern of the entries; GetDatafromFile
                ' reads it and ignores it.
                bw.Write(GetType(Int32).FullName)
                Dim dictcount As Int32 = _Data.Count
                ' offset records where the count sits so it can be rewritten once the skipped
                ' entries are known.
                Dim offset As Int64 = fs.Position
                bw.Write(_Data.Count)
                For Each data As KeyValuePair(Of String, Object) In _Data
                    ' Nothing values and empty strings are not written, and the count is reduced
                    ' to match: five entries with one empty string store a count of 4.
                    If data.Value Is Nothing OrElse (TypeOf (data.Value) Is String AndAlso data.Value = "") Then
                        dictcount -= 1
                        Continue For
                    End If
                    bw.Write(data.Key)
                    ' Marks the start of the type name so a failed value write can be overwritten
                    ' from there.
                    Dim position As Integer = fs.Position
                    bw.Write(data.Value.GetType().FullName)
                    If TypeOf (data.Value) Is Date Then
                        bw.Write(DirectCast(data.Value, Date).Ticks)
                    ElseIf TypeOf (data.Value) Is Guid Then
                        bw.Write(DirectCast(data.Value, Guid).ToByteArray())
                    ElseIf TypeOf (data.Value) Is Byte() Then
                        bw.Write(DirectCast(data.Value, Byte()).Length)
                        bw.Write(data.Value)
                    ElseIf TypeOf (data.Value) Is Char() Then
                        ' A length prefix is written because the reader needs it to know how many
                        ' chars to read.
                        bw.Write(DirectCast(data.Value, Char()).Length)
                        bw.Write(DirectCast(data.Value, Char()))
                    Else
                        Try
                            ' This call is late-bound, so the BinaryWriter overload is chosen by
                            ' the value's runtime type; a type with no matching overload throws.
                            bw.Write(data.Value)
                        Catch ex As Exception
                            ' Rewinding replaces the type name with the Exception type name and
                            ' stores the error message as the value, keeping the entry readable.
                            fs.Position = position
                            bw.Write(GetType(Exception).FullName)
                            bw.Write(ex.Message)
                        End Try
                    End If
                Next
                ' Overwrites the placeholder count with the final one. Both are Int32 and the same
                ' length, so nothing after them moves.
                fs.Position = offset
                bw.Write(dictcount)

            End Using
            ' The dirty flag is cleared only after the stream has closed without error.
            _dirty = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Acquires a named system mutex in its constructor and releases it on Dispose, which
    ''' serializes writable FileProps instances for the same path.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable
        Private disposedValue As Boolean = False
        Private m As System.Threading.Mutex

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not m Is Nothing Then
                        Try
                            ' ReleaseMutex throws if the calling thread does not own the mutex,
                            ' for example when Dispose runs on another thread than the
                            ' constructor. The error is ignored so Close still runs.
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub New(ByVal Name As String)
            Try
                ' A backslash in a mutex name is read as a namespace separator, so colons and
                ' backslashes are replaced: C:\data\a.props becomes C__data_a.props.
                Name = Name.Replace(":", "_").Replace("\", "_")
                m = New System.Threading.Mutex(False, Name)
                If Not m Is Nothing Then
                    ' WaitOne blocks with no timeout. If the previous owner ended without
                    ' releasing, AbandonedMutexException is thrown and caught, and the mutex is
                    ' still owned by this thread.
                    m.WaitOne()
                End If
            Catch ex As System.Threading.AbandonedMutexException

            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Releases the mutex first, then empties the dictionary and clears the path. Afterwards
    ''' GetProp throws because _Data is Nothing, while HasProp returns False and RemoveProp returns
    ''' True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    If Not _M Is Nothing Then
                        _M.Dispose()
                        _M = Nothing
                    End If
                Catch
                End Try
                _Data.Clear()
                _Data = Nothing
                _File = String.Empty
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
