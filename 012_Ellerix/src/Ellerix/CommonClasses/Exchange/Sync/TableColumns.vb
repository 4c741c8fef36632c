Option Compare Text
Option Strict On

Imports System.IO
Imports MAPI33
Imports System.Data.SQLite
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace Ellerix.CommonClasses.Exchange.Sync

''' <summary>
''' Creates a table constraint
''' </summary>
Public Class TableConstraint

    ''' <summary>
    ''' The name of the constraint
    ''' </summary>
    Private _name As String

    ''' <summary>
    ''' Defines if the table constraint is used for a primary key
    ''' </summary>
    Private _primaryKey As Boolean

    ''' <summary>
    ''' Defines if the table constraing is used for uniqueness
    ''' </summary>
    Private _unique As Boolean

    ''' <summary>
    ''' Defines if the table constraint is used for a check on the value
    ''' </summary>
    Private _check As Boolean

    ''' <summary>
    ''' Defines if the table constraint is used for a foreign key constraint
    ''' </summary>
    Private _foreignKey As Boolean

    ''' <summary>
    ''' The check expression for the constraint
    ''' </summary>
    Private _checkExpression As String

    ''' <summary>
    ''' The collection of primary key columns
    ''' </summary>
    Private _primaryKeyColumns As TableColumns

    ''' <summary>
    ''' The collection of foreign key columns
    ''' </summary>
    Private _foreignKeyColumns As TableColumns

    ''' <summary>
    ''' Creates the table constraint in the default state
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Creates a primary key constraint
    ''' </summary>
    ''' <param name="cols">The collection of columns that are the primary key</param>
    Public Shared Function CreatePrimaryKey(ByVal ParamArray cols() As TableColumn) As TableConstraint
        ' An empty list is rejected like a missing one, so ToString always has at least one column
        ' to list before it trims the trailing comma.
        If cols Is Nothing Then Throw New ArgumentNullException("cols")
        If cols.Length = 0 Then Throw New ArgumentNullException("cols")
        Dim ca As New TableConstraint
        ca._primaryKeyColumns = New TableColumns
        For Each m In cols
            ' Keys compare case-insensitively, so two columns whose names differ only in case make
            ' Dictionary.Add throw ArgumentException.
            CType(ca._primaryKeyColumns, Dictionary(Of String, TableColumn)).Add(m.Name, m)
        Next
        ca._primaryKey = True
        Return ca
    End Function

    ''' <summary>
    ''' Creates a uniqueness constraint
    ''' </summary>
    ''' <param name="cols">The collection of columns that must be unique in combination</param>
    Public Shared Function CreateUnique(ByVal ParamArray cols() As TableColumn) As TableConstraint
        If cols Is Nothing Then Throw New ArgumentNullException("cols")
        If cols.Length = 0 Then Throw New ArgumentNullException("cols")
        Dim ca As New TableConstraint
        ' Unique columns share the primary key collection; ToString reads it for both kinds, and
        ' the Unique flag alone decides which SQL is written.
        ca._primaryKeyColumns = New TableColumns
        For Each m In cols
            CType(ca._primaryKeyColumns, Dictionary(Of String, TableColumn)).Add(m.Name, m)
        Next
        ca._unique = True
        Return ca
    End Function

    ''' <summary>
    ''' Creates a check constraint
    ''' </summary>
    ''' <param name="expr">The check expression</param>
    Public Shared Function CreateCheck(ByVal expr As String) As TableConstraint
        If String.IsNullOrEmpty(expr) Then Throw New ArgumentNullException("expr")
        Dim ca As New TableConstraint
        ca._check = True
        ca._checkExpression = expr
        Return ca
    End Function


    ''' <summary>
    ''' Creates the proper SQL expression
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Flags are tested in the order primary key, check, unique. Each factory sets exactly one.
        ' If none is set, the function ends without a Return, which in VB yields Nothing.
        Dim sql As New System.Text.StringBuilder
        If Not String.IsNullOrEmpty(Name) Then
            sql.Append("CONSTRAINT ").Append(Name).Append(" ")
        End If

        If PrimaryKey Then
            sql.Append("PRIMARY KEY(")
            ' Column names are written exactly as given and without brackets, unlike
            ' TableColumn.ToString.
            For Each c As String In _primaryKeyColumns.Keys
                sql.Append(c).Append(",")
            Next
            ' Drops the trailing comma, e.g. columns Id and Name give "PRIMARY KEY(Id,Name)".
            sql.Length -= 1
            sql.Append(")")
            Return sql.ToString()
        ElseIf Check Then
            sql.Append("CHECK(").Append(CheckExpression).Append(")")
            Return sql.ToString()
        ElseIf Unique Then
            sql.Append("UNIQUE (")
            For Each c In _primaryKeyColumns.Keys
                sql.Append(c).Append(",")
            Next
            sql.Length -= 1
            sql.Append(")")
            Return sql.ToString()
        End If

    End Function

    ''' <summary>
    ''' The name of the constraint
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' Defines if the table constraint is used for a primary key
    ''' </summary>
    Public ReadOnly Property PrimaryKey() As Boolean
        Get
            Return _primaryKey
        End Get
    End Property

    ''' <summary>
    ''' Defines if the table constraing is used for uniqueness
    ''' </summary>
    Public ReadOnly Property Unique() As Boolean
        Get
            Return _unique
        End Get
    End Property

    ''' <summary>
    ''' Defines if the table constraint is used for a check on the value
    ''' </summary>
    Public ReadOnly Property Check() As Boolean
        Get
            Return _check
        End Get
    End Property

    ''' <summary>
    ''' Defines if the table constraint is used for a foreign key constraint
    ''' </summary>
    Public ReadOnly Property ForeignKey() As Boolean
        Get
            Return _foreignKey
        End Get
    End Property

    ''' <summary>
    ''' The check expression for the constraint
    ''' </summary>
    Public ReadOnly Property CheckExpression() As String
        Get
            Return _checkExpression
        End Get
    End Property

    ''' <summary>
    ''' The collection of primary key columns
    ''' </summary>
    Public ReadOnly Property PrimaryKeyColumns() As TableColumns
        Get
            Return _primaryKeyColumns
        End Get
    End Property

    ''' <summary>
    ''' The collection of foreign key columns
    ''' </summary>
    Public ReadOnly Property ForeignKeyColumns() As TableColumns
        Get
            Return _foreignKeyColumns
        End Get
    End Property

