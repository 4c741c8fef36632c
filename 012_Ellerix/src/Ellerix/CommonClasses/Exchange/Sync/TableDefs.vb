' Describes a database schema in dictionaries keyed case-insensitively with ordinal rules, so
' "Items" and "items" are the same key. TableDefs maps table names to TableDef. Indexes maps index
' names to the Index objects of one table and joins their statements into one script. Index checks
' its columns once, at construction, and builds the CREATE INDEX statement for the table passed to
' it.
Imports System.Text

Namespace Ellerix.CommonClasses.Exchange.Sync
    Public Class TableDefs
        Inherits Dictionary(Of String, TableDef)
        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub
    End Class
    Public Class Indexes
        Inherits Dictionary(Of String, Index)
        Private _table As TableDef
        Public Sub New(table As TableDef)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            _table = table
        End Sub
        ''' <summary>
        ''' Any exception, such as a duplicate name or an empty column set rejected by Index,
        ''' returns False and adds nothing.
        ''' </summary>
        Public Function Add(Name As String, Unique As Boolean, IgnoreIfExists As Boolean, Column As TableColumn) As Boolean
            Try
                MyBase.Add(Name, New Index(Name, Unique, IgnoreIfExists, Column))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Same as the single-column overload, for a composite index whose key order follows the
        ''' TableColumns values.
        ''' </summary>
        Public Function Add(Name As String, Unique As Boolean, IgnoreIfExists As Boolean, Columns As TableColumns) As Boolean
            Try
                MyBase.Add(Name, New Index(Name, Unique, IgnoreIfExists, Columns))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Each statement is followed by a line break, so the script ends with one; an empty
        ''' collection gives "".
        ''' </summary>
        Public Function ToString(table As TableDef) As String
            Dim sb As New StringBuilder()
            For Each ix In Me.Values
                sb.AppendLine(ix.ToString(table))
            Next
            Return sb.ToString()
        End Function

    End Class

    Public Class Index
        Private _cols As TableColumns
        Private _name As String
        Private _unique As Boolean
        Private _ignoreIfAlreadyExists As Boolean
        Public Sub New(name As String, unique As Boolean, ignoreIfAlreadyExists As Boolean, cols As TableColumns)
            ' Both a null and an empty column set throw ArgumentNullException, and ToString relies
            ' on this to always have at least one column.
            If (cols Is Nothing) Then
                Throw New ArgumentNullException("cols")
            End If
            If (cols.Count = 0) Then
                Throw New ArgumentNullException("cols")
            End If
            _cols = cols
            _name = name
            _unique = unique
            _ignoreIfAlreadyExists = ignoreIfAlreadyExists
        End Sub
        Public Sub New(name As String, unique As Boolean, ignoreIfAlreadyExists As Boolean, column As TableColumn)
            ' Wraps the single column so that both constructors pass through the same checks.
            Me.New(name, unique, ignoreIfAlreadyExists, New TableColumns({column}))
        End Sub
        Public ReadOnly Property IndexedColumns As TableColumn()
            Get
                ' Returns a new array on each call, so changing it does not alter the index's
                ' columns.
                Return _cols.Values.ToArray
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property Unique As Boolean
            Get
                Return _unique
            End Get
        End Property
        Public ReadOnly Property IgnoreIfAlreadyExists As Boolean
            Get
                Return _ignoreIfAlreadyExists
            End Get
        End Property

        ''' <summary>
        ''' Example: with unique, ignore set, database "main", table "Items" and index "Id", the
        ''' result is "CREATE UNIQUE INDEX IF NOT EXISTS main.[IX_Items_Id] ON [Items] ([Id]);".
        ''' </summary>
        Public Function ToString(table As TableDef) As String
            Dim sb As New StringBuilder()
            Dim u, i As String
            u = ""
            i = ""
            If (_unique) Then
                u = "UNIQUE "
            End If
            If (Me.IgnoreIfAlreadyExists) Then
                i = "IF NOT EXISTS "
            End If
            Dim db As String = ""
            ' With an empty Database no schema prefix is written, and SQLite resolves the name on
            ' the connection's own search path.
            If (Not String.IsNullOrEmpty(table.Database)) Then
                db = table.Database + "."
            End If
            ' The generated index name includes the table name, so one index Name used on two
            ' tables yields two distinct SQL names.
            sb.Append("CREATE " + u + "INDEX " + i + db + "[IX_" & table.Name & "_" & _name & "] ON [" & table.Name & "] (")
            For Each c In _cols.Values
                sb.Append("[").Append(c.Name).Append("],")
            Next
            ' Removes the trailing comma, so two columns give "([A],[B]," then "([A],[B]", which
            ' the next line closes as "([A],[B]);".
            sb.Length -= 1
            sb.Append(");")
            Return sb.ToString
        End Function
    End Class

End Namespace
