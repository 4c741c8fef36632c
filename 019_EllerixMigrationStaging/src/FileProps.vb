' Keeps a case-insensitive set of named values in memory and saves or reloads it as a binary file.
' A named system mutex derived from the file path is held for the object's lifetime, so the
' constructor blocks while another holder has it. SetProp and RemoveProp change the dictionary and
' raise the dirty flag. A successful WriteDataToFIle clears that flag, and GetDatafromFile clears
' it when it replaces the contents from disk. Each file record is a name, the value's full type
' name and the value encoded for that type, so reader and writer must use the same layout per
' type.
Imports System.Guid
Imports System.IO
Imports System.Threading
Public Class FileProps
    Implements IDisposable
    Private _File As String
    ''' <summary>
    ''' Keys compare with OrdinalIgnoreCase, so "Size" and "SIZE" address one entry. Dispose sets
    ''' this to Nothing, after which HasProp returns False and RemoveProp returns True.
    ''' </summary>
    Private _Data As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private _Seperator As String = "┘"
    Private _TypeSeperator As String = "↓"
    Private _M As MutexThis = Nothing
    Public ReadOnly Property File As String
        Get
            Return _File
        End Get
    End Property
    Public Sub New(File As String)
        _File = String.Copy(File)
        _Data = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        _M = New MutexThis(String.Copy(_File))
    End Sub
    Public ReadOnly Property PropNames As String()
        Get
            ' Returns a copy of the keys, so later changes do not alter an array already handed
            ' out.
            Return (New List(Of String)(_Data.Keys)).ToArray
        End Get
    End Property
    Public Function SetProp(Name As String, Value As Object) As Boolean
        Return SetData(Name, Value)
    End Function
    ''' <summary>
    ''' Returns False instead of throwing when the dictionary rejects the call, for example a
    ''' Nothing name.
    ''' </summary>
    Private Function SetData(Name As String, Value As Object) As Boolean
        Try
            If _Data.ContainsKey(Name) Then
                _dirty = True
                _Data.Item(Name) = Value
            Else
                ' Adding a new name, replacing a value or removing a name marks the store dirty.
                _dirty = True
                _Data.Add(Name, Value)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing for an unknown name, so a missing name looks the same as one stored as
    ''' Nothing.
    ''' </summary>
    Public Function GetProp(Name As String) As Object
        If _Data.ContainsKey(Name) Then
            Return _Data.Item(Name)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Reports True whether or not the name existed, and only an actual removal raises the dirty
    ''' flag.
    ''' </summary>
    Public Function RemoveProp(Prop As String) As Boolean
        If _Data Is Nothing Then Return True
        If _Data.ContainsKey(Prop) Then
            _dirty = True
            _Data.Remove(Prop)
            Return True
        Else
            Return True
        End If
    End Function
    Public Function HasProp(Prop As String) As Boolean
        If _Data Is Nothing Then Return False
        Return _Data.ContainsKey(Prop)
    End Function

    Private _dirty As Boolean
    ReadOnly Property Dirty As Boolean
        Get
            Return _dirty
        End Get
    End Property
    ''' <summary>
    ''' With the default argument, unsaved changes are silently discarded; pass True to throw
    ''' instead. A missing file returns True and keeps the current contents.
    ''' </summary>
    Public Function GetDatafromFile(Optional ThrowExceptionIfDirty As Boolean = False) As Boolean

        If _dirty AndAlso ThrowExceptionIfDirty Then Throw New Exception("FileProps has unsaved changes")

        If System.IO.File.Exists(_File) Then
            ' The store is emptied first, so a read that fails part way returns False with only
            ' the earlier records loaded and Dirty False.
            _Data.Clear()
            _dirty = False
            Try
                Using f As New FileStream(_File, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim rdr As New BinaryReader(f)
                    ' Records are read back to back until the end of the stream, and names and
                    ' type names are length-prefixed strings as BinaryWriter.Write(String)
                    ' produces them.
                    Do While f.Position < f.Length
                        Dim Name As String = rdr.ReadString
                        Dim g As String = rdr.ReadString

                        ' The type name decides how many bytes follow, e.g. "System.Int32" reads 4
                        ' bytes and "System.Int64" reads 8.
                        If g = GetType(String).FullName Then
                            _Data.Add(Name, rdr.ReadString)
                        ElseIf g = GetType(Integer).FullName Then
                            _Data.Add(Name, rdr.ReadInt32)
                        ElseIf g = GetType(Long).FullName Then
                            _Data.Add(Name, rdr.ReadInt64)
                        ElseIf g = GetType(Byte).FullName Then
                            _Data.Add(Name, rdr.ReadByte)

                        ElseIf g = GetType(Date).FullName Then
                            ' Dates are stored as Int64 ticks, so the rebuilt DateTime has Kind
                            ' Unspecified.
                            _Data.Add(Name, New DateTime(rdr.ReadInt64))

                        ElseIf g = GetType(System.Guid).FullName Then 'So, at this point, it probably just makes sense to write the types that appear to be more common first for minimum comparison overhead
                            _Data.Add(Name, New Guid(rdr.ReadBytes(16)))


                        ElseIf g = GetType(UInt32).FullName Then
                            _Data.Add(Name, rdr.ReadUInt32)
                        ElseIf g = GetType(UInt64).FullName Then
                            _Data.Add(Name, rdr.ReadUInt64)
                        ElseIf g = GetType(SByte).FullName Then
                            _Data.Add(Name, rdr.ReadSByte)
                        ElseIf g = GetType(Int16).FullName Then
                            _Data.Add(Name, rdr.ReadInt16)
                        ElseIf g = GetType(UInt16).FullName Then
                            _Data.Add(Name, rdr.ReadUInt16)

                        ElseIf g = GetType(Single).FullName Then
                            _Data.Add(Name, rdr.ReadSingle)
                        ElseIf g = GetType(Double).FullName Then
                            _Data.Add(Name, rdr.ReadDouble)

                        ElseIf g = GetType(Decimal).FullName Then
                            _Data.Add(Name, rdr.ReadDecimal)

                        ElseIf g = GetType(Boolean).FullName Then
                            _Data.Add(Name, rdr.ReadBoolean)

                        ElseIf g = GetType(Byte()).FullName Then
                            ' WriteDataToFIle puts an Int32 length before the bytes, since
                            ' ReadBytes needs a count.
                            Dim l As Integer = rdr.ReadInt32
                            _Data.Add(Name, rdr.ReadBytes(l))
                        ElseIf g = GetType(Char).FullName Then
                            _Data.Add(Name, rdr.ReadChar)
                        ElseIf g = GetType(Char()).FullName Then
                            _Data.Add(Name, rdr.ReadChars(rdr.ReadInt32))

                        ElseIf g = GetType(Exception).FullName Then
                            ' An entry whose value could not be written comes back as the
                            ' exception message, not the original value.
                            _Data.Add(Name, rdr.ReadString)

                        End If
                    Loop

                End Using
            Catch
                Return False
            End Try
            Return True
        Else

            Return True
        End If
    End Function
    ''' <summary>
    ''' Rewrites the whole file from the dictionary. An empty store returns True without touching
    ''' the file or the dirty flag.
    ''' </summary>
    Public Function WriteDataToFIle() As Boolean
        If _Data Is Nothing OrElse _Data.Count = 0 Then Return True

        Try
            ' FileMode.Create truncates any existing file, so it holds only what this call writes.
            Using f As New FileStream(File, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
                Dim wtr As New BinaryWriter(f)
                For Each kvp In _Data
                    ' AndAlso binds tighter than OrElse, so both Nothing values and empty strings
                    ' are skipped, and after a reload those names are absent.
                    If kvp.Value Is Nothing OrElse TypeOf kvp.Value Is String AndAlso kvp.Value = "" Then Continue For
                    ' A name "Count" holding Integer 5 becomes the length-prefixed "Count", then
                    ' "System.Int32", then the four bytes of 5.
                    wtr.Write(kvp.Key)
                    ' Marks the spot just after the name so a failed value write can overwrite the
                    ' type name.
                    Dim Pos As Integer = f.Position
                    wtr.Write(kvp.Value.GetType.FullName)
                    If TypeOf kvp.Value Is Date Then
                        wtr.Write(CType(kvp.Value, Date).Ticks)
                    ElseIf TypeOf kvp.Value Is Guid Then
                        wtr.Write(CType(kvp.Value, Guid).ToByteArray)
                    ElseIf TypeOf kvp.Value Is Byte() Then
                        wtr.Write(CType(kvp.Value, Byte()).Length) 'right now, this is 32 bit, may need to make this 64 later if it is a problem
                        wtr.Write(kvp.Value)
                    ElseIf TypeOf kvp.Value Is Char() Then
                        ' Write(Char()) adds no length either, so the reader needs this count.
                        wtr.Write(CType(kvp.Value, Char()).Length)
                        wtr.Write(CType(kvp.Value, Char()))

                    Else
                        Try
                            ' Value is Object, so the Write overload is chosen at run time from
                            ' the actual type, e.g. Boolean to Write(Boolean). A type with no
                            ' overload throws into the handler.
                            wtr.Write(kvp.Value)
                        Catch e As Exception
                            ' Replaces the type name with Exception's full name and follows it
                            ' with the message, which the reader loads as a string.
                            f.Position = Pos
                            wtr.Write(GetType(Exception).FullName)
                            wtr.Write(e.Message)
                        End Try


                    End If

                Next
            End Using
            _dirty = False
            Return True
        Catch
            Return False
        End Try

    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag stops repeated disposal, and the mutex and dictionary are released only when
        ' called from Dispose.
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    ' Errors while releasing the mutex are swallowed so the store is still
                    ' cleared.
                    _M.Dispose()
                    _M = Nothing

                Catch ex As Exception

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
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub
    Private Class MutexThis
        Implements IDisposable


        Private disposedValue As Boolean = False        ' To detect redundant calls
        Private m As Mutex
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        Try
                            ' ReleaseMutex throws when the calling thread does not own the mutex,
                            ' for example when disposal runs on another thread, so it is ignored
                            ' and the handle closed anyway.
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub
        Sub New(ByVal Name As String)
            ' An AbandonedMutexException still grants ownership to the waiting thread, so it is
            ' caught and construction goes on.
            Try
                ' "C:\data\a.bin" becomes "C__data_a.bin". A backslash in a mutex name would
                ' otherwise be read as a namespace prefix.
                Name = Name.Replace(":", "_").Replace("\", "_")
                m = New Mutex(False, Name)
                ' WaitOne has no timeout, so construction waits as long as another holder keeps
                ' the mutex.
                If m IsNot Nothing Then m.WaitOne()
            Catch ex As AbandonedMutexException
            End Try


        End Sub
    End Class
End Class
