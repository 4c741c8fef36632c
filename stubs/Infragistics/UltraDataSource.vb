' Stand-in for Infragistics.Win.UltraWinDataSource (NetAdvantage WinForms data source): one band
' of keyed, typed columns and its rows, kept in a DataTable that a grid binds to.
Namespace Infragistics.Win.UltraWinDataSource

    Public Class UltraDataColumn
        Private _dataType As Type = GetType(String)
        Private _defaultValue As Object

        Friend Column As DataColumn

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String

        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(ByVal value As Type)
                _dataType = value
                If Column IsNot Nothing Then Column.DataType = value
            End Set
        End Property

        Public Property DefaultValue As Object
            Get
                Return _defaultValue
            End Get
            Set(ByVal value As Object)
                _defaultValue = value
                If Column IsNot Nothing Then Column.DefaultValue = value
            End Set
        End Property
    End Class

    ''' <summary>The columns of the band; a key may stand only once.</summary>
    Public Class UltraDataColumnsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraDataColumn)

        Private ReadOnly _table As DataTable

        Friend Sub New(ByVal table As DataTable)
            _table = table
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal key As String) As UltraDataColumn
            Get
                For Each column As UltraDataColumn In Me
                    If String.Equals(column.Key, key, StringComparison.OrdinalIgnoreCase) Then Return column
                Next
                Return Nothing
            End Get
        End Property

        Public Overloads Function Add(ByVal key As String) As UltraDataColumn
            Return Add(key, GetType(String))
        End Function

        Public Overloads Function Add(ByVal key As String, ByVal dataType As Type) As UltraDataColumn
            Dim column As New UltraDataColumn(key) With {.DataType = dataType}
            Add(column)
            Return column
        End Function

        Public Sub AddRange(ByVal columns As Object())
            For Each column As UltraDataColumn In columns
                Add(column)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraDataColumn)
            item.Column = _table.Columns.Add(item.Key, item.DataType)
            If item.DefaultValue IsNot Nothing Then item.Column.DefaultValue = item.DefaultValue
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class UltraDataBand
        Private ReadOnly _table As DataTable

        Friend Sub New(ByVal table As DataTable)
            _table = table
            Columns = New UltraDataColumnsCollection(table)
        End Sub

        Public ReadOnly Property Columns As UltraDataColumnsCollection

        Public Property Key As String
            Get
                Return _table.TableName
            End Get
            Set(ByVal value As String)
                _table.TableName = value
            End Set
        End Property
    End Class

    ''' <summary>A row of the data source; cells are read and written by column index or key.
    ''' A cell that holds no value reads as Nothing.</summary>
    Public Class UltraDataRow
        Private ReadOnly _pending As Object()

        Friend DataRow As DataRow

        Friend Sub New(ByVal row As DataRow)
            DataRow = row
        End Sub

        ''' <summary>A row of key and value pairs, filled in when it is added to a data source.</summary>
        Public Sub New(ByVal keysAndValues As Object())
            _pending = keysAndValues
        End Sub

        Public Property Tag As Object

        Public ReadOnly Property Index As Integer
            Get
                Return DataRow.Table.Rows.IndexOf(DataRow)
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return If(DataRow.IsNull(index), Nothing, DataRow(index))
            End Get
            Set(ByVal value As Object)
                DataRow(index) = If(value, DBNull.Value)
            End Set
        End Property

        Default Public Property Item(ByVal key As String) As Object
            Get
                Return If(DataRow.IsNull(key), Nothing, DataRow(key))
            End Get
            Set(ByVal value As Object)
                DataRow(key) = If(value, DBNull.Value)
            End Set
        End Property

        Friend Sub FillPending()
            If _pending Is Nothing Then Return
            For i As Integer = 0 To _pending.Length - 2 Step 2
                If DataRow.Table.Columns.Contains(CStr(_pending(i))) Then Item(CStr(_pending(i))) = _pending(i + 1)
            Next
        End Sub
    End Class

    Public Class UltraDataRowsCollection
        Implements IEnumerable

        Private ReadOnly _source As UltraDataSource

        Friend Sub New(ByVal source As UltraDataSource)
            _source = source
        End Sub

        Public Property Tag As Object

        Public ReadOnly Property Count As Integer
            Get
                Return _source.Table.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraDataRow
            Get
                Return _source.RowOf(_source.Table.Rows(index))
            End Get
        End Property

        Public Function Add() As UltraDataRow
            Return Add(False, True)
        End Function

        ''' <summary>Adds a row of default values at the end, or at the top when asked.</summary>
        Public Function Add(ByVal insertAtTop As Boolean, ByVal fireNotifications As Boolean) As UltraDataRow
            Dim row As DataRow = _source.Table.NewRow()
            If insertAtTop Then _source.Table.Rows.InsertAt(row, 0) Else _source.Table.Rows.Add(row)
            Return _source.RowOf(row)
        End Function

        Public Sub AddRange(ByVal rows As Object())
            For Each row As UltraDataRow In rows
                row.DataRow = _source.Table.NewRow()
                _source.Table.Rows.Add(row.DataRow)
                _source.Keep(row)
                row.FillPending()
            Next
        End Sub

        Public Sub Clear()
            _source.Table.Rows.Clear()
            _source.Forget()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim rows As New List(Of UltraDataRow)
            For Each row As DataRow In _source.Table.Rows
                rows.Add(_source.RowOf(row))
            Next
            Return rows.GetEnumerator()
        End Function
    End Class

    Public Class UltraDataSource
        Inherits Component
        Implements IListSource, ISupportInitialize

        Friend ReadOnly Table As New DataTable("Band 0")
        Private ReadOnly _rowsByDataRow As New Dictionary(Of DataRow, UltraDataRow)

        Public Sub New()
            Band = New UltraDataBand(Table)
            Rows = New UltraDataRowsCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public ReadOnly Property Band As UltraDataBand
        Public ReadOnly Property Rows As UltraDataRowsCollection
        Public Property AllowAdd As Boolean = True
        Public Property AllowDelete As Boolean = True

        ''' <summary>The data source row that stands for a table row.</summary>
        Friend Function RowOf(ByVal row As DataRow) As UltraDataRow
            Dim result As UltraDataRow = Nothing
            If Not _rowsByDataRow.TryGetValue(row, result) Then
                result = New UltraDataRow(row)
                _rowsByDataRow(row) = result
            End If
            Return result
        End Function

        Friend Sub Keep(ByVal row As UltraDataRow)
            _rowsByDataRow(row.DataRow) = row
        End Sub

        Friend Sub Forget()
            _rowsByDataRow.Clear()
        End Sub

        ''' <summary>Holds back change notices to bound controls while many rows are added.</summary>
        Public Sub SuspendBindingNotifications()
            Table.BeginLoadData()
        End Sub

        Public Sub ResumeBindingNotifications()
            Table.EndLoadData()
        End Sub

        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property

        Public Function GetList() As IList Implements IListSource.GetList
            Return Table.DefaultView
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
