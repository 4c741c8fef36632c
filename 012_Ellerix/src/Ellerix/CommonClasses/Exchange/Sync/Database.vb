' Wraps one SQLite database, held either in memory or in a file, hands out open connections to it,
' and creates the tables described in its TableDefs. The constructor chooses the connection
' string. For a private in-memory database it also opens one connection and keeps it, because such
' a database lasts only while a connection to it stays open. A shared-cache in-memory database
' gets a new connection on each GetCN call. A file database gets a new connection on each call,
' and with LockForWrite a system-wide named mutex serialises writers until that connection closes.
' Fill TableDefs before calling SetupDB; Dispose closes only the kept connection.
Option Compare Text

Imports System.Data.SQLite
Imports System.Threading

Namespace Ellerix.CommonClasses.Exchange.Sync
    Public Class Database
        Implements IDisposable
        Private _dbPath As String = ""
        Private _staticCN As SQLiteConnection
        Private _tables As New TableDefs
        Private ReadOnly _memoryDB As Boolean
        Private ReadOnly _sharedMemoryConnection As Boolean
        Private _dbFile As String = ""
        Public Sub New(Optional MemoryDB As Boolean = True, Optional SharedMemoryConnection As Boolean = True, Optional Name As String = "")
            _sharedMemoryConnection = SharedMemoryConnection
            _memoryDB = MemoryDB
            If MemoryDB Then
                If SharedMemoryConnection Then
                    If String.IsNullOrEmpty(Name) Then
                        _dbPath = "FullUri=file::memory:?cache=shared"
                    Else
                        ' With Name "cache1" the string becomes
                        ' "FullUri=file:cache1?mode=memory&cache=shared", so every Database built
                        ' with that name in this process reaches the same in-memory data.
                        _dbPath = "FullUri=file:" & Name & "?mode=memory&cache=shared"
                    End If
                Else
                    _dbPath = "FullUri=file::memory:"
                End If
                ' Opened at once; this connection keeps the in-memory data alive while other
                ' connections open and close.
                _staticCN = New SQLiteConnection(_dbPath).OpenAndReturn
            Else
                _dbPath = ""
            End If
        End Sub
        ''' <summary>
        ''' _memoryDB stays False here, so GetCN opens a fresh connection to the file on every call;
        ''' _dbFile keeps the bare path for DbFile.
        ''' </summary>
        Public Sub New(dbPath As String)
            _dbPath = "Data Source=" & dbPath
            _dbFile = dbPath
        End Sub
        Public ReadOnly Property DbFile As String
            Get
                Return _dbFile
            End Get
        End Property
        ''' <summary>
        ''' Callers own and must close the connections returned, except for a private in-memory
        ''' database, where every call returns the same kept connection.
        ''' </summary>
        Public Function GetCN(Optional LockForWrite As Boolean = False) As SQLiteConnection
            If _memoryDB Then
                If _sharedMemoryConnection Then
                    Return New SQLiteConnection(_dbPath).OpenAndReturn
                Else
                    ' If a caller has closed the kept connection, a new one is opened, and it
                    ' reaches a new, empty in-memory database, so the earlier tables and rows are
                    ' gone.
                    If _staticCN Is Nothing OrElse _staticCN.State = ConnectionState.Closed Then
                        _staticCN = New SQLiteConnection(_dbPath).OpenAndReturn
                    End If
                    Return _staticCN
                End If
            Else
                If LockForWrite Then
                    ' The lock is held until the connection closes (Close or Dispose), on the
                    ' thread that called GetCN; a connection that fails to open releases it at once.
                    Dim writeLock As New MutexThis(_dbPath)
                    Dim cn As New SQLiteConnection(_dbPath)
                    AddHandler cn.StateChange, Sub(sender, e) If e.CurrentState = ConnectionState.Closed Then writeLock.Dispose()
                    Try
                        Return cn.OpenAndReturn
                    Catch
                        writeLock.Dispose()
                        Throw
                    End Try
                Else
                    Return New SQLiteConnection(_dbPath).OpenAndReturn
                End If
            End If
        End Function
        ''' <summary>
        ''' For each TableDef, looks the name up in sqlite_master and runs the table's own DDL
        ''' (tbl.ToString) only when the name is absent, all in one ReadCommitted transaction
        ''' committed at the end.
        ''' </summary>
        Public Sub SetupDB()
            If Not _sharedMemoryConnection AndAlso _memoryDB Then
                ' Uses the kept connection directly, because closing it, as the Using in the other
                ' branch would, would discard the private in-memory database.
                Using trans As SQLiteTransaction = _staticCN.BeginTransaction(IsolationLevel.ReadCommitted)
                    For Each tbl In Me.TableDefs.Values
                        Using cmd = _staticCN.CreateCommand
                            cmd.Transaction = trans
                            cmd.CommandText = "select count(*) from sqlite_master where name=@db"
                            cmd.Parameters.Add(New SQLiteParameter("db", tbl.Name))
                            ' sqlite_master lists indexes as well as tables, so any schema object
                            ' with this name counts as present.
                            If cmd.ExecuteScalar = 0 Then
                                ' The DDL text has no @db placeholder, so the lookup parameter is
                                ' dropped before the command is reused.
                                cmd.Parameters.Clear()
                                cmd.CommandText = tbl.ToString
                                Try
                                    cmd.ExecuteNonQuery()
                                Catch ex As Exception When ex.Message.Contains("already exists")
                                    'Nothing
                                Catch ex2 As Exception
                                    'Nothing
                                End Try
                            End If
                        End Using
                    Next
                    trans.Commit()
                End Using
            Else
                ' Here an error other than "already exists" escapes before Commit, so the
                ' transaction is disposed uncommitted and the tables created so far are not kept.
                Using cn = GetCN(False)
                    Using trans As SQLiteTransaction = cn.BeginTransaction(IsolationLevel.ReadCommitted)
                        For Each tbl In Me.TableDefs.Values
                            Using cmd = cn.CreateCommand
                                cmd.Transaction = trans
                                cmd.CommandText = "select count(*) from sqlite_master where name=@db"
                                cmd.Parameters.Add(New SQLiteParameter("db", tbl.Name))
                                If cmd.ExecuteScalar = 0 Then
                                    cmd.Parameters.Clear()
                                    cmd.CommandText = tbl.ToString
                                    Try
                                        cmd.ExecuteNonQuery()
                                    Catch ex As Exception When ex.Message.Contains("already exists")
                                        'Nothing
                                    End Try
                                End If
                            End Using
                        Next
                        trans.Commit()
                    End Using
                End Using
            End If
        End Sub
        Public ReadOnly Property DbPath As String
            Get
                Return _dbPath
            End Get
        End Property

        Public ReadOnly Property TableDefs As TableDefs
            Get
                Return _tables
            End Get
        End Property
#Region "ThreadSafety"
        ''' <summary>
        ''' Holds a system-wide named mutex from construction until Dispose, blocking in the
        ''' constructor for as long as another holder keeps it.
        ''' </summary>
        Private Class MutexThis
            Implements IDisposable
            Private disposedValue As Boolean = False
            Private m As Mutex
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Dispose of the object
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Allow object to be disposed only once
                If Not Me.disposedValue Then
                    If disposing Then
                        ' Dispose local resources
                        If m IsNot Nothing Then
                            Try
                                ' ReleaseMutex throws when the calling thread does not own the
                                ' mutex; the empty Catch lets m.Dispose still run.
                                m.ReleaseMutex()
                            Catch
                            End Try
                            m.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub
            Public Sub New(Name As String)
                Try
                    ' A backslash in a mutex name marks a namespace prefix, so "Data
                    ' Source=C:\db\a.db" becomes "Data Source=C__db_a.db".
                    Name = Name.Replace(":", "_").Replace("\", "_")
                    m = New Mutex(False, Name)
                    If m IsNot Nothing Then
                        ' An AbandonedMutexException from WaitOne still leaves this thread owning
                        ' the mutex, so discarding it keeps the lock held.
                        m.WaitOne()
                    End If
                Catch ex As AbandonedMutexException
                    'eat
                End Try
            End Sub
        End Class

#End Region

#Region "IDispose"
        ' To detect redundant calls
        Private disposedValue As Boolean = False

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) below.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Dispose of managed resources.
                    If _staticCN IsNot Nothing Then
                        ' Connections handed out in the shared and file modes are not tracked
                        ' here; for a private in-memory database this close discards all its data.
                        _staticCN.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub
#End Region
    End Class
End Namespace