End Class

''' <summary>
''' A list of table columns by name
''' </summary>
Public Class TableColumns
    Inherits Dictionary(Of String, TableColumn)

    ''' <summary>
    ''' Creates a new collection of Columns
    ''' </summary>
    Public Sub New()
        ' Column names are matched case-insensitively, so "Id" and "ID" are the same key.
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    ''' <summary>
    ''' Creates a new collection of Columns
    ''' </summary>
    Public Sub New(ByVal ParamArray cols() As TableColumn)
        MyBase.New(StringComparer.OrdinalIgnoreCase)
        For Each m As TableColumn In cols
            ' A duplicate name throws from the constructor here, while the Add methods below
            ' return False instead.
            MyBase.Add(m.Name, m)
        Next
    End Sub

    ''' <summary>
    ''' Returns a list of columns
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Needs at least one column: on an empty collection, lowering Length below zero throws
        ' ArgumentOutOfRangeException.
        Dim sql As New System.Text.StringBuilder
        For Each col As TableColumn In Values
            sql.Append(col.ToString()).Append(",")
        Next
        sql.Length -= 1
        Return sql.ToString
    End Function

    ''' <summary>
    ''' Returns False instead of throwing on any failure, such as a duplicate name
    ''' (case-insensitive) or a null name.
    ''' </summary>
    Public Function AddPrimaryKey(ByVal Name As String, ByVal DataType As ColumnTypes, ByVal PrimaryKeySort As System.Data.SqlClient.SortOrder) As Boolean
        Try
            MyBase.Add(Name, TableColumn.CreatePrimaryKey(Name, DataType, PrimaryKeySort))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a new unique constraint to the table columns
    ''' </summary>
    ''' <param name="Name">The name of the column</param>
    ''' <param name="DataType">The data type of the column</param>
    ''' <param name="NotNull">Indicates that null values are not allowed</param>
    Public Function AddUnique(ByVal Name As String, ByVal DataType As ColumnTypes, ByVal NotNull As Boolean) As Boolean
        Try
            MyBase.Add(Name, TableColumn.CreateUnique(Name, DataType, NotNull))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a new column into the table
    ''' </summary>
    ''' <param name="Name">The name of the column</param>
    ''' <param name="DataType">The data type of the column</param>
    ''' <param name="NotNull">Prevents null values from being used</param>
    Public Function Add(ByVal Name As String, ByVal DataType As ColumnTypes, _
                 Optional ByVal NotNull As Boolean = False, _
                 Optional ByVal DefaultValue As Object = Nothing) As Boolean
        Try
            MyBase.Add(Name, TableColumn.Create(Name, DataType, NotNull, DefaultValue))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

''' <summary>
''' Creates a new table column for SQL statements
''' </summary>
Public Class TableColumn

    ''' <summary>
    ''' The collation order
    ''' </summary>
    Private _collate As CollationTypes

    ''' <summary>
    ''' The name of the column
    ''' </summary>
    Private _name As String

    ''' <summary>
    ''' The data type of the column
    ''' </summary>
    Private _dataType As ColumnTypes

    ''' <summary>
    ''' Defines if the table column is used for a primary key
    ''' </summary>
    Private _primaryKey As Boolean

    ''' <summary>
    ''' Defines if the table column is used for uniquness
    ''' </summary>
    Private _unique As Boolean

    ''' <summary>
    ''' Indicates which direction to sort the primary key columns
    ''' </summary>
    Private _primaryKeySortDirection As System.Data.SqlClient.SortOrder

    ''' <summary>
    ''' The default value if the value is NULL
    ''' </summary>
    Private _defaultValue As Object

    ''' <summary>
    ''' Indicates if rows can contain nulls
    ''' </summary>
    Private _notNull As Boolean

    ''' <summary>
    ''' Creates the table column in the default state
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Converts a string into a table column
    ''' </summary>
    ''' <param name="s">
    ''' A string of the following format:
    '''    [options:]type:columnName
    ''' 
    ''' columnName - 
    ''' name of the column
    ''' 
    ''' It can only consist of alphanumeric characters and underscores(_)
    '''
    ''' type - 
    ''' type of column
    ''' 
    ''' The following types are considered:
    '''   INT, INTEGER:   an integer value
    '''   REAL, FLOAT:    an float value
    '''   STRING, TEXT:   a text value
    '''   BLOB, BINARY:   a binary value
    ''' 
    ''' Extra parameters when you specify a type:
    '''  CNC: column is used for case insensitive data
    '''  CRT: column is used for right trimmed data
    '''  DEF(value):   Assignes a default value to the cell
    '''  PK: data is used as a primary key column, sorted by ASC: or DESC:
    '''  U: or UN: or UNIQUE: data is used as a unique for the table
    '''  NN: or NOTNULL: data is not nullable
    ''' </param>
    Public Shared Widening Operator CType(ByVal s As String) As TableColumn
        ' Tokens are found by substring search anywhere in the text, so their order does not
        ' matter. The column name is the only part that must come last. A null string throws
        ' NullReferenceException on the first IndexOf.
        Dim tcol As New TableColumn

        ' CNC: wins over CRT: when both are present. The collation is only written for non-key
        ' TEXT columns.
        If (s.IndexOf("CNC:", StringComparison.OrdinalIgnoreCase) >= 0) Then
            tcol._collate = CollationTypes.NOCASE
        ElseIf (s.IndexOf("CRT:", StringComparison.OrdinalIgnoreCase) >= 0) Then
            tcol._collate = CollationTypes.RTRIM
        Else
            tcol._collate = CollationTypes.BINARY
        End If

        'get the data type
        Dim m1 As System.Text.RegularExpressions.Match
        ' PK: implies unique and not null. This branch ignores NN:, NOTNULL: and DEF(...), and
        ' ToString writes only PRIMARY KEY and the sort direction for it.
        If (s.IndexOf("PK:", StringComparison.OrdinalIgnoreCase) >= 0) Then
            tcol._primaryKey = True
            tcol._unique = True
            tcol._notNull = True
            If (s.IndexOf("ASC:", StringComparison.OrdinalIgnoreCase) >= 0) Then
                tcol._primaryKeySortDirection = System.Data.SqlClient.SortOrder.Ascending
            ElseIf (s.IndexOf("DESC:", StringComparison.OrdinalIgnoreCase) >= 0) Then
                tcol._primaryKeySortDirection = System.Data.SqlClient.SortOrder.Descending
            Else
                tcol._primaryKeySortDirection = System.Data.SqlClient.SortOrder.Unspecified
            End If

        ElseIf (s.IndexOf("UN:", StringComparison.OrdinalIgnoreCase) >= 0 OrElse s.IndexOf("UNIQUE:", StringComparison.OrdinalIgnoreCase) >= 0) OrElse (s.IndexOf("U:", StringComparison.OrdinalIgnoreCase) >= 0) Then
            tcol._unique = True
            If (s.IndexOf("NN:", StringComparison.OrdinalIgnoreCase) >= 0 OrElse s.IndexOf("NOTNULL:", StringComparison.OrdinalIgnoreCase) >= 0) Then
                tcol._notNull = True
            End If

        Else

            If (s.IndexOf("NN:", StringComparison.OrdinalIgnoreCase) >= 0 OrElse s.IndexOf("NOTNULL:", StringComparison.OrdinalIgnoreCase) >= 0) Then
                tcol._notNull = True
            End If

            If (s.IndexOf("DEF(", StringComparison.OrdinalIgnoreCase) >= 0) Then
                ' The value may hold any character from space to ÿ, including ")" and ":". Because
                ' the match is greedy, it extends to the last "):" in the string. A character
                ' above ÿ makes the match fail, and then no default is set.
                m1 = System.Text.RegularExpressions.Regex.Match(s, "DEF\((?<def>[ !-ÿ]+)\):", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If m1.Success Then
                    ' Numeric text becomes a Double through Val, e.g. "DEF(5):" gives 5.0, written
                    ' back as "5" using the invariant number format.
                    If IsNumeric(m1.Groups("def").Value) Then
                        tcol._defaultValue = Val(m1.Groups("def").Value)
                    Else
                        ' Text defaults are written unquoted by ToString, so a text literal needs
                        ' its own quotes in the description, e.g. DEF('x'):.
                        tcol._defaultValue = m1.Groups("def").Value
                    End If
                End If
            End If
        End If

        ' Without a type token, the column falls back to BLOB.
        m1 = System.Text.RegularExpressions.Regex.Match(s, "(?:INT|INTEGER|TEXT|STRING|BLOB|BINARY|REAL|FLOAT):", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m1.Success Then
            'get the data type
            Dim typeName As String = m1.Value.ToUpper()
            If typeName = "INT:" OrElse typeName = "INTEGER:" Then
                tcol._dataType = ColumnTypes.INTEGER

            ElseIf typeName = "TEXT:" OrElse typeName = "STRING:" Then
                tcol._dataType = ColumnTypes.TEXT

            ElseIf typeName = "BLOB:" OrElse typeName = "BINARY:" Then
                tcol._dataType = ColumnTypes.BLOB

            ElseIf typeName = "REAL:" OrElse typeName = "FLOAT:" Then
                tcol._dataType = ColumnTypes.REAL

            Else
                tcol._dataType = ColumnTypes.BLOB

            End If
        Else
            tcol._dataType = ColumnTypes.BLOB
        End If
        m1 = Nothing

        ' The name must be the last segment and follow a colon, e.g. "PK:DESC:INT:Id" gives "Id".
        ' A string with no such segment returns Nothing rather than throwing.
        Dim m2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(s, ":(?<name>[a-z0-9_]+)\b*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m2.Success Then
            tcol._name = m2.Groups("name").Value
        Else
            Return Nothing
        End If
        m2 = Nothing

        Return tcol

    End Operator


    ''' <summary>
    ''' Creates a primary key table column
    ''' </summary>
    ''' <param name="Name">The name of the column</param>
    ''' <param name="DataType">The data type</param>
    ''' <param name="PrimaryKeySort">The sorting for the primary key</param>
    Friend Shared Function CreatePrimaryKey(ByVal Name As String, ByVal DataType As ColumnTypes, ByVal PrimaryKeySort As System.Data.SqlClient.SortOrder) As TableColumn
        Dim tcol As New TableColumn
        With tcol
            ._name = Name
            ._dataType = DataType
            ' A primary key is always not null and unique, matching what the string parser sets
            ' for PK:.
            ._notNull = True
            ._primaryKey = True
            ._unique = True
            ._primaryKeySortDirection = PrimaryKeySort
        End With
        Return tcol
    End Function

    ''' <summary>
    ''' Creates a new unique table column
    ''' </summary>
    ''' <param name="Name">The name of the column</param>
    ''' <param name="DataType">The data type of the column</param>
    ''' <param name="NotNull">Indicates if the data can be null</param>
    Friend Shared Function CreateUnique(ByVal Name As String, ByVal DataType As ColumnTypes, ByVal NotNull As Boolean) As TableColumn
        Dim tcol As New TableColumn
        With tcol
            ._name = Name
            ._dataType = DataType
            ._notNull = NotNull
            ._primaryKey = False
            ._unique = True
        End With
        Return tcol
    End Function

    ''' <summary>
    ''' Creates the table column
    ''' </summary>
    ''' <param name="Name">The name of the column</param>
    ''' <param name="DataType">The data type of the column</param>
    ''' <param name="NotNull">Prevents the null value from being used</param>
    Friend Shared Function Create(ByVal Name As String, ByVal DataType As ColumnTypes, _
                                  Optional ByVal NotNull As Boolean = False, _
                                  Optional ByVal DefaultValue As Object = Nothing) As TableColumn
        Dim tcol As New TableColumn
        With tcol
            ._name = Name
            ._dataType = DataType
            ._defaultValue = DefaultValue
            ._notNull = NotNull
            ._primaryKey = False
            ._unique = False
        End With
        Return tcol
    End Function

    ''' <summary>
    ''' Creates the SQL for the column
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sql As New System.Text.StringBuilder
        ' The enum member name is used as the SQL type, e.g. "PK:DESC:INT:Id" gives "[Id] INTEGER
        ' PRIMARY KEY DESC", and "CNC:NN:TEXT:Subject" gives "[Subject] TEXT NOT NULL COLLATE
        ' NOCASE".
        sql.Append("[").Append(Name).Append("] ").Append(DataType.ToString())
        If _primaryKey Then
            sql.Append(" PRIMARY KEY")
            Select Case PrimaryKeySortDirection
                Case System.Data.SqlClient.SortOrder.Ascending
                    sql.Append(" ASC")
                Case System.Data.SqlClient.SortOrder.Descending
                    sql.Append(" DESC")
                ' Unspecified writes no direction.
                Case System.Data.SqlClient.SortOrder.Unspecified

            End Select
            ' Key columns return here, so NOT NULL, DEFAULT and COLLATE are never written for
            ' them.
            Return sql.ToString()
        Else
            If _unique Then
                sql.Append(" UNIQUE")
            End If
            If _notNull Then
                sql.Append(" NOT NULL")
            End If
            ' A unique column never gets a default, even when one is stored.
            If Not _unique AndAlso _defaultValue IsNot Nothing Then
                sql.Append(" DEFAULT ").Append(Convert.ToString(DefaultValue, System.Globalization.CultureInfo.InvariantCulture))
            End If
            ' Collation is only written for TEXT columns; for other types the parsed value is
            ' ignored.
            If DataType = ColumnTypes.TEXT Then
                Select Case _collate
                    Case CollationTypes.NOCASE
                        sql.Append(" COLLATE NOCASE")
                    Case CollationTypes.RTRIM
                        sql.Append(" COLLATE RTRIM")
                    Case Else

                End Select
            End If
            Return sql.ToString()
        End If
    End Function

    ''' <summary>
    ''' The collation order
    ''' </summary>
    Public ReadOnly Property Collate() As CollationTypes
        Get
            Return _collate
        End Get
    End Property

    ''' <summary>
    ''' The name of the column
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' The data type of the column
    ''' </summary>
    Public ReadOnly Property DataType() As ColumnTypes
        Get
            Return _dataType
        End Get
    End Property

    ''' <summary>
    ''' Defines if the table column is used for a primary key
    ''' </summary>
    Public ReadOnly Property PrimaryKey() As Boolean
        Get
            Return _primaryKey
        End Get
    End Property

    ''' <summary>
    ''' Defines if the table column is used for uniquness
    ''' </summary>
    Public ReadOnly Property Unique() As Boolean
        Get
            Return _unique
        End Get
    End Property

    ''' <summary>
    ''' Indicates which direction to sort the primary key columns
    ''' </summary>
    Public ReadOnly Property PrimaryKeySortDirection() As System.Data.SqlClient.SortOrder
        Get
            Return _primaryKeySortDirection
        End Get
    End Property

    ''' <summary>
    ''' Indicates if rows can contain nulls
    ''' </summary>
    Public ReadOnly Property NotNull() As Boolean
        Get
            Return _notNull
        End Get
    End Property

    ''' <summary>
    ''' The default value if the value is NULL
    ''' </summary>
    Public ReadOnly Property DefaultValue() As Object
        Get
            Return _defaultValue
        End Get
    End Property

End Class


End Namespace
