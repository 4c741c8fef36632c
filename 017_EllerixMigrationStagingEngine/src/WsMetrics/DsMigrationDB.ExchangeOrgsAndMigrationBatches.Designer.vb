Option Strict Off
Option Explicit On

Namespace WsMetrics
Partial Public Class DsMigrationDB
    Inherits Global.System.Data.DataSet
    
    Partial Public Class ExchangeOrgsDataTable
        Inherits Global.System.Data.TypedTableBase(Of ExchangeOrgsRow)
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event ExchangeOrgsRowChanging As ExchangeOrgsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event ExchangeOrgsRowChanged As ExchangeOrgsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event ExchangeOrgsRowDeleting As ExchangeOrgsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event ExchangeOrgsRowDeleted As ExchangeOrgsRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddExchangeOrgsRow(ByVal row As ExchangeOrgsRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddExchangeOrgsRow( _
                    ByVal OrgGUID As System.Guid,  _
                    ByVal OrgName As String,  _
                    ByVal VersionCode As String,  _
                    ByVal VersionString As String,  _
                    ByVal Is55 As Boolean,  _
                    ByVal ExLegacyExchangeDN As String,  _
                    ByVal DistinguishedName As String,  _
                    ByVal DomainControllerName As String,  _
                    ByVal DomainNamingContext As String,  _
                    ByVal ForestName As String,  _
                    ByVal ForestMode As String,  _
                    ByVal DomainName As String,  _
                    ByVal TotalDCs As Long,  _
                    ByVal WhenCreated As Date,  _
                    ByVal WhenLastUpdated As Date) As ExchangeOrgsRow
            Dim rowExchangeOrgsRow As ExchangeOrgsRow = CType(Me.NewRow,ExchangeOrgsRow)
            Dim columnValuesArray() As Object = New Object() {OrgGUID, OrgName, VersionCode, VersionString, Is55, ExLegacyExchangeDN, DistinguishedName, DomainControllerName, DomainNamingContext, ForestName, ForestMode, DomainName, TotalDCs, WhenCreated, WhenLastUpdated}
            rowExchangeOrgsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowExchangeOrgsRow)
            Return rowExchangeOrgsRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByOrgGUID(ByVal OrgGUID As System.Guid) As ExchangeOrgsRow
            Return CType(Me.Rows.Find(New Object() {OrgGUID}),ExchangeOrgsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As ExchangeOrgsDataTable = CType(MyBase.Clone,ExchangeOrgsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New ExchangeOrgsDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnOrgGUID = MyBase.Columns("OrgGUID")
            Me.columnOrgName = MyBase.Columns("OrgName")
            Me.columnVersionCode = MyBase.Columns("VersionCode")
            Me.columnVersionString = MyBase.Columns("VersionString")
            Me.columnIs55 = MyBase.Columns("Is55")
            Me.columnExLegacyExchangeDN = MyBase.Columns("ExLegacyExchangeDN")
            Me.columnDistinguishedName = MyBase.Columns("DistinguishedName")
            Me.columnDomainControllerName = MyBase.Columns("DomainControllerName")
            Me.columnDomainNamingContext = MyBase.Columns("DomainNamingContext")
            Me.columnForestName = MyBase.Columns("ForestName")
            Me.columnForestMode = MyBase.Columns("ForestMode")
            Me.columnDomainName = MyBase.Columns("DomainName")
            Me.columnTotalDCs = MyBase.Columns("TotalDCs")
            Me.columnWhenCreated = MyBase.Columns("WhenCreated")
            Me.columnWhenLastUpdated = MyBase.Columns("WhenLastUpdated")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnOrgGUID = New Global.System.Data.DataColumn("OrgGUID", GetType(Global.System.Guid), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOrgGUID)
            Me.columnOrgName = New Global.System.Data.DataColumn("OrgName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOrgName)
            Me.columnVersionCode = New Global.System.Data.DataColumn("VersionCode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVersionCode)
            Me.columnVersionString = New Global.System.Data.DataColumn("VersionString", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVersionString)
            Me.columnIs55 = New Global.System.Data.DataColumn("Is55", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIs55)
            Me.columnExLegacyExchangeDN = New Global.System.Data.DataColumn("ExLegacyExchangeDN", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnExLegacyExchangeDN)
            Me.columnDistinguishedName = New Global.System.Data.DataColumn("DistinguishedName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDistinguishedName)
            Me.columnDomainControllerName = New Global.System.Data.DataColumn("DomainControllerName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDomainControllerName)
            Me.columnDomainNamingContext = New Global.System.Data.DataColumn("DomainNamingContext", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDomainNamingContext)
            Me.columnForestName = New Global.System.Data.DataColumn("ForestName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnForestName)
            Me.columnForestMode = New Global.System.Data.DataColumn("ForestMode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnForestMode)
            Me.columnDomainName = New Global.System.Data.DataColumn("DomainName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDomainName)
            Me.columnTotalDCs = New Global.System.Data.DataColumn("TotalDCs", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalDCs)
            Me.columnWhenCreated = New Global.System.Data.DataColumn("WhenCreated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWhenCreated)
            Me.columnWhenLastUpdated = New Global.System.Data.DataColumn("WhenLastUpdated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWhenLastUpdated)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnOrgGUID}, true))
            Me.columnOrgGUID.AllowDBNull = false
            Me.columnOrgGUID.Unique = true
            Me.columnOrgName.MaxLength = 2147483647
            Me.columnVersionCode.MaxLength = 2147483647
            Me.columnVersionString.MaxLength = 2147483647
            Me.columnExLegacyExchangeDN.MaxLength = 2147483647
            Me.columnDistinguishedName.MaxLength = 2147483647
            Me.columnDomainControllerName.MaxLength = 2147483647
            Me.columnDomainNamingContext.MaxLength = 2147483647
            Me.columnForestName.MaxLength = 2147483647
            Me.columnForestMode.MaxLength = 2147483647
            Me.columnDomainName.MaxLength = 2147483647
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewExchangeOrgsRow() As ExchangeOrgsRow
            Return CType(Me.NewRow,ExchangeOrgsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New ExchangeOrgsRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(ExchangeOrgsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.ExchangeOrgsRowChangedEvent) Is Nothing) Then
                RaiseEvent ExchangeOrgsRowChanged(Me, New ExchangeOrgsRowChangeEvent(CType(e.Row,ExchangeOrgsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.ExchangeOrgsRowChangingEvent) Is Nothing) Then
                RaiseEvent ExchangeOrgsRowChanging(Me, New ExchangeOrgsRowChangeEvent(CType(e.Row,ExchangeOrgsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.ExchangeOrgsRowDeletedEvent) Is Nothing) Then
                RaiseEvent ExchangeOrgsRowDeleted(Me, New ExchangeOrgsRowChangeEvent(CType(e.Row,ExchangeOrgsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.ExchangeOrgsRowDeletingEvent) Is Nothing) Then
                RaiseEvent ExchangeOrgsRowDeleting(Me, New ExchangeOrgsRowChangeEvent(CType(e.Row,ExchangeOrgsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveExchangeOrgsRow(ByVal row As ExchangeOrgsRow)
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
            attribute2.FixedValue = "ExchangeOrgsDataTable"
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
    Partial Public Class MigrationBatchesDataTable
        Inherits Global.System.Data.TypedTableBase(Of MigrationBatchesRow)
        
        Private columnBatchGUID As Global.System.Data.DataColumn
        
        Private columnBatchName As Global.System.Data.DataColumn
        
        Private columnTotalUsers As Global.System.Data.DataColumn
        
        Private columnAssignedHostName As Global.System.Data.DataColumn
        
        Private columnAssignedHostGUID As Global.System.Data.DataColumn
        
        Private columnTargetOrgGUID As Global.System.Data.DataColumn
        
        Private columnSourceOrgGUID As Global.System.Data.DataColumn
        
        Private columnWhenStarted As Global.System.Data.DataColumn
        
        Private columnWhenCompleted As Global.System.Data.DataColumn
        
        Private columnIsBackFill As Global.System.Data.DataColumn
        
        Private columnTotalActive As Global.System.Data.DataColumn
        
        Private columnTotalCompleted As Global.System.Data.DataColumn
        
        Private columnTotalFailed As Global.System.Data.DataColumn
        
        Private columnTotalPending As Global.System.Data.DataColumn
        
        Private columnTotalBackFillReady As Global.System.Data.DataColumn
        
        Private columnIsDryRun As Global.System.Data.DataColumn
        
        Private columnBatchPath As Global.System.Data.DataColumn
        
        Private columnTotalProvisioned As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "MigrationBatches"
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
        Public ReadOnly Property BatchGUIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBatchGUID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property BatchNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBatchName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalUsersColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalUsers
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property AssignedHostNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAssignedHostName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property AssignedHostGUIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAssignedHostGUID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TargetOrgGUIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTargetOrgGUID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property SourceOrgGUIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSourceOrgGUID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property WhenStartedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWhenStarted
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property WhenCompletedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWhenCompleted
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property IsBackFillColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsBackFill
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalActiveColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalActive
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalCompletedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalCompleted
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalFailedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalFailed
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalPendingColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalPending
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalBackFillReadyColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalBackFillReady
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property IsDryRunColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsDryRun
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property BatchPathColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBatchPath
            End Get
        End Property
        
    End Class
    
End Class
End Namespace
