' Defines the XML data classes that XmlSerializer maps to and from elements in a metrics
' data-contract namespace: a console host description with a nested key/value list, a request
' carrying a user's company and contact details, an organisation's migration state, and a license
' transfer record. Each class keeps one private field per property, and every setter stores the
' value and then calls the class's own RaisePropertyChanged, which raises
' INotifyPropertyChanged.PropertyChanged with the property's name. The Order values fix the
' sequence of child elements, which the serializer both writes and expects when reading.
' IsNullable decides whether a null string is written as an explicit nil element or left out. No
' instance shares state with another, and nothing here validates values.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace WsAzure
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Partial Public Class ConsoleHost
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Integer, so it is always written; an element missing on read leaves 0, and a reader
        ''' cannot tell an unset count from a real zero.
        ''' </summary>
        Private hostCPUCountField As Integer
        
        ''' <summary>
        ''' String with IsNullable=true: a null value is written as an empty element flagged nil, so
        ''' it stays present in the output rather than vanishing.
        ''' </summary>
        Private hostCPUIDENTIFIERField As String
        
        Private hostCpuARCHITECTUREField As String
        
        Private hostFQDNField As String
        
        Private hostIPField As String
        
        Private hostNameField As String
        
        ''' <summary>
        ''' Boolean with no IsNullable, so it is always emitted; an object never assigned sends
        ''' False.
        ''' </summary>
        Private isLicensedField As Boolean
        
        Private lastLoggedInUserField As String
        
        Private licenseInfoField As String
        
        ''' <summary>
        ''' Same rule as the other Integer: always serialized, and 0 when the element was absent on
        ''' read.
        ''' </summary>
        Private mMMLicneseCountField As Integer
        
        Private oSFullNameField As String
        
        Private oSLCIDField As String
        
        Private oSPhysicalMemoryField As String
        
        Private oSPlatformField As String
        
        Private oSVersionField As String
        
        ''' <summary>
        ''' Holds the free-form pairs as a plain array, so duplicate keys are kept as separate
        ''' entries, order is kept as given, and nothing here looks a key up.
        ''' </summary>
        Private propertiesField() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        
        Private softwareVersionField As String
        
        ''' <summary>
        ''' String without IsNullable, unlike most others here: a null value drops the element from
        ''' the output instead of writing nil. Stored as text, so no format check is made.
        ''' </summary>
        Private workstationGuidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property HostCPUCount() As Integer
            Get
                ' Returns the stored field directly; there is no lazy default, so this is 0 until
                ' assigned or deserialized.
                Return Me.hostCPUCountField
            End Get
            Set
                ' The field is written before the event is raised, so a handler that reads
                ' HostCPUCount back inside its callback sees the new value.
                Me.hostCPUCountField = value
                ' Raised on every assignment, even when the same value is set again, so listeners
                ' may see repeated notifications for unchanged data.
                Me.RaisePropertyChanged("HostCPUCount")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property HostCPUIDENTIFIER() As String
            Get
                Return Me.hostCPUIDENTIFIERField
            End Get
            Set
                ' Null is accepted and stored as is; the IsNullable element rule above then writes
                ' it as nil.
                Me.hostCPUIDENTIFIERField = value
                Me.RaisePropertyChanged("HostCPUIDENTIFIER")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=2)>  _
        Public Property HostCpuARCHITECTURE() As String
            Get
                Return Me.hostCpuARCHITECTUREField
            End Get
            Set
                Me.hostCpuARCHITECTUREField = value
                Me.RaisePropertyChanged("HostCpuARCHITECTURE")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property HostFQDN() As String
            Get
                Return Me.hostFQDNField
            End Get
            Set
                Me.hostFQDNField = value
                Me.RaisePropertyChanged("HostFQDN")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property HostIP() As String
            Get
                Return Me.hostIPField
            End Get
            Set
                Me.hostIPField = value
                Me.RaisePropertyChanged("HostIP")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=5)>  _
        Public Property HostName() As String
            Get
                Return Me.hostNameField
            End Get
            Set
                Me.hostNameField = value
                Me.RaisePropertyChanged("HostName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property IsLicensed() As Boolean
            Get
                Return Me.isLicensedField
            End Get
            Set
                ' No comparison with the old value; assigning False to a False field still raises
                ' the event below.
                Me.isLicensedField = value
                Me.RaisePropertyChanged("IsLicensed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=7)>  _
        Public Property LastLoggedInUser() As String
            Get
                ' Returns Nothing until set or read from XML with content; a nil element on read
                ' leaves Nothing too.
                Return Me.lastLoggedInUserField
            End Get
            Set
                Me.lastLoggedInUserField = value
                Me.RaisePropertyChanged("LastLoggedInUser")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
        Public Property LicenseInfo() As String
            Get
                Return Me.licenseInfoField
            End Get
            Set
                Me.licenseInfoField = value
                Me.RaisePropertyChanged("LicenseInfo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property MMMLicneseCount() As Integer
            Get
                Return Me.mMMLicneseCountField
            End Get
            Set
                ' Negative values are accepted; nothing checks the range.
                Me.mMMLicneseCountField = value
                Me.RaisePropertyChanged("MMMLicneseCount")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=10)>  _
        Public Property OSFullName() As String
            Get
                Return Me.oSFullNameField
            End Get
            Set
                Me.oSFullNameField = value
                Me.RaisePropertyChanged("OSFullName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=11)>  _
        Public Property OSLCID() As String
            Get
                Return Me.oSLCIDField
            End Get
            Set
                Me.oSLCIDField = value
                Me.RaisePropertyChanged("OSLCID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=12)>  _
        Public Property OSPhysicalMemory() As String
            Get
                Return Me.oSPhysicalMemoryField
            End Get
            Set
                Me.oSPhysicalMemoryField = value
                Me.RaisePropertyChanged("OSPhysicalMemory")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=13)>  _
        Public Property OSPlatform() As String
            Get
                Return Me.oSPlatformField
            End Get
            Set
                Me.oSPlatformField = value
                Me.RaisePropertyChanged("OSPlatform")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=14)>  _
        Public Property OSVersion() As String
            Get
                Return Me.oSVersionField
            End Get
            Set
                Me.oSVersionField = value
                Me.RaisePropertyChanged("OSVersion")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true, Order:=15),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                ' Hands back the same array reference, so changing an element in place or editing
                ' an item's Key or Value does not raise this class's PropertyChanged; only
                ' assigning a new array through the setter does.
                Return Me.propertiesField
            End Get
            Set
                ' Stores the caller's array without copying it, so later edits by the caller to
                ' that array show through this property.
                Me.propertiesField = value
                ' One event for the whole array: replacing two entries by assigning a fresh array
                ' gives a single "Properties" notification.
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=16)>  _
        Public Property SoftwareVersion() As String
            Get
                Return Me.softwareVersionField
            End Get
            Set
                Me.softwareVersionField = value
                Me.RaisePropertyChanged("SoftwareVersion")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=17)>  _
        Public Property WorkstationGuid() As String
            Get
                ' When this is Nothing, the element is omitted rather than written as nil, because
                ' its attribute sets no IsNullable.
                Return Me.workstationGuidField
            End Get
            Set
                Me.workstationGuidField = value
                ' The name string passed must match the property name exactly, since listeners
                ' compare it to find which property changed.
                Me.RaisePropertyChanged("WorkstationGuid")
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event makes Visual Basic create a hidden delegate field named
        ''' PropertyChangedEvent, which RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can raise notifications for its own properties through the
        ''' same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate to a local first, so a handler removed on another thread between
            ' the check and the call cannot turn the call into a null invocation.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' In Visual Basic, Is binds tighter than Not, so this reads as "not (propertyChanged
            ' Is Nothing)": the event fires only when at least one handler is attached.
            If (Not (propertyChanged) Is Nothing) Then
                ' Sends Me as sender and a new args object per call; with no subscribers, no args
                ' object is created at all.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")>  _
    Partial Public Class ArrayOfKeyValueOfstringstringKeyValueOfstringstring
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' One pair of the ConsoleHost properties list; the class is anonymous in the arrays
        ''' namespace, so its element name comes from the XmlArrayItem on ConsoleHost.Properties
        ''' rather than from this type.
        ''' </summary>
        Private keyField As String
        
        ''' <summary>
        ''' Both halves are nullable strings, so a pair with a null key or null value is written
        ''' with nil elements and read back unchanged.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property Key() As String
            Get
                ' No check for empty or duplicate keys here; uniqueness, if needed, is left to
                ' whoever builds the array.
                Return Me.keyField
            End Get
            Set
                ' Changing a key raises this pair's own event only; the owning ConsoleHost sends
                ' no notification of its own.
                Me.keyField = value
                Me.RaisePropertyChanged("Key")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' Visual Basic is case-insensitive, yet inside Set the name value resolves to the
                ' setter's implicit parameter, not to this Value property, so the assignment
                ' stores the argument and does not recurse.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class declares its own event and raiser; none inherits them, since every class here
        ''' derives straight from Object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same local-copy pattern as ConsoleHost: reading the hidden field once keeps the test
            ' and the call consistent.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Partial Public Class LDAP365InstanceRequest
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' First element of the request; a null value is written as a nil element.
        ''' </summary>
        Private defaultNamingContextField As String
        
        Private eUserCompanyField As String
        
        Private eUserCompanyAddressField As String
        
        Private eUserCompanyCityField As String
        
        Private eUserCompanyCountryField As String
        
        Private eUserCompanyStateField As String
        
        Private eUserCompanyZIPField As String
        
        Private eUserEmailField As String
        
        ''' <summary>
        ''' Stored and serialized as ordinary element text like every other string here; the
        ''' setter's event carries only the property name, never the value.
        ''' </summary>
        Private eUserPasswordField As String
        
        Private eUserPhoneField As String
        
        Private eUserPhone2Field As String
        
        ''' <summary>
        ''' Mixed casing in the name is kept as is, because the property name also becomes the XML
        ''' element name that the receiver must match.
        ''' </summary>
        Private euserLoginNameField As String
        
        ''' <summary>
        ''' No IsNullable, so when Nothing the element is left out of the request entirely.
        ''' </summary>
        Private exchangeOrgGUIDField As String
        
        ''' <summary>
        ''' Boolean, always sent; a request built without setting it asks for False.
        ''' </summary>
        Private notifybyEmailWhenCompletedField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property DefaultNamingContext() As String
            Get
                ' Nothing until set; the request object fills in no defaults of its own.
                Return Me.defaultNamingContextField
            End Get
            Set
                Me.defaultNamingContextField = value
                Me.RaisePropertyChanged("DefaultNamingContext")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property EUserCompany() As String
            Get
                Return Me.eUserCompanyField
            End Get
            Set
                Me.eUserCompanyField = value
                Me.RaisePropertyChanged("EUserCompany")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=2)>  _
        Public Property EUserCompanyAddress() As String
            Get
                Return Me.eUserCompanyAddressField
            End Get
            Set
                Me.eUserCompanyAddressField = value
                Me.RaisePropertyChanged("EUserCompanyAddress")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property EUserCompanyCity() As String
            Get
                Return Me.eUserCompanyCityField
            End Get
            Set
                Me.eUserCompanyCityField = value
                Me.RaisePropertyChanged("EUserCompanyCity")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property EUserCompanyCountry() As String
            Get
                Return Me.eUserCompanyCountryField
            End Get
            Set
                Me.eUserCompanyCountryField = value
                Me.RaisePropertyChanged("EUserCompanyCountry")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=5)>  _
        Public Property EUserCompanyState() As String
            Get
                Return Me.eUserCompanyStateField
            End Get
            Set
                Me.eUserCompanyStateField = value
                Me.RaisePropertyChanged("EUserCompanyState")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=6)>  _
        Public Property EUserCompanyZIP() As String
            Get
                Return Me.eUserCompanyZIPField
            End Get
            Set
                Me.eUserCompanyZIPField = value
                Me.RaisePropertyChanged("EUserCompanyZIP")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=7)>  _
        Public Property EUserEmail() As String
            Get
                Return Me.eUserEmailField
            End Get
            Set
                Me.eUserEmailField = value
                Me.RaisePropertyChanged("EUserEmail")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
        Public Property EUserPassword() As String
            Get
                Return Me.eUserPasswordField
            End Get
            Set
                ' The new value is kept before notifying, matching every other setter.
                Me.eUserPasswordField = value
                Me.RaisePropertyChanged("EUserPassword")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=9)>  _
        Public Property EUserPhone() As String
            Get
                Return Me.eUserPhoneField
            End Get
            Set
                Me.eUserPhoneField = value
                Me.RaisePropertyChanged("EUserPhone")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=10)>  _
        Public Property EUserPhone2() As String
            Get
                Return Me.eUserPhone2Field
            End Get
            Set
                Me.eUserPhone2Field = value
                Me.RaisePropertyChanged("EUserPhone2")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=11)>  _
        Public Property EuserLoginName() As String
            Get
                Return Me.euserLoginNameField
            End Get
            Set
                Me.euserLoginNameField = value
                Me.RaisePropertyChanged("EuserLoginName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property ExchangeOrgGUID() As String
            Get
                ' Held as text, so any string is accepted and no GUID parsing takes place.
                Return Me.exchangeOrgGUIDField
            End Get
            Set
                Me.exchangeOrgGUIDField = value
                Me.RaisePropertyChanged("ExchangeOrgGUID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property NotifybyEmailWhenCompleted() As Boolean
            Get
                Return Me.notifybyEmailWhenCompletedField
            End Get
            Set
                Me.notifybyEmailWhenCompletedField = value
                ' Notification fires on each set, including the serializer's own sets while
                ' reading, which happen before any outside handler can attach to the new object.
                Me.RaisePropertyChanged("NotifybyEmailWhenCompleted")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners subscribe here; with none attached, setters still store values and simply skip
        ''' the raise.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Notifications run synchronously on the thread that called the setter, so a slow
                ' handler slows every property assignment.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Partial Public Class Office365OrgInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' First of the organisation elements; null is written as nil.
        ''' </summary>
        Private distinguishedNameField As String
        
        ''' <summary>
        ''' Not nullable in the XML mapping, so a Nothing value drops the element instead of writing
        ''' nil.
        ''' </summary>
        Private guidField As String
        
        ''' <summary>
        ''' Each of these flags is a Boolean without IsNullable, so all are always written, and
        ''' False is what a missing element yields on read.
        ''' </summary>
        Private isExcludedFromOffboardMigrationField As Boolean
        
        Private isExcludedFromOnboardMigrationField As Boolean
        
        Private isTenantAccessBlockedField As Boolean
        
        Private isUpdatingServicePlanField As Boolean
        
        Private isUpgradingOrganizationField As Boolean
        
        Private legacyExchangeDNField As String
        
        ''' <summary>
        ''' Integer with no bounds check: 0 or negative values are stored and sent exactly as given.
        ''' </summary>
        Private maxConcurrentMigrationsField As Integer
        
        Private nameField As String
        
        Private servicePlanField As String
        
        ''' <summary>
        ''' Date is a value type, so this is always serialized; an absent element on read leaves
        ''' Date.MinValue.
        ''' </summary>
        Private whenChangedUTCField As Date
        
        ''' <summary>
        ''' The setter does no time-zone conversion, so the value is UTC only when the caller
        ''' assigns a UTC value.
        ''' </summary>
        Private whenCreatedUTCField As Date
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property DistinguishedName() As String
            Get
                Return Me.distinguishedNameField
            End Get
            Set
                Me.distinguishedNameField = value
                Me.RaisePropertyChanged("DistinguishedName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Guid() As String
            Get
                Return Me.guidField
            End Get
            Set
                Me.guidField = value
                Me.RaisePropertyChanged("Guid")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property IsExcludedFromOffboardMigration() As Boolean
            Get
                ' Returns the stored flag; nothing links it to the onboard flag, so both may be
                ' True at once.
                Return Me.isExcludedFromOffboardMigrationField
            End Get
            Set
                Me.isExcludedFromOffboardMigrationField = value
                Me.RaisePropertyChanged("IsExcludedFromOffboardMigration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property IsExcludedFromOnboardMigration() As Boolean
            Get
                Return Me.isExcludedFromOnboardMigrationField
            End Get
            Set
                Me.isExcludedFromOnboardMigrationField = value
                Me.RaisePropertyChanged("IsExcludedFromOnboardMigration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property IsTenantAccessBlocked() As Boolean
            Get
                Return Me.isTenantAccessBlockedField
            End Get
            Set
                Me.isTenantAccessBlockedField = value
                Me.RaisePropertyChanged("IsTenantAccessBlocked")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property IsUpdatingServicePlan() As Boolean
            Get
                Return Me.isUpdatingServicePlanField
            End Get
            Set
                Me.isUpdatingServicePlanField = value
                Me.RaisePropertyChanged("IsUpdatingServicePlan")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property IsUpgradingOrganization() As Boolean
            Get
                Return Me.isUpgradingOrganizationField
            End Get
            Set
                Me.isUpgradingOrganizationField = value
                Me.RaisePropertyChanged("IsUpgradingOrganization")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=7)>  _
        Public Property LegacyExchangeDN() As String
            Get
                Return Me.legacyExchangeDNField
            End Get
            Set
                Me.legacyExchangeDNField = value
                Me.RaisePropertyChanged("LegacyExchangeDN")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property MaxConcurrentMigrations() As Integer
            Get
                ' Read back exactly as stored, with no clamping.
                Return Me.maxConcurrentMigrationsField
            End Get
            Set
                Me.maxConcurrentMigrationsField = value
                Me.RaisePropertyChanged("MaxConcurrentMigrations")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=9)>  _
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
                Me.RaisePropertyChanged("Name")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=10)>  _
        Public Property ServicePlan() As String
            Get
                Return Me.servicePlanField
            End Get
            Set
                Me.servicePlanField = value
                Me.RaisePropertyChanged("ServicePlan")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property WhenChangedUTC() As Date
            Get
                Return Me.whenChangedUTCField
            End Get
            Set
                ' The Kind of the assigned Date is kept as given; nothing here changes it.
                Me.whenChangedUTCField = value
                Me.RaisePropertyChanged("WhenChangedUTC")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property WhenCreatedUTC() As Date
            Get
                Return Me.whenCreatedUTCField
            End Get
            Set
                Me.whenCreatedUTCField = value
                Me.RaisePropertyChanged("WhenCreatedUTC")
            End Set
        End Property
        
        ''' <summary>
        ''' Same per-class event arrangement as the classes above.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Raised with the exact property name; an empty or wrong name would make listeners
                ' miss the change.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Partial Public Class LicenseTransfer
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Integer, always written; 0 when never set or absent on read.
        ''' </summary>
        Private countField As Integer
        
        Private descriptionField As String
        
        Private emailAddressField As String
        
        Private fromHostField As String
        
        ''' <summary>
        ''' Nullable string; the name is used as it stands for the XML element.
        ''' </summary>
        Private mAC_IDField As String
        
        ''' <summary>
        ''' Kept and serialized as plain element text, the same as the other strings in this record.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Opaque text as far as this class goes: no encoding, decoding or length check is applied.
        ''' </summary>
        Private payLoadField As String
        
        ''' <summary>
        ''' Date with no IsNullable, always emitted; Date.MinValue when never assigned.
        ''' </summary>
        Private requestDateField As Date
        
        ''' <summary>
        ''' Nullable string; the property named Type needs no brackets here, since Visual Basic
        ''' accepts it as a member name in this position.
        ''' </summary>
        Private typeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Count() As Integer
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
                ' Raised after storing, so handlers comparing Count against other fields see the
                ' new number.
                Me.RaisePropertyChanged("Count")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
                Me.RaisePropertyChanged("Description")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=2)>  _
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
                Me.RaisePropertyChanged("EmailAddress")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property FromHost() As String
            Get
                Return Me.fromHostField
            End Get
            Set
                Me.fromHostField = value
                Me.RaisePropertyChanged("FromHost")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property MAC_ID() As String
            Get
                Return Me.mAC_IDField
            End Get
            Set
                Me.mAC_IDField = value
                Me.RaisePropertyChanged("MAC_ID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=5)>  _
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
                Me.RaisePropertyChanged("Password")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=6)>  _
        Public Property PayLoad() As String
            Get
                Return Me.payLoadField
            End Get
            Set
                Me.payLoadField = value
                ' A large payload is held as one string with no splitting, so it stays in memory
                ' while the object lives.
                Me.RaisePropertyChanged("PayLoad")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property RequestDate() As Date
            Get
                Return Me.requestDateField
            End Get
            Set
                Me.requestDateField = value
                ' Every assignment notifies, even when the same date is set again.
                Me.RaisePropertyChanged("RequestDate")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
        Public Property Type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers receive only the changed property's name and must read the property again to
        ''' get the value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected raiser repeated in this class, since the four data classes share no common
        ''' base.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' The args object carries only the name; each call builds a new one, so handlers
                ' may keep it without it being reused.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
