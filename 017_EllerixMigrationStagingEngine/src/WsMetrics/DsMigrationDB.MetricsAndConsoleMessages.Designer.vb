Option Strict Off
Option Explicit On

Namespace WsMetrics
Partial Public Class DsMigrationDB
    Inherits Global.System.Data.DataSet
    
    Partial Public Class MetricsDataTable
        Inherits Global.System.Data.TypedTableBase(Of MetricsRow)
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MetricsRowChanging As MetricsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MetricsRowChanged As MetricsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MetricsRowDeleting As MetricsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MetricsRowDeleted As MetricsRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property MapiDurationTotalSecColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMapiDurationTotalSec
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property MaxBpsColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMaxBps
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property AVgBPsColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAVgBPs
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property RowIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRowID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TargetUserADGUIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTargetUserADGUID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As MetricsRow
            Get
                Return CType(Me.Rows(index),MetricsRow)
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddMetricsRow(ByVal row As MetricsRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
            Dim rowMetricsRow As MetricsRow = CType(Me.NewRow,MetricsRow)
            Dim columnValuesArray() As Object = New Object() {BatchGUID, TotalSourceItems, TotalSourceItemsAfter, TotalTargetItems, TotalTargetItemsAfter, TotalSize, ItemsMigrated, ItemsSkipped, BytesMigrated, MigStarted, MigEnded, MigrationDuration, MapiStart, MapiStop, MapiDuration, KbitsSec, MessageSec, MigrationState, Isbackground, IsDryRun, SourceExchangeServerName, TargetDataBase, TargetExchangeServerName, MigDurationTotalSec, MapiDurationTotalSec, MaxBps, AVgBPs, Nothing, TargetUserADGUID}
            rowMetricsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowMetricsRow)
            Return rowMetricsRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByRowID(ByVal RowID As Integer) As MetricsRow
            Return CType(Me.Rows.Find(New Object() {RowID}),MetricsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As MetricsDataTable = CType(MyBase.Clone,MetricsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New MetricsDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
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
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnBatchGUID = New Global.System.Data.DataColumn("BatchGUID", GetType(System.Guid), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBatchGUID)
            Me.columnTotalSourceItems = New Global.System.Data.DataColumn("TotalSourceItems", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalSourceItems)
            Me.columnTotalSourceItemsAfter = New Global.System.Data.DataColumn("TotalSourceItemsAfter", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalSourceItemsAfter)
            Me.columnTotalTargetItems = New Global.System.Data.DataColumn("TotalTargetItems", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalTargetItems)
            Me.columnTotalTargetItemsAfter = New Global.System.Data.DataColumn("TotalTargetItemsAfter", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalTargetItemsAfter)
            Me.columnTotalSize = New Global.System.Data.DataColumn("TotalSize", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalSize)
            Me.columnItemsMigrated = New Global.System.Data.DataColumn("ItemsMigrated", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnItemsMigrated)
            Me.columnItemsSkipped = New Global.System.Data.DataColumn("ItemsSkipped", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnItemsSkipped)
            Me.columnBytesMigrated = New Global.System.Data.DataColumn("BytesMigrated", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBytesMigrated)
            Me.columnMigStarted = New Global.System.Data.DataColumn("MigStarted", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMigStarted)
            Me.columnMigEnded = New Global.System.Data.DataColumn("MigEnded", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMigEnded)
            Me.columnMigrationDuration = New Global.System.Data.DataColumn("MigrationDuration", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMigrationDuration)
            Me.columnMapiStart = New Global.System.Data.DataColumn("MapiStart", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMapiStart)
            Me.columnMapiStop = New Global.System.Data.DataColumn("MapiStop", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMapiStop)
            Me.columnMapiDuration = New Global.System.Data.DataColumn("MapiDuration", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMapiDuration)
            Me.columnKbitsSec = New Global.System.Data.DataColumn("KbitsSec", GetType(Single), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnKbitsSec)
            Me.columnMessageSec = New Global.System.Data.DataColumn("MessageSec", GetType(Single), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMessageSec)
            Me.columnMigrationState = New Global.System.Data.DataColumn("MigrationState", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMigrationState)
            Me.columnIsbackground = New Global.System.Data.DataColumn("Isbackground", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsbackground)
            Me.columnIsDryRun = New Global.System.Data.DataColumn("IsDryRun", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsDryRun)
            Me.columnSourceExchangeServerName = New Global.System.Data.DataColumn("SourceExchangeServerName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSourceExchangeServerName)
            Me.columnTargetDataBase = New Global.System.Data.DataColumn("TargetDataBase", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTargetDataBase)
            Me.columnTargetExchangeServerName = New Global.System.Data.DataColumn("TargetExchangeServerName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTargetExchangeServerName)
            Me.columnMigDurationTotalSec = New Global.System.Data.DataColumn("MigDurationTotalSec", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMigDurationTotalSec)
            Me.columnMapiDurationTotalSec = New Global.System.Data.DataColumn("MapiDurationTotalSec", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMapiDurationTotalSec)
            Me.columnMaxBps = New Global.System.Data.DataColumn("MaxBps", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMaxBps)
            Me.columnAVgBPs = New Global.System.Data.DataColumn("AVgBPs", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAVgBPs)
            Me.columnRowID = New Global.System.Data.DataColumn("RowID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRowID)
            Me.columnTargetUserADGUID = New Global.System.Data.DataColumn("TargetUserADGUID", GetType(System.Guid), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTargetUserADGUID)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnRowID}, true))
            Me.columnMigrationDuration.MaxLength = 2147483647
            Me.columnMapiDuration.MaxLength = 2147483647
            Me.columnSourceExchangeServerName.MaxLength = 2147483647
            Me.columnTargetDataBase.MaxLength = 2147483647
            Me.columnTargetExchangeServerName.MaxLength = 2147483647
            Me.columnMigDurationTotalSec.MaxLength = 2147483647
            Me.columnMapiDurationTotalSec.MaxLength = 2147483647
            Me.columnRowID.AutoIncrement = true
            Me.columnRowID.AutoIncrementSeed = -1
            Me.columnRowID.AutoIncrementStep = -1
            Me.columnRowID.AllowDBNull = false
            Me.columnRowID.ReadOnly = true
            Me.columnRowID.Unique = true
            Me.columnTargetUserADGUID.AllowDBNull = false
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewMetricsRow() As MetricsRow
            Return CType(Me.NewRow,MetricsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MetricsRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MetricsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.MetricsRowChangedEvent) Is Nothing) Then
                RaiseEvent MetricsRowChanged(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.MetricsRowChangingEvent) Is Nothing) Then
                RaiseEvent MetricsRowChanging(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.MetricsRowDeletedEvent) Is Nothing) Then
                RaiseEvent MetricsRowDeleted(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.MetricsRowDeletingEvent) Is Nothing) Then
                RaiseEvent MetricsRowDeleting(Me, New MetricsRowChangeEvent(CType(e.Row,MetricsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveMetricsRow(ByVal row As MetricsRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As DsMigrationDB = New DsMigrationDB()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "MetricsDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class ConsoleMessagesDataTable
        Inherits Global.System.Data.TypedTableBase(Of ConsoleMessagesRow)
        
        Private columnID As Global.System.Data.DataColumn
        
        Private columnOrgGUID As Global.System.Data.DataColumn
        
        Private columnMessage As Global.System.Data.DataColumn
        
        Private columnIsHardStopMessage As Global.System.Data.DataColumn
        
        Private columnIsMessageHTML As Global.System.Data.DataColumn
        
        Private columnMessageDateTime As Global.System.Data.DataColumn
        
        Private columnSubject As Global.System.Data.DataColumn
        
        Private columnHasExpiration As Global.System.Data.DataColumn
        
        Private columnExpirationDate As Global.System.Data.DataColumn
        
        Private columnFrom As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "ConsoleMessages"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property IDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnID
            End Get
        End Property
        
    End Class
    
End Class
End Namespace
