' Defines plain data classes that XmlSerializer maps to and from XML: console hosts, license
' transfers, console messages, migration batches and their counters, per-user status and metrics,
' and organisation details. Each class holds private backing fields behind public read-write
' properties that contain no logic, so whatever a caller assigns is exactly what gets written and
' whatever is read back is stored unchanged. Element names come straight from the property names
' and element namespaces from each XmlType attribute, so renaming a property or changing a
' namespace changes the wire format. Open-ended extra data travels in key/value arrays laid out
' the way DataContractSerializer lays out a dictionary. SQLMigrationConsoles and SQLBatchData only
' wrap arrays of ConsoleHost and MigrationBatchInfo.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsMigration
    
    ''' <summary>
    ''' Describes one host machine through hardware, operating system, license, user and version
    ''' fields. The XmlType namespace applies to every child element written for this class. A
    ''' reader that matches on name plus namespace treats elements in any other namespace as
    ''' unknown, and XmlSerializer then leaves the matching properties at their defaults instead of
    ''' failing. Serializable lets runtime formatters copy the private fields, DebuggerStepThrough
    ''' makes the debugger step over the trivial accessors, and DesignerCategoryAttribute("code")
    ''' keeps designers from treating the class as a component.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class ConsoleHost
        
        ''' <summary>
        ''' Fields and properties are declared in ordinal alphabetical order, uppercase before
        ''' lowercase, so HostCPUIDENTIFIER comes before HostCpuARCHITECTURE. XmlSerializer writes
        ''' elements in member order, so moving a property moves its element in the output. Runtime
        ''' formatters persist these private field names while XmlSerializer uses the property
        ''' names, so renaming a field alters formatter output and leaves the XML unchanged.
        ''' </summary>
        Private hostCPUCountField As Integer
        
        Private hostCPUIDENTIFIERField As String
        
        Private hostCpuARCHITECTUREField As String
        
        Private hostFQDNField As String
        
        Private hostIPField As String
        
        Private hostNameField As String
        
        Private isLicensedField As Boolean
        
        Private lastLoggedInUserField As String
        
        Private licenseInfoField As String
        
        Private mMMLicenseCountField As Integer
        
        Private oSFullNameField As String
        
        Private oSLCIDField As String
        
        Private oSPhysicalMemoryField As String
        
        Private oSPlatformField As String
        
        Private oSVersionField As String
        
        ''' <summary>
        ''' Holds the array instance itself. The property hands out and accepts this same reference,
        ''' so editing an element through any reference changes this host's entries. Nothing here
        ''' removes duplicate keys or rejects Nothing keys.
        ''' </summary>
        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        
        Private softwareVersionField As String
        
        Private workstationGuidField As String
        
        ''' <summary>
        ''' Integer and Boolean properties have no nullable form and no Specified companion, so
        ''' XmlSerializer always writes them. An unassigned count goes out as 0, and the receiver
        ''' cannot tell it from a real zero. An incoming value outside the Int32 range makes
        ''' deserialization fail rather than being truncated.
        ''' </summary>
        Public Property HostCPUCount() As Integer
            Get
                Return Me.hostCPUCountField
            End Get
            Set
                Me.hostCPUCountField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable makes a Nothing string go out as an empty element marked xsi:nil, which reads
        ''' back as Nothing. An empty string goes out as an element with no content and reads back
        ''' as an empty string, so the two cases stay distinct. Every other string property carrying
        ''' this attribute behaves the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property HostCPUIDENTIFIER() As String
            Get
                Return Me.hostCPUIDENTIFIERField
            End Get
            Set
                Me.hostCPUIDENTIFIERField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property HostCpuARCHITECTURE() As String
            Get
                Return Me.hostCpuARCHITECTUREField
            End Get
            Set
                Me.hostCpuARCHITECTUREField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property HostFQDN() As String
            Get
                Return Me.hostFQDNField
            End Get
            Set
                Me.hostFQDNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property HostIP() As String
            Get
                Return Me.hostIPField
            End Get
            Set
                Me.hostIPField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property HostName() As String
            Get
                Return Me.hostNameField
            End Get
            Set
                Me.hostNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, so a host whose license state was never set reports False. Nothing ties
        ''' it to LicenseInfo or MMMLicenseCount.
        ''' </summary>
        Public Property IsLicensed() As Boolean
            Get
                Return Me.isLicensedField
            End Get
            Set
                Me.isLicensedField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LastLoggedInUser() As String
            Get
                Return Me.lastLoggedInUserField
            End Get
            Set
                Me.lastLoggedInUserField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LicenseInfo() As String
            Get
                Return Me.licenseInfoField
            End Get
            Set
                Me.licenseInfoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Named exactly as it stands, and that name is also the element name. The receiving side
        ''' has to spell MMMLicenseCount identically, and the value defaults to 0 when unassigned.
        ''' </summary>
        Public Property MMMLicenseCount() As Integer
            Get
                Return Me.mMMLicenseCountField
            End Get
            Set
                Me.mMMLicenseCountField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OSFullName() As String
            Get
                Return Me.oSFullNameField
            End Get
            Set
                Me.oSFullNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OSLCID() As String
            Get
                Return Me.oSLCIDField
            End Get
            Set
                Me.oSLCIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OSPhysicalMemory() As String
            Get
                Return Me.oSPhysicalMemoryField
            End Get
            Set
                Me.oSPhysicalMemoryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OSPlatform() As String
            Get
                Return Me.oSPlatformField
            End Get
            Set
                Me.oSPlatformField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OSVersion() As String
            Get
                Return Me.oSVersionField
            End Get
            Set
                Me.oSVersionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The outer element is Properties, in this class's namespace. Each entry becomes a
        ''' KeyValueOfstringstring element in the separate arrays namespace, holding Key and then
        ''' Value. With two entries the output is one Properties element containing two
        ''' KeyValueOfstringstring children. A Nothing array is written as a nil Properties element
        ''' and an empty array as an empty one, so each comes back in the same form.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property SoftwareVersion() As String
            Get
                Return Me.softwareVersionField
            End Get
            Set
                Me.softwareVersionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the host-name strings, this property has no XmlElement attribute, so IsNullable
        ''' stays false. A Nothing value is left out of the output entirely rather than written as
        ''' nil, and a missing element leaves the property Nothing after reading.
        ''' </summary>
        Public Property WorkstationGuid() As String
            Get
                Return Me.workstationGuidField
            End Get
            Set
                Me.workstationGuidField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One entry of a string-to-string map. AnonymousType keeps the class from being emitted as a
    ''' named schema type, so it appears as the item type of the Properties arrays. Its Key and
    ''' Value elements take the arrays namespace rather than the metrics namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")>  _
    Public Class ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        
        ''' <summary>
        ''' Key and Value are independent strings. Nothing checks that a key is non-empty or unique
        ''' within its array, so duplicate keys survive a round trip in their original order.
        ''' </summary>
        Private keyField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' Both members allow nil, so an entry whose Value is Nothing is still written, and its Key
        ''' element stays present.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the fields of one license transfer request as separate values. Count and RequestDate
    ''' are value types that are always written, and the strings use nil for Nothing. The class
    ''' performs no checks, so for example a negative Count is stored and sent as given.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class LicenseTransfer
        
        Private countField As Integer
        
        Private descriptionField As String
        
        Private emailAddressField As String
        
        Private fromHostField As String
        
        Private mAC_IDField As String
        
        Private passwordField As String
        
        Private payLoadField As String
        
        ''' <summary>
        ''' DateTime defaults to DateTime.MinValue, so a request whose date was never assigned is
        ''' sent with that minimum value. XmlSerializer writes Utc values with a Z suffix, Local
        ''' values with an offset and Unspecified values with neither. The same clock time can
        ''' therefore appear three different ways depending on Kind.
        ''' </summary>
        Private requestDateField As DateTime
        
        Private typeField As String
        
        Public Property Count() As Integer
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FromHost() As String
            Get
                Return Me.fromHostField
            End Get
            Set
                Me.fromHostField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MAC_ID() As String
            Get
                Return Me.mAC_IDField
            End Get
            Set
                Me.mAC_IDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PayLoad() As String
            Get
                Return Me.payLoadField
            End Get
            Set
                Me.payLoadField = value
            End Set
        End Property
        
        Public Property RequestDate() As DateTime
            Get
                Return Me.requestDateField
            End Get
            Set
                Me.requestDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A message carrying a subject, body, sender, two dates, a target organisation and three
    ''' flags. ExpirationDate is a plain DateTime, so it is written even when HasHasExpiration is
    ''' False. The class keeps no link between the date and the flag, so it cannot say by itself
    ''' whether the date applies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class ConsoleMessage
        
        Private expirationDateField As DateTime
        
        Private fromField As String
        
        Private hasHasExpirationField As Boolean
        
        Private isHTMLField As Boolean
        
        Private isHardStopField As Boolean
        
        Private messageField As String
        
        Private messageDateField As DateTime
        
        Private orgGuidField As String
        
        Private subjectField As String
        
        ''' <summary>
        ''' Defaults to DateTime.MinValue when unassigned, and that value is written like any real
        ''' date; nothing marks it as absent.
        ''' </summary>
        Public Property ExpirationDate() As DateTime
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property From() As String
            Get
                Return Me.fromField
            End Get
            Set
                Me.fromField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The doubled word is part of the member name and therefore of the element name. The other
        ''' side must use HasHasExpiration letter for letter, or the flag reads as False.
        ''' </summary>
        Public Property HasHasExpiration() As Boolean
            Get
                Return Me.hasHasExpirationField
            End Get
            Set
                Me.hasHasExpirationField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Only a flag. Message is stored as given whatever its value, and the serializer applies
        ''' nothing beyond the XML escaping it uses for any string, such as turning a less-than sign
        ''' into an entity.
        ''' </summary>
        Public Property IsHTML() As Boolean
            Get
                Return Me.isHTMLField
            End Get
            Set
                Me.isHTMLField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, defaulting to False. Nothing in this class acts on it.
        ''' </summary>
        Public Property IsHardStop() As Boolean
            Get
                Return Me.isHardStopField
            End Get
            Set
                Me.isHardStopField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of ExpirationDate; nothing checks that one falls before the other.
        ''' </summary>
        Public Property MessageDate() As DateTime
            Get
                Return Me.messageDateField
            End Get
            Set
                Me.messageDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A plain String with no attribute, so Nothing omits the element instead of writing nil,
        ''' unlike From and Subject. Nothing here checks that the text parses as a GUID.
        ''' </summary>
        Public Property OrgGuid() As String
            Get
                Return Me.orgGuidField
            End Get
            Set
                Me.orgGuidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Subject() As String
            Get
                Return Me.subjectField
            End Get
            Set
                Me.subjectField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wrapper whose only member is an array of hosts. The array element is named data in lowercase
    ''' because the property is, and each item takes the element type's name, ConsoleHost. A Nothing
    ''' array gives a nil data element and an empty array an empty one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class SQLMigrationConsoles
        
        ''' <summary>
        ''' Arrays have a fixed size, so adding a host means assigning a new, longer array through
        ''' the property rather than growing this one.
        ''' </summary>
        Private dataField() As ConsoleHost
        
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property data() As ConsoleHost()
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as SQLMigrationConsoles, but with MigrationBatchInfo items, each written as a
    ''' MigrationBatchInfo element inside data. The two wrappers share no base type, and each
    ''' declares its data member separately.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class SQLBatchData
        
        Private dataField() As MigrationBatchInfo
        
        ''' <summary>
        ''' No XmlArrayItem attribute is given, so item names and the IsNullable handling of the
        ''' wrapper follow the defaults described for SQLMigrationConsoles.data.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property data() As MigrationBatchInfo()
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One migration batch: its identity, the host it is assigned to, source and target
    ''' organisations, two mode flags, per-state user counters, start and end times, and extra
    ''' properties. The six totals are separate Integer fields. The class neither computes them nor
    ''' checks them against TotalUsers, so a relation such as 3 pending plus 2 active plus 5
    ''' completed plus 0 failed equalling 10 users holds only if the sender set the values that way.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class MigrationBatchInfo
        
        Private assignedHostGUIDField As String
        
        Private assignedHostNameField As String
        
        Private batchGUIDField As String
        
        Private batchNameField As String
        
        ''' <summary>
        ''' BatchPath is stored as plain text; nothing here checks that it names an existing
        ''' location.
        ''' </summary>
        Private batchPathField As String
        
        Private isBackFillField As Boolean
        
        Private isDryRunField As Boolean
        
        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        
        Private sourceOrgGUIDField As String
        
        Private targetOrgGUIDField As String
        
        Private totalActiveField As Integer
        
        Private totalBackFillReadyField As Integer
        
        Private totalCompletedField As Integer
        
        Private totalFailedField As Integer
        
        Private totalPendingField As Integer
        
        Private totalProvisionedField As Integer
        
        Private totalUsersField As Integer
        
        Private whenCompletedField As DateTime
        
        Private whenStartedField As DateTime
        
        ''' <summary>
        ''' AssignedHostGUID, BatchGUID, SourceOrgGUID and TargetOrgGUID lack the IsNullable
        ''' attribute, so a Nothing value drops the element. AssignedHostName, BatchName and
        ''' BatchPath are written as nil instead.
        ''' </summary>
        Public Property AssignedHostGUID() As String
            Get
                Return Me.assignedHostGUIDField
            End Get
            Set
                Me.assignedHostGUIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property AssignedHostName() As String
            Get
                Return Me.assignedHostNameField
            End Get
            Set
                Me.assignedHostNameField = value
            End Set
        End Property
        
        Public Property BatchGUID() As String
            Get
                Return Me.batchGUIDField
            End Get
            Set
                Me.batchGUIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property BatchName() As String
            Get
                Return Me.batchNameField
            End Get
            Set
                Me.batchNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property BatchPath() As String
            Get
                Return Me.batchPathField
            End Get
            Set
                Me.batchPathField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsBackFill and IsDryRun are always written and default to False, so a sender that never
        ''' sets them sends False for both.
        ''' </summary>
        Public Property IsBackFill() As Boolean
            Get
                Return Me.isBackFillField
            End Get
            Set
                Me.isBackFillField = value
            End Set
        End Property
        
        Public Property IsDryRun() As Boolean
            Get
                Return Me.isDryRunField
            End Get
            Set
                Me.isDryRunField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same key/value layout as ConsoleHost.Properties, with the same item name and arrays
        ''' namespace. ConsoleHost, MigrationBatchInfo, ExchangeOrgInfo and MetricsData each repeat
        ''' these attributes, so a change to the item name or namespace has to be made in all four
        ''' places to keep them consistent.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
            End Set
        End Property
        
        Public Property SourceOrgGUID() As String
            Get
                Return Me.sourceOrgGUIDField
            End Get
            Set
                Me.sourceOrgGUIDField = value
            End Set
        End Property
        
        Public Property TargetOrgGUID() As String
            Get
                Return Me.targetOrgGUIDField
            End Get
            Set
                Me.targetOrgGUIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each counter is an Integer and so tops out at Int32.MaxValue. A larger incoming value
        ''' fails to read, whereas MetricsData keeps its item counts as Long.
        ''' </summary>
        Public Property TotalActive() As Integer
            Get
                Return Me.totalActiveField
            End Get
            Set
                Me.totalActiveField = value
            End Set
        End Property
        
        Public Property TotalBackFillReady() As Integer
            Get
                Return Me.totalBackFillReadyField
            End Get
            Set
                Me.totalBackFillReadyField = value
            End Set
        End Property
        
        Public Property TotalCompleted() As Integer
            Get
                Return Me.totalCompletedField
            End Get
            Set
                Me.totalCompletedField = value
            End Set
        End Property
        
        Public Property TotalFailed() As Integer
            Get
                Return Me.totalFailedField
            End Get
            Set
                Me.totalFailedField = value
            End Set
        End Property
        
        Public Property TotalPending() As Integer
            Get
                Return Me.totalPendingField
            End Get
            Set
                Me.totalPendingField = value
            End Set
        End Property
        
        Public Property TotalProvisioned() As Integer
            Get
                Return Me.totalProvisionedField
            End Get
            Set
                Me.totalProvisionedField = value
            End Set
        End Property
        
        Public Property TotalUsers() As Integer
            Get
                Return Me.totalUsersField
            End Get
            Set
                Me.totalUsersField = value
            End Set
        End Property
        
        ''' <summary>
        ''' WhenCompleted and WhenStarted default to DateTime.MinValue unless assigned and are then
        ''' written like any other date. Nothing orders them, so WhenCompleted earlier than
        ''' WhenStarted is stored as given.
        ''' </summary>
        Public Property WhenCompleted() As DateTime
            Get
                Return Me.whenCompletedField
            End Get
            Set
                Me.whenCompletedField = value
            End Set
        End Property
        
        Public Property WhenStarted() As DateTime
            Get
                Return Me.whenStartedField
            End Get
            Set
                Me.whenStartedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Per-user migration state, tied to source and target organisation GUIDs and DN strings.
    ''' MigrationState is a raw Integer with no enumeration declared here, so any value from
    ''' Int32.MinValue to Int32.MaxValue passes through unchecked.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class UserStatus
        
        Private displayNameField As String
        
        Private emailField As String
        
        Private migrationStateField As Integer
        
        Private sourceOrgGuidField As String
        
        Private sourceUserDNField As String
        
        Private targetOrgGuidField As String
        
        Private targetUserADGUIDField As String
        
        Private targetUserDNField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set
                Me.displayNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        Public Property MigrationState() As Integer
            Get
                Return Me.migrationStateField
            End Get
            Set
                Me.migrationStateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' SourceOrgGuid, TargetOrgGuid and TargetUserADGUID have no IsNullable attribute, so
        ''' Nothing omits them. DisplayName, Email and the two DN strings are written as nil
        ''' instead.
        ''' </summary>
        Public Property SourceOrgGuid() As String
            Get
                Return Me.sourceOrgGuidField
            End Get
            Set
                Me.sourceOrgGuidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property SourceUserDN() As String
            Get
                Return Me.sourceUserDNField
            End Get
            Set
                Me.sourceUserDNField = value
            End Set
        End Property
        
        Public Property TargetOrgGuid() As String
            Get
                Return Me.targetOrgGuidField
            End Get
            Set
                Me.targetOrgGuidField = value
            End Set
        End Property
        
        Public Property TargetUserADGUID() As String
            Get
                Return Me.targetUserADGUIDField
            End Get
            Set
                Me.targetUserADGUIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TargetUserDN() As String
            Get
                Return Me.targetUserDNField
            End Get
            Set
                Me.targetUserDNField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the same six Integer totals and two DateTimes as MigrationBatchInfo, with matching
    ''' names and types, but carries no identity fields, so an instance does not say which batch it
    ''' describes. No conversion between the two classes is declared, and each member lines up only
    ''' by name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class BatchStatus
        
        Private totalActiveField As Integer
        
        Private totalBackFillReadyField As Integer
        
        Private totalCompletedField As Integer
        
        Private totalFailedField As Integer
        
        Private totalPendingField As Integer
        
        Private totalProvisionedField As Integer
        
        Private whenCompletedField As DateTime
        
        Private whenStartedField As DateTime
        
        Public Property TotalActive() As Integer
            Get
                Return Me.totalActiveField
            End Get
            Set
                Me.totalActiveField = value
            End Set
        End Property
        
        Public Property TotalBackFillReady() As Integer
            Get
                Return Me.totalBackFillReadyField
            End Get
            Set
                Me.totalBackFillReadyField = value
            End Set
        End Property
        
        Public Property TotalCompleted() As Integer
            Get
                Return Me.totalCompletedField
            End Get
            Set
                Me.totalCompletedField = value
            End Set
        End Property
        
        Public Property TotalFailed() As Integer
            Get
                Return Me.totalFailedField
            End Get
            Set
                Me.totalFailedField = value
            End Set
        End Property
        
        Public Property TotalPending() As Integer
            Get
                Return Me.totalPendingField
            End Get
            Set
                Me.totalPendingField = value
            End Set
        End Property
        
        Public Property TotalProvisioned() As Integer
            Get
                Return Me.totalProvisionedField
            End Get
            Set
                Me.totalProvisionedField = value
            End Set
        End Property
        
        Public Property WhenCompleted() As DateTime
            Get
                Return Me.whenCompletedField
            End Get
            Set
                Me.whenCompletedField = value
            End Set
        End Property
        
        Public Property WhenStarted() As DateTime
            Get
                Return Me.whenStartedField
            End Get
            Set
                Me.whenStartedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Organisation and directory details: names, a domain controller name, forest name and mode,
    ''' version strings, a count of DCs and extra properties. Is55 is used as it stands and is an
    ''' opaque Boolean. Like TotalDCs, it is always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class ExchangeOrgInfo
        
        Private distinguishedNameField As String
        
        Private domainControllerNameField As String
        
        Private domainNameField As String
        
        Private domainNamingContextField As String
        
        Private exLegacyExchangeDNField As String
        
        Private forestModeField As String
        
        Private forestNameField As String
        
        Private is55Field As Boolean
        
        Private orgGUIDField As String
        
        Private orgNameField As String
        
        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        
        Private totalDCsField As Integer
        
        Private versionCodeField As String
        
        Private versionStringField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DistinguishedName() As String
            Get
                Return Me.distinguishedNameField
            End Get
            Set
                Me.distinguishedNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DomainControllerName() As String
            Get
                Return Me.domainControllerNameField
            End Get
            Set
                Me.domainControllerNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DomainName() As String
            Get
                Return Me.domainNameField
            End Get
            Set
                Me.domainNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DomainNamingContext() As String
            Get
                Return Me.domainNamingContextField
            End Get
            Set
                Me.domainNamingContextField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ExLegacyExchangeDN() As String
            Get
                Return Me.exLegacyExchangeDNField
            End Get
            Set
                Me.exLegacyExchangeDNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ForestMode() As String
            Get
                Return Me.forestModeField
            End Get
            Set
                Me.forestModeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ForestName() As String
            Get
                Return Me.forestNameField
            End Get
            Set
                Me.forestNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Defaults to False and is always written, so an unset value cannot be told apart from an
        ''' explicit False.
        ''' </summary>
        Public Property Is55() As Boolean
            Get
                Return Me.is55Field
            End Get
            Set
                Me.is55Field = value
            End Set
        End Property
        
        ''' <summary>
        ''' OrgGUID is the only string in this class without IsNullable. When it is Nothing, it
        ''' alone disappears from the output, while every other string becomes a nil element.
        ''' </summary>
        Public Property OrgGUID() As String
            Get
                Return Me.orgGUIDField
            End Get
            Set
                Me.orgGUIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OrgName() As String
            Get
                Return Me.orgNameField
            End Get
            Set
                Me.orgNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A stored count with no link to other members; nothing derives it from
        ''' DomainControllerName or checks it against anything.
        ''' </summary>
        Public Property TotalDCs() As Integer
            Get
                Return Me.totalDCsField
            End Get
            Set
                Me.totalDCsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' VersionCode and VersionString are separate strings that are neither parsed nor compared
        ''' here, so they can disagree without any error.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property VersionCode() As String
            Get
                Return Me.versionCodeField
            End Get
            Set
                Me.versionCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property VersionString() As String
            Get
                Return Me.versionStringField
            End Get
            Set
                Me.versionStringField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Per-user migration measurements: throughput, item and byte counts, Mapi and overall timings,
    ''' state, and the same source and target identifiers as UserStatus. Byte and item counts are
    ''' Long and run to Int64.MaxValue, while the rate members mix Double and Single. Every value is
    ''' stored as assigned, and none is derived from another inside the class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class MetricsData
        
        ''' <summary>
        ''' AVgBPs and MaxBps are Double and keep roughly fifteen significant digits. KbitsSec and
        ''' MessageSec are Single and keep far fewer, so rates copied between the two kinds can lose
        ''' precision.
        ''' </summary>
        Private aVgBPsField As Double
        
        Private batchGUIDField As String
        
        Private bytesMigratedField As Long
        
        Private detailFilePathField As String
        
        Private displayNameField As String
        
        Private emailField As String
        
        Private isDryRunField As Boolean
        
        Private isbackgroundField As Boolean
        
        Private itemsMigratedField As Long
        
        Private itemsSkippedField As Long
        
        ''' <summary>
        ''' Single holds about seven significant digits, so a rate of 12345678.9 is stored as
        ''' 12345679 and the fraction is lost. A Double member holds the same figure exactly to the
        ''' tenth.
        ''' </summary>
        Private kbitsSecField As Single
        
        Private mapiDurationField As String
        
        ''' <summary>
        ''' The total-seconds durations are strings, not numbers. The serializer writes whatever
        ''' text is held without checking that it is numeric, so arithmetic needs the text parsed
        ''' first. MigDurationTotalSec and MigrationDuration follow the same rule.
        ''' </summary>
        Private mapiDurationTotalSecField As String
        
        ''' <summary>
        ''' MapiStart, MapiStop, MigStarted and MigEnded each default to DateTime.MinValue.
        ''' MapiDuration is not computed from MapiStart and MapiStop, so the strings and the times
        ''' can disagree.
        ''' </summary>
        Private mapiStartField As DateTime
        
        Private mapiStopField As DateTime
        
        Private maxBpsField As Double
        
        Private messageSecField As Single
        
        Private migDurationTotalSecField As String
        
        Private migEndedField As DateTime
        
        Private migStartedField As DateTime
        
        Private migrationDurationField As String
        
        Private migrationStateField As Integer
        
        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        
        Private sourceExchangeServerNameField As String
        
        Private sourceOrgGuidField As String
        
        Private sourceUserDNField As String
        
        ''' <summary>
        ''' TargetDataBase keeps its odd capitalisation as the element name too, so the receiver
        ''' must match TargetDataBase exactly.
        ''' </summary>
        Private targetDataBaseField As String
        
        Private targetExchangeServerNameField As String
        
        Private targetOrgGuidField As String
        
        Private targetUserADGUIDField As String
        
        Private targetUserDNField As String
        
        Private totalSizeField As Long
        
        Private totalSourceItemsField As Long
        
        Private totalSourceItemsAfterField As Long
        
        Private totalTargetItemsField As Long
        
        Private totalTargetItemsAfterField As Long
        
        Public Property AVgBPs() As Double
            Get
                Return Me.aVgBPsField
            End Get
            Set
                Me.aVgBPsField = value
            End Set
        End Property
        
        Public Property BatchGUID() As String
            Get
                Return Me.batchGUIDField
            End Get
            Set
                Me.batchGUIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' BytesMigrated and TotalSize are both Long and are stored independently. Nothing checks
        ''' that BytesMigrated stays at or below TotalSize.
        ''' </summary>
        Public Property BytesMigrated() As Long
            Get
                Return Me.bytesMigratedField
            End Get
            Set
                Me.bytesMigratedField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DetailFilePath() As String
            Get
                Return Me.detailFilePathField
            End Get
            Set
                Me.detailFilePathField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set
                Me.displayNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        Public Property IsDryRun() As Boolean
            Get
                Return Me.isDryRunField
            End Get
            Set
                Me.isDryRunField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The lowercase b is part of the element name Isbackground. It is independent of IsDryRun,
        ''' and both are always written.
        ''' </summary>
        Public Property Isbackground() As Boolean
            Get
                Return Me.isbackgroundField
            End Get
            Set
                Me.isbackgroundField = value
            End Set
        End Property
        
        Public Property ItemsMigrated() As Long
            Get
                Return Me.itemsMigratedField
            End Get
            Set
                Me.itemsMigratedField = value
            End Set
        End Property
        
        Public Property ItemsSkipped() As Long
            Get
                Return Me.itemsSkippedField
            End Get
            Set
                Me.itemsSkippedField = value
            End Set
        End Property
        
        Public Property KbitsSec() As Single
            Get
                Return Me.kbitsSecField
            End Get
            Set
                Me.kbitsSecField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MapiDuration() As String
            Get
                Return Me.mapiDurationField
            End Get
            Set
                Me.mapiDurationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MapiDurationTotalSec() As String
            Get
                Return Me.mapiDurationTotalSecField
            End Get
            Set
                Me.mapiDurationTotalSecField = value
            End Set
        End Property
        
        Public Property MapiStart() As DateTime
            Get
                Return Me.mapiStartField
            End Get
            Set
                Me.mapiStartField = value
            End Set
        End Property
        
        Public Property MapiStop() As DateTime
            Get
                Return Me.mapiStopField
            End Get
            Set
                Me.mapiStopField = value
            End Set
        End Property
        
        Public Property MaxBps() As Double
            Get
                Return Me.maxBpsField
            End Get
            Set
                Me.maxBpsField = value
            End Set
        End Property
        
        Public Property MessageSec() As Single
            Get
                Return Me.messageSecField
            End Get
            Set
                Me.messageSecField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MigDurationTotalSec() As String
            Get
                Return Me.migDurationTotalSecField
            End Get
            Set
                Me.migDurationTotalSecField = value
            End Set
        End Property
        
        Public Property MigEnded() As DateTime
            Get
                Return Me.migEndedField
            End Get
            Set
                Me.migEndedField = value
            End Set
        End Property
        
        Public Property MigStarted() As DateTime
            Get
                Return Me.migStartedField
            End Get
            Set
                Me.migStartedField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MigrationDuration() As String
            Get
                Return Me.migrationDurationField
            End Get
            Set
                Me.migrationDurationField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Mirrors UserStatus.MigrationState as a bare Integer that always appears in the output,
        ''' as 0 when unassigned.
        ''' </summary>
        Public Property MigrationState() As Integer
            Get
                Return Me.migrationStateField
            End Get
            Set
                Me.migrationStateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The fourth declaration of the key/value array, with the same attributes as the other
        ''' three.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property SourceExchangeServerName() As String
            Get
                Return Me.sourceExchangeServerNameField
            End Get
            Set
                Me.sourceExchangeServerNameField = value
            End Set
        End Property
        
        Public Property SourceOrgGuid() As String
            Get
                Return Me.sourceOrgGuidField
            End Get
            Set
                Me.sourceOrgGuidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property SourceUserDN() As String
            Get
                Return Me.sourceUserDNField
            End Get
            Set
                Me.sourceUserDNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TargetDataBase() As String
            Get
                Return Me.targetDataBaseField
            End Get
            Set
                Me.targetDataBaseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TargetExchangeServerName() As String
            Get
                Return Me.targetExchangeServerNameField
            End Get
            Set
                Me.targetExchangeServerNameField = value
            End Set
        End Property
        
        Public Property TargetOrgGuid() As String
            Get
                Return Me.targetOrgGuidField
            End Get
            Set
                Me.targetOrgGuidField = value
            End Set
        End Property
        
        Public Property TargetUserADGUID() As String
            Get
                Return Me.targetUserADGUIDField
            End Get
            Set
                Me.targetUserADGUIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TargetUserDN() As String
            Get
                Return Me.targetUserDNField
            End Get
            Set
                Me.targetUserDNField = value
            End Set
        End Property
        
        Public Property TotalSize() As Long
            Get
                Return Me.totalSizeField
            End Get
            Set
                Me.totalSizeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The before and after item counts for source and target are four independent Long fields.
        ''' A difference such as TotalSourceItems 500 against TotalTargetItemsAfter 480 shows up
        ''' only in code that compares them, because nothing here relates them.
        ''' </summary>
        Public Property TotalSourceItems() As Long
            Get
                Return Me.totalSourceItemsField
            End Get
            Set
                Me.totalSourceItemsField = value
            End Set
        End Property
        
        Public Property TotalSourceItemsAfter() As Long
            Get
                Return Me.totalSourceItemsAfterField
            End Get
            Set
                Me.totalSourceItemsAfterField = value
            End Set
        End Property
        
        Public Property TotalTargetItems() As Long
            Get
                Return Me.totalTargetItemsField
            End Get
            Set
                Me.totalTargetItemsField = value
            End Set
        End Property
        
        Public Property TotalTargetItemsAfter() As Long
            Get
                Return Me.totalTargetItemsAfterField
            End Get
            Set
                Me.totalTargetItemsAfterField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Key/value entry whose Value is typed Object, matching the layout DataContractSerializer uses
    ''' for a string-to-object map. Like the string-to-string entry, it is an anonymous type in the
    ''' arrays namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")>  _
    Public Class ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType
        
        Private keyField As String
        
        Private valueField As Object
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because Value is Object, XmlSerializer writes an xsi:type attribute naming the runtime
        ''' type. Built-in types such as String, Int32 or DateTime round-trip, but a custom class
        ''' not made known to the serializer cannot be written. Incoming content with no recognised
        ''' type reads back as an array of XmlNode. A Nothing value is written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Value() As Object
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
End Namespace
