Option Strict Off
Option Explicit On

Namespace WsAzure
Partial Public Class DsMigrationDB
    Inherits Global.System.Data.DataSet
    
    Partial Public Class MigrationConsolesDataTable
        Inherits Global.System.Data.TypedTableBase(Of MigrationConsolesRow)
        
        Private columnWorkstationGUID As Global.System.Data.DataColumn
        
        Private columnHostName As Global.System.Data.DataColumn
        
        Private columnLastLoggedInUser As Global.System.Data.DataColumn
        
        Private columnMMMLicenseCount As Global.System.Data.DataColumn
        
        Private columnOSFullName As Global.System.Data.DataColumn
        
        Private columnOSPlatform As Global.System.Data.DataColumn
        
        Private columnOSVersion As Global.System.Data.DataColumn
        
        Private columnOSPhysicalMemory As Global.System.Data.DataColumn
        
        Private columnOSLCID As Global.System.Data.DataColumn
        
        Private columnSoftwareVersion As Global.System.Data.DataColumn
        
        Private columnIsLicensed As Global.System.Data.DataColumn
        
        Private columnLicenseInfo As Global.System.Data.DataColumn
        
        Private columnHostFQDN As Global.System.Data.DataColumn
        
        Private columnHostIP As Global.System.Data.DataColumn
        
        Private columnHostCPUCount As Global.System.Data.DataColumn
        
        Private columnHostCpuARCHITECTURE As Global.System.Data.DataColumn
        
        Private columnHostCpuIDENTIFIER As Global.System.Data.DataColumn
        
        Private columnLastUpdated As Global.System.Data.DataColumn
        
        Private columnWhenCreated As Global.System.Data.DataColumn
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MigrationConsolesRowChanged As MigrationConsolesRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MigrationConsolesRowDeleting As MigrationConsolesRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MigrationConsolesRowDeleted As MigrationConsolesRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddMigrationConsolesRow(ByVal row As MigrationConsolesRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddMigrationConsolesRow(ByVal WorkstationGUID As System.Guid, ByVal HostName As String, ByVal LastLoggedInUser As String, ByVal MMMLicenseCount As Long, ByVal OSFullName As String, ByVal OSPlatform As String, ByVal OSVersion As String, ByVal OSPhysicalMemory As Long, ByVal OSLCID As String, ByVal SoftwareVersion As String, ByVal IsLicensed As Boolean, ByVal LicenseInfo As String, ByVal HostFQDN As String, ByVal HostIP As String, ByVal HostCPUCount As Integer, ByVal HostCpuARCHITECTURE As String, ByVal HostCpuIDENTIFIER As String, ByVal LastUpdated As Date, ByVal WhenCreated As Date) As MigrationConsolesRow
            Dim rowMigrationConsolesRow As MigrationConsolesRow = CType(Me.NewRow,MigrationConsolesRow)
            Dim columnValuesArray() As Object = New Object() {WorkstationGUID, HostName, LastLoggedInUser, MMMLicenseCount, OSFullName, OSPlatform, OSVersion, OSPhysicalMemory, OSLCID, SoftwareVersion, IsLicensed, LicenseInfo, HostFQDN, HostIP, HostCPUCount, HostCpuARCHITECTURE, HostCpuIDENTIFIER, LastUpdated, WhenCreated}
            rowMigrationConsolesRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowMigrationConsolesRow)
            Return rowMigrationConsolesRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByWorkstationGUID(ByVal WorkstationGUID As System.Guid) As MigrationConsolesRow
            Return CType(Me.Rows.Find(New Object() {WorkstationGUID}),MigrationConsolesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As MigrationConsolesDataTable = CType(MyBase.Clone,MigrationConsolesDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New MigrationConsolesDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnWorkstationGUID = MyBase.Columns("WorkstationGUID")
            Me.columnHostName = MyBase.Columns("HostName")
            Me.columnLastLoggedInUser = MyBase.Columns("LastLoggedInUser")
            Me.columnMMMLicenseCount = MyBase.Columns("MMMLicenseCount")
            Me.columnOSFullName = MyBase.Columns("OSFullName")
            Me.columnOSPlatform = MyBase.Columns("OSPlatform")
            Me.columnOSVersion = MyBase.Columns("OSVersion")
            Me.columnOSPhysicalMemory = MyBase.Columns("OSPhysicalMemory")
            Me.columnOSLCID = MyBase.Columns("OSLCID")
            Me.columnSoftwareVersion = MyBase.Columns("SoftwareVersion")
            Me.columnIsLicensed = MyBase.Columns("IsLicensed")
            Me.columnLicenseInfo = MyBase.Columns("LicenseInfo")
            Me.columnHostFQDN = MyBase.Columns("HostFQDN")
            Me.columnHostIP = MyBase.Columns("HostIP")
            Me.columnHostCPUCount = MyBase.Columns("HostCPUCount")
            Me.columnHostCpuARCHITECTURE = MyBase.Columns("HostCpuARCHITECTURE")
            Me.columnHostCpuIDENTIFIER = MyBase.Columns("HostCpuIDENTIFIER")
            Me.columnLastUpdated = MyBase.Columns("LastUpdated")
            Me.columnWhenCreated = MyBase.Columns("WhenCreated")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnWorkstationGUID = New Global.System.Data.DataColumn("WorkstationGUID", GetType(Global.System.Guid), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWorkstationGUID)
            Me.columnHostName = New Global.System.Data.DataColumn("HostName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHostName)
            Me.columnLastLoggedInUser = New Global.System.Data.DataColumn("LastLoggedInUser", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLastLoggedInUser)
            Me.columnMMMLicenseCount = New Global.System.Data.DataColumn("MMMLicenseCount", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMMMLicenseCount)
            Me.columnOSFullName = New Global.System.Data.DataColumn("OSFullName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOSFullName)
            Me.columnOSPlatform = New Global.System.Data.DataColumn("OSPlatform", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOSPlatform)
            Me.columnOSVersion = New Global.System.Data.DataColumn("OSVersion", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOSVersion)
            Me.columnOSPhysicalMemory = New Global.System.Data.DataColumn("OSPhysicalMemory", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOSPhysicalMemory)
            Me.columnOSLCID = New Global.System.Data.DataColumn("OSLCID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOSLCID)
            Me.columnSoftwareVersion = New Global.System.Data.DataColumn("SoftwareVersion", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSoftwareVersion)
            Me.columnIsLicensed = New Global.System.Data.DataColumn("IsLicensed", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsLicensed)
            Me.columnLicenseInfo = New Global.System.Data.DataColumn("LicenseInfo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLicenseInfo)
            Me.columnHostFQDN = New Global.System.Data.DataColumn("HostFQDN", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHostFQDN)
            Me.columnHostIP = New Global.System.Data.DataColumn("HostIP", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHostIP)
            Me.columnHostCPUCount = New Global.System.Data.DataColumn("HostCPUCount", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHostCPUCount)
            Me.columnHostCpuARCHITECTURE = New Global.System.Data.DataColumn("HostCpuARCHITECTURE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHostCpuARCHITECTURE)
            Me.columnHostCpuIDENTIFIER = New Global.System.Data.DataColumn("HostCpuIDENTIFIER", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHostCpuIDENTIFIER)
            Me.columnLastUpdated = New Global.System.Data.DataColumn("LastUpdated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLastUpdated)
            Me.columnWhenCreated = New Global.System.Data.DataColumn("WhenCreated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWhenCreated)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnWorkstationGUID}, true))
            Me.columnWorkstationGUID.AllowDBNull = false
            Me.columnWorkstationGUID.Unique = true
            Me.columnHostName.MaxLength = 2147483647
            Me.columnLastLoggedInUser.MaxLength = 2147483647
            Me.columnOSFullName.MaxLength = 2147483647
            Me.columnOSPlatform.MaxLength = 2147483647
            Me.columnOSVersion.MaxLength = 2147483647
            Me.columnOSLCID.MaxLength = 2147483647
            Me.columnSoftwareVersion.MaxLength = 2147483647
            Me.columnLicenseInfo.MaxLength = 2147483647
            Me.columnHostFQDN.MaxLength = 2147483647
            Me.columnHostIP.MaxLength = 2147483647
            Me.columnHostCpuARCHITECTURE.MaxLength = 2147483647
            Me.columnHostCpuIDENTIFIER.MaxLength = 2147483647
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewMigrationConsolesRow() As MigrationConsolesRow
            Return CType(Me.NewRow,MigrationConsolesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MigrationConsolesRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MigrationConsolesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.MigrationConsolesRowChangedEvent) Is Nothing) Then
                RaiseEvent MigrationConsolesRowChanged(Me, New MigrationConsolesRowChangeEvent(CType(e.Row,MigrationConsolesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.MigrationConsolesRowChangingEvent) Is Nothing) Then
                RaiseEvent MigrationConsolesRowChanging(Me, New MigrationConsolesRowChangeEvent(CType(e.Row,MigrationConsolesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.MigrationConsolesRowDeletedEvent) Is Nothing) Then
                RaiseEvent MigrationConsolesRowDeleted(Me, New MigrationConsolesRowChangeEvent(CType(e.Row,MigrationConsolesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.MigrationConsolesRowDeletingEvent) Is Nothing) Then
                RaiseEvent MigrationConsolesRowDeleting(Me, New MigrationConsolesRowChangeEvent(CType(e.Row,MigrationConsolesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveMigrationConsolesRow(ByVal row As MigrationConsolesRow)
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
            attribute2.FixedValue = "MigrationConsolesDataTable"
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
    Partial Public Class ExchangeOrgsDataTable
        Inherits Global.System.Data.TypedTableBase(Of ExchangeOrgsRow)
        
        Private columnOrgGUID As Global.System.Data.DataColumn
        
        Private columnOrgName As Global.System.Data.DataColumn
        
        Private columnVersionCode As Global.System.Data.DataColumn
        
        Private columnVersionString As Global.System.Data.DataColumn
        
        Private columnIs55 As Global.System.Data.DataColumn
        
        Private columnExLegacyExchangeDN As Global.System.Data.DataColumn
        
        Private columnDistinguishedName As Global.System.Data.DataColumn
        
        Private columnDomainControllerName As Global.System.Data.DataColumn
        
        Private columnDomainNamingContext As Global.System.Data.DataColumn
        
        Private columnForestName As Global.System.Data.DataColumn
        
        Private columnForestMode As Global.System.Data.DataColumn
        
        Private columnDomainName As Global.System.Data.DataColumn
        
        Private columnTotalDCs As Global.System.Data.DataColumn
        
        Private columnWhenCreated As Global.System.Data.DataColumn
        
        Private columnWhenLastUpdated As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "ExchangeOrgs"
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
        Public ReadOnly Property OrgGUIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOrgGUID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property OrgNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOrgName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VersionCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVersionCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VersionStringColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVersionString
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Is55Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnIs55
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ExLegacyExchangeDNColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnExLegacyExchangeDN
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DistinguishedNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDistinguishedName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DomainControllerNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDomainControllerName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DomainNamingContextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDomainNamingContext
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ForestNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnForestName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ForestModeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnForestMode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DomainNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDomainName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TotalDCsColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotalDCs
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property WhenCreatedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWhenCreated
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property WhenLastUpdatedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWhenLastUpdated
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As ExchangeOrgsRow
            Get
                Return CType(Me.Rows(index),ExchangeOrgsRow)
            End Get
        End Property
        
    End Class
    
End Class
End Namespace
