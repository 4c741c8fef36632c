' Defines the data shapes sent to a remote save service: two XML-serializable records, one
' describing an Exchange organization and one describing a per-user migration run, plus five
' request message contracts that each pair a shared key string with one payload. In the records,
' each property keeps its value in a private backing field, and each setter stores the value and
' then raises PropertyChanged with the property's name so bound listeners see the change.
' XmlElement Order attributes fix the child element sequence, and IsNullable decides whether
' Nothing is written as a nil element or left out. The request classes hold no logic: instances
' are filled through the parameterized constructor or field by field, and the parameterless
' constructor lets the serializer create them when reading.
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Xml.Serialization


Namespace WsAzure
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Partial Public Class ExchangeOrgInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Backing fields for the ExchangeOrgInfo properties below. A direct write to one of them
        ''' from another part of this partial class stores the value but raises no PropertyChanged,
        ''' so listeners would not see that change.
        ''' </summary>
        Private distinguishedNameField As String

        Private domainControllerNameField As String

        Private domainNameField As String

        Private domainNamingContextField As String

        Private exLegacyExchangeDNField As String

        Private forestModeField As String

        Private forestNameField As String

        ''' <summary>
        ''' Value-type fields such as this Boolean and the Integer below start at their defaults,
        ''' False and 0, and are serialized with those values even if never assigned.
        ''' </summary>
        Private is55Field As Boolean

        Private orgGUIDField As String

        Private orgNameField As String

        ''' <summary>
        ''' Stays Nothing until Properties is set. Because that property is nullable in XML, an
        ''' unset array goes out as a nil element rather than being dropped.
        ''' </summary>
        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring

        Private totalDCsField As Integer

        Private versionCodeField As String

        Private versionStringField As String

        ''' <summary>
        ''' The XML element name comes from the property name because XmlElement gives no
        ''' ElementName, so renaming the property renames the element. Order 0 makes this the first
        ''' child element. IsNullable True writes Nothing as an element marked nil instead of
        ''' omitting it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property DistinguishedName() As String
            Get
                Return Me.distinguishedNameField
            End Get
            Set
                Me.distinguishedNameField = value
                ' The notification comes after the assignment, so a handler that reads
                ' DistinguishedName sees the new value. It fires on every set, even when the value
                ' is unchanged.
                Me.RaisePropertyChanged("DistinguishedName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property DomainControllerName() As String
            Get
                Return Me.domainControllerNameField
            End Get
            Set
                Me.domainControllerNameField = value
                Me.RaisePropertyChanged("DomainControllerName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=2)>  _
        Public Property DomainName() As String
            Get
                Return Me.domainNameField
            End Get
            Set
                Me.domainNameField = value
                Me.RaisePropertyChanged("DomainName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property DomainNamingContext() As String
            Get
                Return Me.domainNamingContextField
            End Get
            Set
                Me.domainNamingContextField = value
                Me.RaisePropertyChanged("DomainNamingContext")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property ExLegacyExchangeDN() As String
            Get
                Return Me.exLegacyExchangeDNField
            End Get
            Set
                Me.exLegacyExchangeDNField = value
                Me.RaisePropertyChanged("ExLegacyExchangeDN")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=5)>  _
        Public Property ForestMode() As String
            Get
                Return Me.forestModeField
            End Get
            Set
                Me.forestModeField = value
                Me.RaisePropertyChanged("ForestMode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=6)>  _
        Public Property ForestName() As String
            Get
                Return Me.forestNameField
            End Get
            Set
                Me.forestNameField = value
                Me.RaisePropertyChanged("ForestName")
            End Set
        End Property

        ''' <summary>
        ''' No IsNullable here, because a Boolean always has a value and is always written at
        ''' position 7.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property Is55() As Boolean
            Get
                Return Me.is55Field
            End Get
            Set
                Me.is55Field = value
                Me.RaisePropertyChanged("Is55")
            End Set
        End Property

        ''' <summary>
        ''' OrgGUID is the only string in this class without IsNullable True, so a Nothing value is
        ''' left out of the XML instead of written as nil. It is a plain String, so nothing here
        ''' checks that it holds a GUID format.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property OrgGUID() As String
            Get
                Return Me.orgGUIDField
            End Get
            Set
                Me.orgGUIDField = value
                Me.RaisePropertyChanged("OrgGUID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=9)>  _
        Public Property OrgName() As String
            Get
                Return Me.orgNameField
            End Get
            Set
                Me.orgNameField = value
                Me.RaisePropertyChanged("OrgName")
            End Set
        End Property

        ''' <summary>
        ''' The array is wrapped in a Properties element, and each entry is written as a
        ''' KeyValueOfstringstring element in the serialization Arrays namespace. Entries are
        ''' declared non-nullable. An empty array gives an empty wrapper element, while Nothing
        ''' gives a nil wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true, Order:=10),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                ' The field keeps the caller's array reference. Replacing an element inside that
                ' array later changes what is serialized but raises no PropertyChanged; only
                ' assigning a new array does.
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property

        ''' <summary>
        ''' The Order numbers follow the ordinal alphabetical order of the property names, so a new
        ''' member placed by that rule means renumbering the later Order values. For example,
        ''' Properties is 10 and TotalDCs is 11.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property TotalDCs() As Integer
            Get
                Return Me.totalDCsField
            End Get
            Set
                Me.totalDCsField = value
                Me.RaisePropertyChanged("TotalDCs")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=12)>  _
        Public Property VersionCode() As String
            Get
                Return Me.versionCodeField
            End Get
            Set
                Me.versionCodeField = value
                Me.RaisePropertyChanged("VersionCode")
            End Set
        End Property

        ''' <summary>
        ''' VersionString is last at Order 13, so this class writes 14 child elements numbered 0 to
        ''' 13.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=13)>  _
        Public Property VersionString() As String
            Get
                Return Me.versionStringField
            End Get
            Set
                Me.versionStringField = value
                Me.RaisePropertyChanged("VersionString")
            End Set
        End Property

        ''' <summary>
        ''' The single change event required by INotifyPropertyChanged. Each setter in this class
        ''' raises it through RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so other parts of this partial class and subclasses can raise the event too.
        ''' In Visual Basic, RaiseEvent does nothing when no handler is attached, so setters can run
        ''' before anyone subscribes without failing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The sender is always this instance. Listeners match on the name string, so it must
            ' equal the property name exactly; a misspelled literal in a setter means bindings
            ' miss that update.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Partial Public Class MetricsData
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Backing fields for the MetricsData properties. As in ExchangeOrgInfo, only the property
        ''' setters raise notifications, so direct field writes are silent.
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

        Private kbitsSecField As Single

        Private mapiDurationField As String

        Private mapiDurationTotalSecField As String

        ''' <summary>
        ''' The Date fields are value types. An unset one holds Date's default value and is still
        ''' serialized, because Date values are never omitted.
        ''' </summary>
        Private mapiStartField As Date

        Private mapiStopField As Date

        Private maxBpsField As Double

        Private messageSecField As Single

        Private migDurationTotalSecField As String

        Private migEndedField As Date

        Private migStartedField As Date

        Private migrationDurationField As String

        ''' <summary>
        ''' Held as a plain Integer. This class does not check or interpret its values.
        ''' </summary>
        Private migrationStateField As Integer

        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring

        Private sourceExchangeServerNameField As String

        Private sourceOrgGuidField As String

        Private sourceUserDNField As String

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

        ''' <summary>
        ''' The element is named AVgBPs, using the property name exactly as written, so changing its
        ''' casing changes the XML the service receives. As a Double at Order 0, it is always
        ''' written first.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property AVgBPs() As Double
            Get
                Return Me.aVgBPsField
            End Get
            Set
                Me.aVgBPsField = value
                Me.RaisePropertyChanged("AVgBPs")
            End Set
        End Property

        ''' <summary>
        ''' BatchGUID, SourceOrgGuid, TargetOrgGuid and TargetUserADGUID are the strings in this
        ''' class without IsNullable True. For each of them, Nothing means the element is left out
        ''' rather than written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property BatchGUID() As String
            Get
                Return Me.batchGUIDField
            End Get
            Set
                Me.batchGUIDField = value
                Me.RaisePropertyChanged("BatchGUID")
            End Set
        End Property

        ''' <summary>
        ''' The Long counters below start at 0 and are always serialized, so an unset counter and a
        ''' real zero look the same on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property BytesMigrated() As Long
            Get
                Return Me.bytesMigratedField
            End Get
            Set
                Me.bytesMigratedField = value
                Me.RaisePropertyChanged("BytesMigrated")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property DetailFilePath() As String
            Get
                Return Me.detailFilePathField
            End Get
            Set
                Me.detailFilePathField = value
                Me.RaisePropertyChanged("DetailFilePath")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set
                Me.displayNameField = value
                Me.RaisePropertyChanged("DisplayName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=5)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                Me.RaisePropertyChanged("Email")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property IsDryRun() As Boolean
            Get
                Return Me.isDryRunField
            End Get
            Set
                Me.isDryRunField = value
                Me.RaisePropertyChanged("IsDryRun")
            End Set
        End Property

        ''' <summary>
        ''' Isbackground sits after IsDryRun at Order 7 because ordinal comparison puts uppercase D
        ''' (68) before lowercase b (98).
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property Isbackground() As Boolean
            Get
                Return Me.isbackgroundField
            End Get
            Set
                Me.isbackgroundField = value
                Me.RaisePropertyChanged("Isbackground")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property ItemsMigrated() As Long
            Get
                Return Me.itemsMigratedField
            End Get
            Set
                Me.itemsMigratedField = value
                Me.RaisePropertyChanged("ItemsMigrated")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property ItemsSkipped() As Long
            Get
                Return Me.itemsSkippedField
            End Get
            Set
                Me.itemsSkippedField = value
                Me.RaisePropertyChanged("ItemsSkipped")
            End Set
        End Property

        ''' <summary>
        ''' KbitsSec and MessageSec are Single, while AVgBPs and MaxBps are Double. A value copied
        ''' between these pairs can lose precision when narrowed to Single.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property KbitsSec() As Single
            Get
                Return Me.kbitsSecField
            End Get
            Set
                Me.kbitsSecField = value
                Me.RaisePropertyChanged("KbitsSec")
            End Set
        End Property

        ''' <summary>
        ''' The duration values are held as text. Nothing here parses them or keeps them consistent
        ''' with the start and stop Date fields.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=11)>  _
        Public Property MapiDuration() As String
            Get
                Return Me.mapiDurationField
            End Get
            Set
                Me.mapiDurationField = value
                Me.RaisePropertyChanged("MapiDuration")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=12)>  _
        Public Property MapiDurationTotalSec() As String
            Get
                Return Me.mapiDurationTotalSecField
            End Get
            Set
                Me.mapiDurationTotalSecField = value
                Me.RaisePropertyChanged("MapiDurationTotalSec")
            End Set
        End Property

        ''' <summary>
        ''' MapiStart and MapiStop are stored independently. No check makes stop later than start.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property MapiStart() As Date
            Get
                Return Me.mapiStartField
            End Get
            Set
                Me.mapiStartField = value
                Me.RaisePropertyChanged("MapiStart")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=14)>  _
        Public Property MapiStop() As Date
            Get
                Return Me.mapiStopField
            End Get
            Set
                Me.mapiStopField = value
                Me.RaisePropertyChanged("MapiStop")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>  _
        Public Property MaxBps() As Double
            Get
                Return Me.maxBpsField
            End Get
            Set
                Me.maxBpsField = value
                Me.RaisePropertyChanged("MaxBps")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=16)>  _
        Public Property MessageSec() As Single
            Get
                Return Me.messageSecField
            End Get
            Set
                Me.messageSecField = value
                Me.RaisePropertyChanged("MessageSec")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=17)>  _
        Public Property MigDurationTotalSec() As String
            Get
                Return Me.migDurationTotalSecField
            End Get
            Set
                Me.migDurationTotalSecField = value
                Me.RaisePropertyChanged("MigDurationTotalSec")
            End Set
        End Property

        ''' <summary>
        ''' MigEnded comes before MigStarted (Order 18 and 19) because the order is alphabetical by
        ''' name, not chronological.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=18)>  _
        Public Property MigEnded() As Date
            Get
                Return Me.migEndedField
            End Get
            Set
                Me.migEndedField = value
                Me.RaisePropertyChanged("MigEnded")
            End Set
        End Property

        ''' <summary>
        ''' MigStarted, like MigEnded, is written even when unset, carrying Date's default value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=19)>  _
        Public Property MigStarted() As Date
            Get
                Return Me.migStartedField
            End Get
            Set
                Me.migStartedField = value
                Me.RaisePropertyChanged("MigStarted")
            End Set
        End Property

        ''' <summary>
        ''' MigrationDuration falls after MigStarted because ordinal comparison puts uppercase S
        ''' (83) before lowercase r (114).
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=20)>  _
        Public Property MigrationDuration() As String
            Get
                Return Me.migrationDurationField
            End Get
            Set
                Me.migrationDurationField = value
                Me.RaisePropertyChanged("MigrationDuration")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=21)>  _
        Public Property MigrationState() As Integer
            Get
                Return Me.migrationStateField
            End Get
            Set
                Me.migrationStateField = value
                Me.RaisePropertyChanged("MigrationState")
            End Set
        End Property

        ''' <summary>
        ''' This array has the same shape and XML settings as ExchangeOrgInfo.Properties, but here
        ''' it sits at Order 22, between MigrationState and SourceExchangeServerName.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true, Order:=22),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                ' The caller's array reference is stored as is. Later edits to its entries raise
                ' no notification.
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=23)>  _
        Public Property SourceExchangeServerName() As String
            Get
                Return Me.sourceExchangeServerNameField
            End Get
            Set
                Me.sourceExchangeServerNameField = value
                Me.RaisePropertyChanged("SourceExchangeServerName")
            End Set
        End Property

        ''' <summary>
        ''' Typed as String, so any text is accepted. Nothing is omitted from the XML rather than
        ''' sent as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=24)>  _
        Public Property SourceOrgGuid() As String
            Get
                Return Me.sourceOrgGuidField
            End Get
            Set
                Me.sourceOrgGuidField = value
                Me.RaisePropertyChanged("SourceOrgGuid")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=25)>  _
        Public Property SourceUserDN() As String
            Get
                Return Me.sourceUserDNField
            End Get
            Set
                Me.sourceUserDNField = value
                Me.RaisePropertyChanged("SourceUserDN")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=26)>  _
        Public Property TargetDataBase() As String
            Get
                Return Me.targetDataBaseField
            End Get
            Set
                Me.targetDataBaseField = value
                Me.RaisePropertyChanged("TargetDataBase")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=27)>  _
        Public Property TargetExchangeServerName() As String
            Get
                Return Me.targetExchangeServerNameField
            End Get
            Set
                Me.targetExchangeServerNameField = value
                Me.RaisePropertyChanged("TargetExchangeServerName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=28)>  _
        Public Property TargetOrgGuid() As String
            Get
                Return Me.targetOrgGuidField
            End Get
            Set
                Me.targetOrgGuidField = value
                Me.RaisePropertyChanged("TargetOrgGuid")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=29)>  _
        Public Property TargetUserADGUID() As String
            Get
                Return Me.targetUserADGUIDField
            End Get
            Set
                Me.targetUserADGUIDField = value
                Me.RaisePropertyChanged("TargetUserADGUID")
            End Set
        End Property

        ''' <summary>
        ''' TargetUserDN sorts before TotalSize because "Ta" precedes "To", which puts it at Order
        ''' 30.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=30)>  _
        Public Property TargetUserDN() As String
            Get
                Return Me.targetUserDNField
            End Get
            Set
                Me.targetUserDNField = value
                Me.RaisePropertyChanged("TargetUserDN")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=31)>  _
        Public Property TotalSize() As Long
            Get
                Return Me.totalSizeField
            End Get
            Set
                Me.totalSizeField = value
                Me.RaisePropertyChanged("TotalSize")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=32)>  _
        Public Property TotalSourceItems() As Long
            Get
                Return Me.totalSourceItemsField
            End Get
            Set
                Me.totalSourceItemsField = value
                Me.RaisePropertyChanged("TotalSourceItems")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=33)>  _
        Public Property TotalSourceItemsAfter() As Long
            Get
                Return Me.totalSourceItemsAfterField
            End Get
            Set
                Me.totalSourceItemsAfterField = value
                Me.RaisePropertyChanged("TotalSourceItemsAfter")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=34)>  _
        Public Property TotalTargetItems() As Long
            Get
                Return Me.totalTargetItemsField
            End Get
            Set
                Me.totalTargetItemsField = value
                Me.RaisePropertyChanged("TotalTargetItems")
            End Set
        End Property

        ''' <summary>
        ''' TotalTargetItemsAfter is last at Order 35, so MetricsData writes 36 child elements
        ''' numbered 0 to 35.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=35)>  _
        Public Property TotalTargetItemsAfter() As Long
            Get
                Return Me.totalTargetItemsAfterField
            End Get
            Set
                Me.totalTargetItemsAfterField = value
                Me.RaisePropertyChanged("TotalTargetItemsAfter")
            End Set
        End Property

        ''' <summary>
        ''' MetricsData declares its own PropertyChanged event. Handlers attached to an
        ''' ExchangeOrgInfo instance see nothing from this class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Same pattern as in ExchangeOrgInfo: the sender is Me, the name comes from the setter's
        ''' literal, and the call does nothing when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveConsoleData", WrapperNamespace:="http://tempuri.org/"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SaveConsoleDataRequest

        ''' <summary>
        ''' The body of the message is wrapped in a SaveConsoleData element. SharedKey is written
        ''' first (Order 0), and Nothing is written as nil.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String

        ''' <summary>
        ''' The payload goes second (Order 1). Nothing is written as a nil element rather than left
        ''' out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Console As ConsoleHost

        ''' <summary>
        ''' The parameterless constructor lets the message serializer create an empty instance and
        ''' then fill its fields while reading.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copies both arguments into the public fields without checks, so Nothing is accepted for
        ''' either one. The payload reference is kept, not copied.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal Console As ConsoleHost)
            MyBase.New()
            Me.SharedKey = SharedKey
            Me.Console = Console
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveMetricsData", WrapperNamespace:="http://tempuri.org/"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SaveMetricsDataRequest

        ''' <summary>
        ''' Wrapped in a SaveMetricsData element with the same two-member layout: the key at Order
        ''' 0, then the MetricsData payload.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String

        ''' <summary>
        ''' The MetricsData instance is referenced, not copied. Property changes made after
        ''' construction, but before the message is written, end up in the message.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Metrics As MetricsData

        ''' <summary>
        ''' Needed for the serializer to create the request before filling its fields.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Assigns the key and metrics as given, with no validation.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal Metrics As MetricsData)
            MyBase.New()
            Me.SharedKey = SharedKey
            Me.Metrics = Metrics
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveExchangeOrgData", WrapperNamespace:="http://tempuri.org/"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SaveExchangeOrgDataRequest

        ''' <summary>
        ''' Wrapped in a SaveExchangeOrgData element, with the key first and the organization record
        ''' second.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String

        ''' <summary>
        ''' Nothing is written as a nil OrgInfo element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public OrgInfo As ExchangeOrgInfo

        ''' <summary>
        ''' Parameterless constructor used when the message is read back.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores both arguments directly. A Nothing OrgInfo produces a nil payload element.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal OrgInfo As ExchangeOrgInfo)
            MyBase.New()
            Me.SharedKey = SharedKey
            Me.OrgInfo = OrgInfo
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveExchangeOrgData1", WrapperNamespace:="http://tempuri.org/"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SaveExchangeOrgData1Request

        ''' <summary>
        ''' Uses a separate wrapper name, SaveExchangeOrgData1, so this three-member message stays
        ''' distinct from the two-member SaveExchangeOrgData above.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
        Public SharedKey As String

        ''' <summary>
        ''' Same organization record as in SaveExchangeOrgDataRequest, at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
        Public OrgInfo As ExchangeOrgInfo

        ''' <summary>
        ''' ConsoleGUID is written third. Unlike its siblings it has no IsNullable setting, so
        ''' Nothing is not written as a nil element. It is a plain String with no format check.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)> _
        Public ConsoleGUID As String

        ''' <summary>
        ''' Parameterless constructor used by the serializer.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets all three members in declaration order, with no validation of any of them.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal OrgInfo As ExchangeOrgInfo, ByVal ConsoleGUID As String)
            MyBase.New()
            Me.SharedKey = SharedKey
            Me.OrgInfo = OrgInfo
            Me.ConsoleGUID = ConsoleGUID
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveMigrationBatchData", WrapperNamespace:="http://tempuri.org/"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SaveMigrationBatchDataRequest

        ''' <summary>
        ''' Wrapped in a SaveMigrationBatchData element. SharedKey comes first, as in every request
        ''' in this namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String

        ''' <summary>
        ''' The MigrationBatchInfo payload is written second. Nothing gives a nil element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Batch As MigrationBatchInfo

        ''' <summary>
        ''' Lets the serializer create an empty request when reading.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the key and the batch reference exactly as passed in.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal Batch As MigrationBatchInfo)
            MyBase.New()
            Me.SharedKey = SharedKey
            Me.Batch = Batch
        End Sub
    End Class

End Namespace
