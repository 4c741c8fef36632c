' Defines two strongly typed tables of the DsMigrationDB data set: MetricsDataTable, which holds
' one row per migration metrics record, and the start of ConsoleMessagesDataTable. InitClass
' builds the Metrics columns in a fixed order, adds them and makes RowID an auto-numbered primary
' key. InitVars re-points the cached column fields at the columns of an existing table after
' cloning. Typed add, find and remove methods and the four row events wrap the base DataTable
' behaviour, and the base row notifications are re-raised as typed MetricsRowChangeEvent objects.
' GetTypedTableSchema supplies the XML schema type and adds the data set schema to a schema set
' only when an identical copy is not already there.
Namespace WsAzure
    
    Partial Public Class DsMigrationDB
        Inherits DataSet
        
        Partial Public Class MetricsDataTable
            Inherits TypedTableBase(Of MetricsRow)
            
            ''' <summary>
            ''' The four typed row events are raised from the OnRow* overrides below, each just
            ''' after the base method has raised the matching untyped DataTable event.
            ''' </summary>
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event MetricsRowChanging As MetricsRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event MetricsRowChanged As MetricsRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event MetricsRowDeleting As MetricsRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event MetricsRowDeleted As MetricsRowChangeEventHandler
            
            ''' <summary>
            ''' The column accessors return the fields that InitClass fills when it builds the
            ''' columns and that InitVars re-points after Clone, so they always reflect the table
            ''' instance they are called on.
            ''' </summary>
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property MapiDurationTotalSecColumn() As DataColumn
                Get
                    Return Me.columnMapiDurationTotalSec
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property MaxBpsColumn() As DataColumn
                Get
                    Return Me.columnMaxBps
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property AVgBPsColumn() As DataColumn
                Get
                    Return Me.columnAVgBPs
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property RowIDColumn() As DataColumn
                Get
                    Return Me.columnRowID
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property TargetUserADGUIDColumn() As DataColumn
                Get
                    Return Me.columnTargetUserADGUID
                End Get
            End Property
            
            ''' <summary>
            ''' Rows.Count includes rows marked Deleted that have not yet been removed by
            ''' AcceptChanges. Browsable(false) hides this property from designer property grids.
            ''' </summary>
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
             System.ComponentModel.Browsable(false)>  _
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property
            
            ''' <summary>
            ''' Casts the untyped row at the index, so an index outside 0 to Count-1 throws from the
            ''' Rows collection. The cast succeeds because NewRowFromBuilder makes every row of this
            ''' table a MetricsRow.
            ''' </summary>
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Default ReadOnly Property Item(ByVal index As Integer) As MetricsRow
                Get
                    Return CType(Me.Rows(index),MetricsRow)
                End Get
            End Property
            
            ''' <summary>
            ''' The row must be a detached row created by this table, for example from
            ''' NewMetricsRow. A row that already belongs to a table is rejected by Rows.Add.
            ''' </summary>
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Overloads Sub AddMetricsRow(ByVal row As MetricsRow)
                Me.Rows.Add(row)
            End Sub
            
            ''' <summary>
            ''' Takes one argument per column except RowID, which the table numbers itself. The
            ''' table's constraints are checked when the row is added, not when the values are
            ''' assigned.
            ''' </summary>
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Overloads Function AddMetricsRow( _
                        ByVal BatchGUID As System.Guid,  _
                        ByVal TotalSourceItems As Long,  _
                        ByVal TotalSourceItemsAfter As Long,  _
                        ByVal TotalTargetItems As Long,  _
                        ByVal TotalTargetItemsAfter As Long,  _
                        ByVal TotalSize As Long,  _
                        ByVal ItemsMigrated As Long,  _
                        ByVal ItemsSkipped As Long,  _
                        ByVal BytesMigrated As Long,  _
                        ByVal MigStarted As Date,  _
                        ByVal MigEnded As Date,  _
                        ByVal MigrationDuration As String,  _
                        ByVal MapiStart As Date,  _
                        ByVal MapiStop As Date,  _
                        ByVal MapiDuration As String,  _
                        ByVal KbitsSec As Single,  _
                        ByVal MessageSec As Single,  _
                        ByVal MigrationState As Integer,  _
                        ByVal Isbackground As Boolean,  _
                        ByVal IsDryRun As Boolean,  _
                        ByVal SourceExchangeServerName As String,  _
                        ByVal TargetDataBase As String,  _
                        ByVal TargetExchangeServerName As String,  _
                        ByVal MigDurationTotalSec As String,  _
                        ByVal MapiDurationTotalSec As String,  _
                        ByVal MaxBps As Double,  _
                        ByVal AVgBPs As Double,  _
                        ByVal TargetUserADGUID As System.Guid) As MetricsRow
                ' NewRow goes through NewRowFromBuilder, which is why the cast to MetricsRow is
                ' valid.
                Dim rowMetricsRow As MetricsRow = CType(Me.NewRow,MetricsRow)
                ' The array order must match the order in which InitClass adds the columns: 29
                ' entries, with Nothing in position 28 for RowID. That Nothing keeps the generated
                ' auto-increment value instead of overwriting it, so the first row added to an
                ' empty table gets RowID -1. Adding, removing or reordering a column in InitClass
                ' without changing this array shifts every value after that point.
                Dim columnValuesArray() As Object = New Object() {BatchGUID, TotalSourceItems, TotalSourceItemsAfter, TotalTargetItems, TotalTargetItemsAfter, TotalSize, ItemsMigrated, ItemsSkipped, BytesMigrated, MigStarted, MigEnded, MigrationDuration, MapiStart, MapiStop, MapiDuration, KbitsSec, MessageSec, MigrationState, Isbackground, IsDryRun, SourceExchangeServerName, TargetDataBase, TargetExchangeServerName, MigDurationTotalSec, MapiDurationTotalSec, MaxBps, AVgBPs, Nothing, TargetUserADGUID}
                ' ItemArray converts each value to its column's type and throws if a value cannot
                ' be converted or if the array has more entries than the table has columns.
                rowMetricsRow.ItemArray = columnValuesArray
                ' Adding the row checks the RowID unique constraint and the non-null rule on
                ' TargetUserADGUID. A Guid parameter can never be Nothing, so the null check on
                ' TargetUserADGUID does not fail through this overload.
                Me.Rows.Add(rowMetricsRow)
                Return rowMetricsRow
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Function FindByRowID(ByVal RowID As Integer) As MetricsRow
                ' Rows.Find works only because InitClass makes RowID the primary key. It returns
                ' Nothing when no row matches, so FindByRowID(-1) returns the first locally added
                ' row, or Nothing if that row has been removed.
                Return CType(Me.Rows.Find(New Object() {RowID}),MetricsRow)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Overrides Function Clone() As DataTable
                ' MyBase.Clone builds the copy through CreateInstance. InitVars then points the
                ' column fields at the clone's own columns, so the accessors on the copy do not
                ' hand back the source table's columns.
                Dim cln As MetricsDataTable = CType(MyBase.Clone,MetricsDataTable)
                cln.InitVars
                Return cln
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Function CreateInstance() As DataTable
                ' The base DataTable calls this when it needs a new table of the same kind, such
                ' as in Clone, so the result is a MetricsDataTable rather than a plain DataTable.
                Return New MetricsDataTable()
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Friend Sub InitVars()
                ' Looks each column up by name. A name missing from Columns leaves its field
                ' Nothing rather than throwing, so a renamed column shows up later as a null
                ' column accessor.
                Me.columnBatchGUID = MyBase.Columns("BatchGUID")
                Me.columnTotalSourceItems = MyBase.Columns("TotalSourceItems")
                Me.columnTotalSourceItemsAfter = MyBase.Columns("TotalSourceItemsAfter")
                Me.columnTotalTargetItems = MyBase.Columns("TotalTargetItems")
                Me.columnTotalTargetItemsAfter = MyBase.Columns("TotalTargetItemsAfter")
                Me.columnTotalSize = MyBase.Columns("TotalSize")
                Me.columnItemsMigrated = MyBase.Columns("ItemsMigrated")
                Me.columnItemsSkipped = MyBase.Columns("ItemsSkipped")
                Me.columnBytesMigrated = MyBase.Columns("BytesMigrated")
                Me.columnMigStarted = MyBase.Columns("MigStarted")
                Me.columnMigEnded = MyBase.Columns("MigEnded")
                Me.columnMigrationDuration = MyBase.Columns("MigrationDuration")
                Me.columnMapiStart = MyBase.Columns("MapiStart")
                Me.columnMapiStop = MyBase.Columns("MapiStop")
                Me.columnMapiDuration = MyBase.Columns("MapiDuration")
                Me.columnKbitsSec = MyBase.Columns("KbitsSec")
                Me.columnMessageSec = MyBase.Columns("MessageSec")
                Me.columnMigrationState = MyBase.Columns("MigrationState")
                Me.columnIsbackground = MyBase.Columns("Isbackground")
                Me.columnIsDryRun = MyBase.Columns("IsDryRun")
                Me.columnSourceExchangeServerName = MyBase.Columns("SourceExchangeServerName")
                Me.columnTargetDataBase = MyBase.Columns("TargetDataBase")
                Me.columnTargetExchangeServerName = MyBase.Columns("TargetExchangeServerName")
                Me.columnMigDurationTotalSec = MyBase.Columns("MigDurationTotalSec")
                Me.columnMapiDurationTotalSec = MyBase.Columns("MapiDurationTotalSec")
                Me.columnMaxBps = MyBase.Columns("MaxBps")
                Me.columnAVgBPs = MyBase.Columns("AVgBPs")
                Me.columnRowID = MyBase.Columns("RowID")
                Me.columnTargetUserADGUID = MyBase.Columns("TargetUserADGUID")
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Private Sub InitClass()
                ' The order of these Columns.Add calls fixes each column's ordinal, and
                ' AddMetricsRow's value array depends on that order.
                Me.columnBatchGUID = New DataColumn("BatchGUID", GetType(System.Guid), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnBatchGUID)
                Me.columnTotalSourceItems = New DataColumn("TotalSourceItems", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTotalSourceItems)
                Me.columnTotalSourceItemsAfter = New DataColumn("TotalSourceItemsAfter", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTotalSourceItemsAfter)
                Me.columnTotalTargetItems = New DataColumn("TotalTargetItems", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTotalTargetItems)
                Me.columnTotalTargetItemsAfter = New DataColumn("TotalTargetItemsAfter", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTotalTargetItemsAfter)
                Me.columnTotalSize = New DataColumn("TotalSize", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTotalSize)
                Me.columnItemsMigrated = New DataColumn("ItemsMigrated", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnItemsMigrated)
                Me.columnItemsSkipped = New DataColumn("ItemsSkipped", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnItemsSkipped)
                Me.columnBytesMigrated = New DataColumn("BytesMigrated", GetType(Long), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnBytesMigrated)
                Me.columnMigStarted = New DataColumn("MigStarted", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMigStarted)
                Me.columnMigEnded = New DataColumn("MigEnded", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMigEnded)
                Me.columnMigrationDuration = New DataColumn("MigrationDuration", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMigrationDuration)
                Me.columnMapiStart = New DataColumn("MapiStart", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMapiStart)
                Me.columnMapiStop = New DataColumn("MapiStop", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMapiStop)
                Me.columnMapiDuration = New DataColumn("MapiDuration", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMapiDuration)
                Me.columnKbitsSec = New DataColumn("KbitsSec", GetType(Single), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnKbitsSec)
                Me.columnMessageSec = New DataColumn("MessageSec", GetType(Single), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMessageSec)
                Me.columnMigrationState = New DataColumn("MigrationState", GetType(Integer), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMigrationState)
                Me.columnIsbackground = New DataColumn("Isbackground", GetType(Boolean), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnIsbackground)
                Me.columnIsDryRun = New DataColumn("IsDryRun", GetType(Boolean), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnIsDryRun)
                Me.columnSourceExchangeServerName = New DataColumn("SourceExchangeServerName", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnSourceExchangeServerName)
                Me.columnTargetDataBase = New DataColumn("TargetDataBase", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTargetDataBase)
                Me.columnTargetExchangeServerName = New DataColumn("TargetExchangeServerName", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTargetExchangeServerName)
                Me.columnMigDurationTotalSec = New DataColumn("MigDurationTotalSec", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMigDurationTotalSec)
                Me.columnMapiDurationTotalSec = New DataColumn("MapiDurationTotalSec", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMapiDurationTotalSec)
                Me.columnMaxBps = New DataColumn("MaxBps", GetType(Double), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMaxBps)
                Me.columnAVgBPs = New DataColumn("AVgBPs", GetType(Double), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnAVgBPs)
                Me.columnRowID = New DataColumn("RowID", GetType(Integer), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnRowID)
                Me.columnTargetUserADGUID = New DataColumn("TargetUserADGUID", GetType(System.Guid), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnTargetUserADGUID)
                ' The final True makes RowID the table's primary key, which FindByRowID relies on.
                Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnRowID}, true))
                ' 2147483647 is Integer.MaxValue, so these string columns have no practical length
                ' limit inside the data set.
                Me.columnMigrationDuration.MaxLength = 2147483647
                Me.columnMapiDuration.MaxLength = 2147483647
                Me.columnSourceExchangeServerName.MaxLength = 2147483647
                Me.columnTargetDataBase.MaxLength = 2147483647
                Me.columnTargetExchangeServerName.MaxLength = 2147483647
                Me.columnMigDurationTotalSec.MaxLength = 2147483647
                Me.columnMapiDurationTotalSec.MaxLength = 2147483647
                ' A seed of -1 and a step of -1 number locally added rows -1, -2, -3 and so on,
                ' keeping generated keys negative and apart from any positive RowID values the
                ' table also holds.
                Me.columnRowID.AutoIncrement = true
                Me.columnRowID.AutoIncrementSeed = -1
                Me.columnRowID.AutoIncrementStep = -1
                Me.columnRowID.AllowDBNull = false
                ' Once a row is in the table its RowID cannot be changed, so the key found by
                ' FindByRowID stays stable for that row.
                Me.columnRowID.ReadOnly = true
                Me.columnRowID.Unique = true
                ' Adding or updating a row with DBNull in TargetUserADGUID throws, which makes
                ' this the second required column after RowID.
                Me.columnTargetUserADGUID.AllowDBNull = false
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Function NewMetricsRow() As MetricsRow
                ' Returns a detached row that gets the table's columns and defaults. It must still
                ' be passed to AddMetricsRow before it is part of the table.
                Return CType(Me.NewRow,MetricsRow)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                ' Called by the base NewRow, so every row this table creates is a MetricsRow.
                Return New MetricsRow(builder)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Function GetRowType() As System.Type
                ' Tells the base table which row class its typed rows use.
                Return GetType(MetricsRow)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
                ' The base call comes first, so handlers on the untyped RowChanged event run
                ' before handlers on MetricsRowChanged. The cast is valid because every row in
                ' this table is a MetricsRow.
                MyBase.OnRowChanged(e)
                RaiseEvent MetricsRowChanged(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
                ' Runs before the change is applied. An exception from a handler of either the
                ' untyped or the typed event stops the change.
                MyBase.OnRowChanging(e)
                RaiseEvent MetricsRowChanging(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
                ' Raised after a row has been marked Deleted, so reading current values from e.Row
                ' in a handler throws. Only the original version can still be read.
                MyBase.OnRowDeleted(e)
                RaiseEvent MetricsRowDeleted(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
                ' Raised before the delete. The row still holds its current values when the typed
                ' handlers see it.
                MyBase.OnRowDeleting(e)
                RaiseEvent MetricsRowDeleting(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Sub RemoveMetricsRow(ByVal row As MetricsRow)
                ' Rows.Remove takes the row out of the collection at once instead of marking it
                ' Deleted, so no pending delete remains for a later save.
                Me.Rows.Remove(row)
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
                ' Builds the XML schema type for this table. It is a sequence of any elements from
                ' the XML Schema namespace followed by any elements from the diffgram namespace,
                ' plus two fixed attributes that name the data set namespace and the table type.
                ' As a side effect it makes sure the data set's schema is in xs.
                Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
                Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
                ' A new DsMigrationDB is created only to read its namespace and its serializable
                ' schema.
                Dim ds As DsMigrationDB = New DsMigrationDB()
                Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
                any1.Namespace = "http://www.w3.org/2001/XMLSchema"
                any1.MinOccurs = New Decimal(0)
                ' MinOccurs 0 and MaxOccurs Decimal.MaxValue let any number of schema elements
                ' appear, including none, while the diffgram element below must appear at least
                ' once.
                any1.MaxOccurs = Decimal.MaxValue
                any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
                sequence.Items.Add(any1)
                Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
                any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
                any2.MinOccurs = New Decimal(1)
                any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
                sequence.Items.Add(any2)
                Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
                attribute1.Name = "namespace"
                attribute1.FixedValue = ds.Namespace
                type.Attributes.Add(attribute1)
                Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
                attribute2.Name = "tableTypeName"
                attribute2.FixedValue = "MetricsDataTable"
                type.Attributes.Add(attribute2)
                type.Particle = sequence
                Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
                ' When xs already holds schemas for the same target namespace, each one is written
                ' out and compared byte for byte with the data set schema, so the same schema is
                ' not added twice.
                If xs.Contains(dsSchema.TargetNamespace) Then
                    Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
                    Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
                    Try 
                        Dim schema As System.Xml.Schema.XmlSchema = Nothing
                        ' The data set schema is written to s1 once. Each candidate schema is then
                        ' rewritten into s2 for comparison.
                        dsSchema.Write(s1)
                        Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                        Do While schemas.MoveNext
                            schema = CType(schemas.Current,System.Xml.Schema.XmlSchema)
                            ' Clears s2 so that bytes left over from the previous candidate do not
                            ' take part in this comparison.
                            s2.SetLength(0)
                            schema.Write(s2)
                            ' Equal length is checked first as a cheap filter. It also ensures s2
                            ' cannot run out before s1 in the byte loop.
                            If (s1.Length = s2.Length) Then
                                s1.Position = 0
                                s2.Position = 0
                                
                                ' Advances both streams while their bytes match. The loop ends
                                ' either at the end of s1 or just past the first differing byte.
                                Do While ((s1.Position <> s1.Length)  _
                                            AndAlso (s1.ReadByte = s2.ReadByte))
                                    
                                    
                                Loop
                                ' Reaching the end of s1 means every byte matched. An identical
                                ' schema is already registered, so the type is returned without
                                ' adding another copy.
                                If (s1.Position = s1.Length) Then
                                    Return type
                                End If
                            End If
                            
                        Loop
                    Finally
                        ' The Finally block closes both streams on every exit from the Try,
                        ' including the early Return above.
                        If (Not (s1) Is Nothing) Then
                            s1.Close
                        End If
                        If (Not (s2) Is Nothing) Then
                            s2.Close
                        End If
                    End Try
                End If
                ' Reached when xs has no schema for the namespace, or when none of its schemas
                ' matches byte for byte, so the data set schema is added here.
                xs.Add(dsSchema)
                Return type
            End Function
        End Class
        
        '''<summary>
        '''Represents the strongly named DataTable class.
        '''</summary>
        <System.Serializable(),  _
         System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
        Partial Public Class ConsoleMessagesDataTable
            Inherits TypedTableBase(Of ConsoleMessagesRow)
            
            ''' <summary>
            ''' These fields hold the column objects that the column accessor properties return.
            ''' They are filled during column setup and re-pointed by InitVars after
            ''' deserialization.
            ''' </summary>
            Private columnID As DataColumn
            
            Private columnOrgGUID As DataColumn
            
            Private columnMessage As DataColumn
            
            Private columnIsHardStopMessage As DataColumn
            
            Private columnIsMessageHTML As DataColumn
            
            Private columnMessageDateTime As DataColumn
            
            Private columnSubject As DataColumn
            
            Private columnHasExpiration As DataColumn
            
            Private columnExpirationDate As DataColumn
            
            Private columnFrom As DataColumn
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Sub New()
                ' TableName is set before the columns are built. BeginInit and EndInit bracket
                ' InitClass so the table is put into its initialising state while the columns are
                ' set up.
                MyBase.New
                Me.TableName = "ConsoleMessages"
                Me.BeginInit
                Me.InitClass
                Me.EndInit
            End Sub
            
            ''' <summary>
            ''' Copies table-level settings from an existing untyped table without copying any
            ''' columns. The source table must belong to a DataSet, because its settings are
            ''' compared with the DataSet's.
            ''' </summary>
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Friend Sub New(ByVal table As DataTable)
                MyBase.New
                Me.TableName = table.TableName
                ' CaseSensitive, Locale and Namespace are copied only when the source table
                ' overrides its DataSet's value. Otherwise the new table keeps inheriting them
                ' from whichever DataSet it joins. Locales are compared by culture name through
                ' ToString.
                If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                    Me.CaseSensitive = table.CaseSensitive
                End If
                If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                    Me.Locale = table.Locale
                End If
                If (table.Namespace <> table.DataSet.Namespace) Then
                    Me.Namespace = table.Namespace
                End If
                ' Prefix and MinimumCapacity are copied whatever their values.
                Me.Prefix = table.Prefix
                Me.MinimumCapacity = table.MinimumCapacity
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                ' The base constructor restores the table's columns and data from the serialized
                ' form. InitVars must then run, or the column fields and accessors would stay
                ' Nothing.
                MyBase.New(info, context)
                Me.InitVars
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property IDColumn() As DataColumn
                Get
                    ' Returns the field that InitVars re-points after deserialization, so it is
                    ' Nothing until the columns have been bound.
                    Return Me.columnID
                End Get
            End Property
            
        End Class
        
    End Class
    
End Namespace
