' Defines typed in-memory tables that belong to the DsMigrationDB DataSet: a license-transfer
' table with an auto-numbered integer ID key and mostly required text columns, and an
' org-to-console table with ID, OrgID and ConsoleID columns. Rows come from the base NewRow, which
' calls the NewRowFromBuilder override, so every row is the typed row class and the casts to it
' succeed. Column fields are cached: InitClass creates and configures them for a fresh table, and
' InitVars rebinds them by name after cloning or deserialization, so the names in both must match.
' GetTypedTableSchema supplies the XML schema for serialization and adds the dataset schema to the
' schema set only when no identical copy is already present.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace WsAzure
    
    Partial Public Class DsMigrationDB
        Inherits System.Data.DataSet
        
        Partial Public Class LicenseTransfersDataTable
            Inherits System.Data.TypedTableBase(Of LicenseTransfersRow)
            
            ''' <summary>
            ''' Cached column references, filled by InitClass for a new table or by InitVars after
            ''' Clone. Typed members use these instead of looking columns up by name on every
            ''' access.
            ''' </summary>
            Private columnID As System.Data.DataColumn
            
            Private columnIssue_MAC_ID As System.Data.DataColumn
            
            Private columnDescription As System.Data.DataColumn
            
            Private columnUserSecret As System.Data.DataColumn
            
            Private columnPayloadData As System.Data.DataColumn
            
            Private columnRequestedByUserName As System.Data.DataColumn
            
            Private columnRequest_Date As System.Data.DataColumn
            
            Private columnIssueHostName As System.Data.DataColumn
            
            ''' <summary>
            ''' The four typed row events are raised from the matching On* overrides below, after
            ''' base processing and only when a handler is attached. Each carries the row cast to
            ''' LicenseTransfersRow and the DataRowAction.
            ''' </summary>
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event LicenseTransfersRowChanging As LicenseTransfersRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event LicenseTransfersRowChanged As LicenseTransfersRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event LicenseTransfersRowDeleting As LicenseTransfersRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event LicenseTransfersRowDeleted As LicenseTransfersRowChangeEventHandler
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Overloads Sub AddLicenseTransfersRow(ByVal row As LicenseTransfersRow)
                Me.Rows.Add(row)
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Overloads Function AddLicenseTransfersRow(ByVal Issue_MAC_ID As String, ByVal Description As String, ByVal UserSecret As String, ByVal PayloadData As String, ByVal RequestedByUserName As String, ByVal Request_Date As Date, ByVal IssueHostName As String) As LicenseTransfersRow
                ' NewRow goes through NewRowFromBuilder, so the cast to LicenseTransfersRow holds.
                Dim rowLicenseTransfersRow As LicenseTransfersRow = CType(Me.NewRow,LicenseTransfersRow)
                ' Positions follow the column order set in InitClass: ID at 0, Issue_MAC_ID at 1,
                ' through IssueHostName at 7. Nothing in the ID slot lets the auto-increment
                ' supply the key, so the first row added this way gets -1, the next -2.
                Dim columnValuesArray() As Object = New Object() {Nothing, Issue_MAC_ID, Description, UserSecret, PayloadData, RequestedByUserName, Request_Date, IssueHostName}
                ' Values are converted to each column's type here. A value that cannot be
                ' converted throws before the row is added.
                rowLicenseTransfersRow.ItemArray = columnValuesArray
                ' Adding the row raises the Changing and Changed events with the Add action. It
                ' also enforces the ID unique key and the non-null rules.
                Me.Rows.Add(rowLicenseTransfersRow)
                Return rowLicenseTransfersRow
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Function FindByID(ByVal ID As Integer) As LicenseTransfersRow
                Return CType(Me.Rows.Find(New Object() {ID}),LicenseTransfersRow)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Overrides Function Clone() As System.Data.DataTable
                ' The base Clone copies the schema into a table built by CreateInstance. InitVars
                ' then points the clone's cached column fields at the clone's own columns rather
                ' than leaving them unset.
                Dim cln As LicenseTransfersDataTable = CType(MyBase.Clone,LicenseTransfersDataTable)
                cln.InitVars
                Return cln
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Function CreateInstance() As System.Data.DataTable
                ' Called by the base Clone and Copy so that copies are typed tables, not plain
                ' DataTables.
                Return New LicenseTransfersDataTable()
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Friend Sub InitVars()
                Me.columnID = MyBase.Columns("ID")
                Me.columnIssue_MAC_ID = MyBase.Columns("Issue_MAC_ID")
                Me.columnDescription = MyBase.Columns("Description")
                Me.columnUserSecret = MyBase.Columns("UserSecret")
                Me.columnPayloadData = MyBase.Columns("PayloadData")
                Me.columnRequestedByUserName = MyBase.Columns("RequestedByUserName")
                Me.columnRequest_Date = MyBase.Columns("Request_Date")
                Me.columnIssueHostName = MyBase.Columns("IssueHostName")
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Private Sub InitClass()
                Me.columnID = New System.Data.DataColumn("ID", GetType(Integer), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnID)
                Me.columnIssue_MAC_ID = New System.Data.DataColumn("Issue_MAC_ID", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnIssue_MAC_ID)
                Me.columnDescription = New System.Data.DataColumn("Description", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnDescription)
                Me.columnUserSecret = New System.Data.DataColumn("UserSecret", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnUserSecret)
                Me.columnPayloadData = New System.Data.DataColumn("PayloadData", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnPayloadData)
                Me.columnRequestedByUserName = New System.Data.DataColumn("RequestedByUserName", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnRequestedByUserName)
                Me.columnRequest_Date = New System.Data.DataColumn("Request_Date", GetType(Date), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnRequest_Date)
                Me.columnIssueHostName = New System.Data.DataColumn("IssueHostName", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnIssueHostName)
                ' The final True makes this constraint the table's primary key on ID, which
                ' FindByID and Rows.Find require.
                Me.Constraints.Add(New System.Data.UniqueConstraint("Constraint1", New System.Data.DataColumn() {Me.columnID}, true))
                ' A seed and step of -1 number locally added rows -1, -2, -3 and so on. Those keys
                ' stay negative and apart from any positive IDs loaded into the table.
                Me.columnID.AutoIncrement = true
                Me.columnID.AutoIncrementSeed = -1
                Me.columnID.AutoIncrementStep = -1
                Me.columnID.AllowDBNull = false
                ' Once a row is in the table, assigning ID through it throws ReadOnlyException.
                ' Keys come from the auto-increment or from loaded data.
                Me.columnID.ReadOnly = true
                Me.columnID.Unique = true
                ' Every column except Description rejects DBNull. Adding a row with a null in any
                ' of them throws, while Description may be left empty.
                Me.columnIssue_MAC_ID.AllowDBNull = false
                ' Int32.MaxValue as MaxLength means string length is not limited in practice.
                Me.columnIssue_MAC_ID.MaxLength = 2147483647
                Me.columnDescription.MaxLength = 2147483647
                Me.columnUserSecret.AllowDBNull = false
                Me.columnUserSecret.MaxLength = 2147483647
                Me.columnPayloadData.AllowDBNull = false
                Me.columnPayloadData.MaxLength = 2147483647
                Me.columnRequestedByUserName.AllowDBNull = false
                Me.columnRequestedByUserName.MaxLength = 2147483647
                Me.columnRequest_Date.AllowDBNull = false
                Me.columnIssueHostName.AllowDBNull = false
                Me.columnIssueHostName.MaxLength = 2147483647
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Function NewLicenseTransfersRow() As LicenseTransfersRow
                ' Returns a detached typed row carrying the table's schema. It must be filled in
                ' and passed to AddLicenseTransfersRow before it takes part in the table.
                Return CType(Me.NewRow,LicenseTransfersRow)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
                ' The base NewRow calls this factory, which is why every row in the table is a
                ' LicenseTransfersRow.
                Return New LicenseTransfersRow(builder)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Function GetRowType() As System.Type
                ' Tells the base table which row class to use when it creates typed row arrays.
                Return GetType(LicenseTransfersRow)
            End Function
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
                ' The base handlers run first, then the typed event. Checking the backing delegate
                ' skips building the event object when nobody listens.
                MyBase.OnRowChanged(e)
                If (Not (Me.LicenseTransfersRowChangedEvent) Is Nothing) Then
                    RaiseEvent LicenseTransfersRowChanged(Me, New LicenseTransfersRowChangeEvent(CType(e.Row,LicenseTransfersRow), e.Action))
                End If
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
                ' Fires before a change is committed, so a handler that throws here stops the
                ' change.
                MyBase.OnRowChanging(e)
                If (Not (Me.LicenseTransfersRowChangingEvent) Is Nothing) Then
                    RaiseEvent LicenseTransfersRowChanging(Me, New LicenseTransfersRowChangeEvent(CType(e.Row,LicenseTransfersRow), e.Action))
                End If
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
                ' By this point the row is marked Deleted, and handlers should not read its
                ' current values.
                MyBase.OnRowDeleted(e)
                If (Not (Me.LicenseTransfersRowDeletedEvent) Is Nothing) Then
                    RaiseEvent LicenseTransfersRowDeleted(Me, New LicenseTransfersRowChangeEvent(CType(e.Row,LicenseTransfersRow), e.Action))
                End If
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
                ' Fires before deletion completes, so throwing here cancels the delete.
                MyBase.OnRowDeleting(e)
                If (Not (Me.LicenseTransfersRowDeletingEvent) Is Nothing) Then
                    RaiseEvent LicenseTransfersRowDeleting(Me, New LicenseTransfersRowChangeEvent(CType(e.Row,LicenseTransfersRow), e.Action))
                End If
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Sub RemoveLicenseTransfersRow(ByVal row As LicenseTransfersRow)
                ' Rows.Remove takes the row out entirely instead of marking it Deleted. A later
                ' update therefore sees no pending delete for it.
                Me.Rows.Remove(row)
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
                Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
                Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
                Dim ds As DsMigrationDB = New DsMigrationDB()
                Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
                any1.Namespace = "http://www.w3.org/2001/XMLSchema"
                ' The schema part may appear zero or more times, and Lax means it is validated
                ' only when a matching schema is known.
                any1.MinOccurs = New Decimal(0)
                any1.MaxOccurs = Decimal.MaxValue
                any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
                sequence.Items.Add(any1)
                Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
                any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
                ' MaxOccurs keeps its default of 1, so exactly one diffgram element is expected.
                any2.MinOccurs = New Decimal(1)
                any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
                sequence.Items.Add(any2)
                Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
                attribute1.Name = "namespace"
                attribute1.FixedValue = ds.Namespace
                type.Attributes.Add(attribute1)
                Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
                attribute2.Name = "tableTypeName"
                attribute2.FixedValue = "LicenseTransfersDataTable"
                type.Attributes.Add(attribute2)
                type.Particle = sequence
                ' The whole dataset schema is what gets registered in the set, not just this
                ' table's type.
                Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
                ' If the set already holds schemas for this target namespace, each one is
                ' serialized and compared byte for byte with the dataset schema. Returning on an
                ' exact match keeps an identical schema from being added twice.
                If xs.Contains(dsSchema.TargetNamespace) Then
                    Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
                    Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
                    Try 
                        Dim schema As System.Xml.Schema.XmlSchema = Nothing
                        dsSchema.Write(s1)
                        Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                        Do While schemas.MoveNext
                            schema = CType(schemas.Current,System.Xml.Schema.XmlSchema)
                            ' Clears the buffer so each candidate schema is compared on its own
                            ' bytes only.
                            s2.SetLength(0)
                            schema.Write(s2)
                            ' Streams of different length cannot match, so the byte comparison
                            ' runs only when the lengths are equal.
                            If (s1.Length = s2.Length) Then
                                s1.Position = 0
                                s2.Position = 0
                                
                                ' Advances both streams while the bytes agree. With two equal
                                ' 500-byte streams it ends at position 500; with a mismatch at the
                                ' tenth byte it stops at position 10, short of the end.
                                Do While ((s1.Position <> s1.Length)  _
                                            AndAlso (s1.ReadByte = s2.ReadByte))
                                    
                                    
                                Loop
                                ' Reaching the end of s1 means every byte matched, so the schema
                                ' is already registered.
                                If (s1.Position = s1.Length) Then
                                    Return type
                                End If
                            End If
                            
                        Loop
                    Finally
                        ' The Finally block closes both streams on every path, including the early
                        ' Return on a match.
                        If (Not (s1) Is Nothing) Then
                            s1.Close
                        End If
                        If (Not (s2) Is Nothing) Then
                            s2.Close
                        End If
                    End Try
                End If
                ' Reached when the namespace is absent from the set or every schema in it differs,
                ' so the dataset schema is added before the type is returned.
                xs.Add(dsSchema)
                Return type
            End Function
        End Class
        
        '''<summary>
        '''Represents the strongly named DataTable class.
        '''</summary>
        <System.Serializable(),  _
         System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
        Partial Public Class OrgToConsoleDataTable
            Inherits System.Data.TypedTableBase(Of OrgToConsoleRow)
            
            ''' <summary>
            ''' Cached column fields that back the IDColumn, OrgIDColumn and ConsoleIDColumn
            ''' properties below.
            ''' </summary>
            Private columnID As System.Data.DataColumn
            
            Private columnOrgID As System.Data.DataColumn
            
            Private columnConsoleID As System.Data.DataColumn
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Sub New()
                ' BeginInit and EndInit bracket InitClass so that column and constraint setup is
                ' applied as one initialization step.
                MyBase.New
                Me.TableName = "OrgToConsole"
                Me.BeginInit
                Me.InitClass
                Me.EndInit
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Friend Sub New(ByVal table As System.Data.DataTable)
                ' Copies table-level settings from another table but no columns or rows.
                ' table.DataSet must not be Nothing, because each comparison reads the owning
                ' DataSet.
                MyBase.New
                Me.TableName = table.TableName
                ' CaseSensitive, Locale and Namespace are copied only when they differ from the
                ' owning DataSet. Otherwise the table keeps its own values.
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
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                ' The base constructor restores the columns from the serialized data, and InitVars
                ' then binds the cached fields to them by name.
                MyBase.New(info, context)
                Me.InitVars
            End Sub
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property IDColumn() As System.Data.DataColumn
                Get
                    Return Me.columnID
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property OrgIDColumn() As System.Data.DataColumn
                Get
                    Return Me.columnOrgID
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public ReadOnly Property ConsoleIDColumn() As System.Data.DataColumn
                Get
                    Return Me.columnConsoleID
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
             System.ComponentModel.Browsable(false)>  _
            Public ReadOnly Property Count() As Integer
                Get
                    ' Counts every entry in Rows, including rows marked Deleted that have not yet
                    ' been accepted.
                    Return Me.Rows.Count
                End Get
            End Property
            
            <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
             System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Default ReadOnly Property Item(ByVal index As Integer) As OrgToConsoleRow
                Get
                    ' An index outside 0 to Count-1 throws IndexOutOfRangeException from the Rows
                    ' collection.
                    Return CType(Me.Rows(index),OrgToConsoleRow)
                End Get
            End Property
            
            ''' <summary>
            ''' Typed row notifications that carry the row as an OrgToConsoleRow together with the
            ''' change action.
            ''' </summary>
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event OrgToConsoleRowChanging As OrgToConsoleRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event OrgToConsoleRowChanged As OrgToConsoleRowChangeEventHandler
            
            <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
            Public Event OrgToConsoleRowDeleting As OrgToConsoleRowChangeEventHandler
            
        End Class
        
    End Class
    
End Namespace
