' Defines plain data types that XmlSerializer reads and writes: a console message, batch progress
' records, per-user status, and two wrapper classes that each hold an array of items under an
' element named data. Every class keeps one private backing field per property. Each property
' setter stores the value and then calls the class's own RaisePropertyChanged, so any change made
' through a property is reported to INotifyPropertyChanged listeners. The classes share no state
' and refer to each other only through the wrapper arrays. When XmlSerializer builds an object, it
' assigns properties through these setters on a fresh instance that has no subscribers yet, so
' deserialization itself raises no visible events; handlers see only later assignments.
Option Strict On
Option Explicit On


Namespace WsAzure
    
    ''' <summary>
    ''' Holds nine values: two dates, four strings and three Boolean flags. The XmlType namespace
    ''' must equal the one used in the XML being read. If it differs, XmlSerializer treats the child
    ''' elements as unknown, skips them, and leaves the affected properties at their defaults
    ''' instead of failing. DebuggerStepThrough makes the debugger step over these accessors, so put
    ''' breakpoints inside them explicitly when tracing a value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class ConsoleMessage
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Date is a value type, so when the ExpirationDate element is missing from the XML this
        ''' field keeps Date's default value rather than Nothing; the field alone cannot tell an
        ''' absent value from that default.
        ''' </summary>
        Private expirationDateField As Date
        
        Private fromField As String
        
        ''' <summary>
        ''' Kept independently of expirationDateField; setting either one does not change the other,
        ''' and nothing in this class links the flag to the date.
        ''' </summary>
        Private hasHasExpirationField As Boolean
        
        Private isHTMLField As Boolean
        
        Private isHardStopField As Boolean
        
        Private messageField As String
        
        Private messageDateField As Date
        
        Private orgGuidField As String
        
        Private subjectField As String
        
        ''' <summary>
        ''' Order fixes the element's position in the serialized sequence. XmlSerializer requires
        ''' that once any member of a class carries Order, every serialized member does. A property
        ''' added to this class therefore needs its own Order value, or creating the serializer
        ''' throws.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
                ' Raised on every assignment, even when the new value equals the old one, so
                ' listeners can be notified repeatedly for an unchanged value.
                Me.RaisePropertyChanged("ExpirationDate")
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable:=true makes a Nothing value serialize as an empty element marked xsi:nil
        ''' instead of leaving the element out, and lets that nil element deserialize back to
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property From() As String
            Get
                Return Me.fromField
            End Get
            Set
                Me.fromField = value
                Me.RaisePropertyChanged("From")
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is taken from the property name as it stands, so renaming this property
        ''' changes the expected XML element and the value would no longer be read.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property HasHasExpiration() As Boolean
            Get
                Return Me.hasHasExpirationField
            End Get
            Set
                Me.hasHasExpirationField = value
                Me.RaisePropertyChanged("HasHasExpiration")
            End Set
        End Property
        
        ''' <summary>
        ''' Only stores the flag; nothing in this class formats or checks Message according to it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property IsHTML() As Boolean
            Get
                Return Me.isHTMLField
            End Get
            Set
                Me.isHTMLField = value
                Me.RaisePropertyChanged("IsHTML")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property IsHardStop() As Boolean
            Get
                Return Me.isHardStopField
            End Get
            Set
                Me.isHardStopField = value
                Me.RaisePropertyChanged("IsHardStop")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=5)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property MessageDate() As Date
            Get
                Return Me.messageDateField
            End Get
            Set
                Me.messageDateField = value
                Me.RaisePropertyChanged("MessageDate")
            End Set
        End Property
        
        ''' <summary>
        ''' Without IsNullable, a Nothing value makes XmlSerializer omit the element entirely. The
        ''' value is a plain string with no format check, so any text is accepted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property OrgGuid() As String
            Get
                Return Me.orgGuidField
            End Get
            Set
                Me.orgGuidField = value
                Me.RaisePropertyChanged("OrgGuid")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
        Public Property Subject() As String
            Get
                Return Me.subjectField
            End Get
            Set
                Me.subjectField = value
                Me.RaisePropertyChanged("Subject")
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event makes Visual Basic create a hidden delegate field named
        ''' PropertyChangedEvent, which RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so a derived class can report changes to its own properties through the same
        ''' event. The name passed should match the property name exactly, because it is what
        ''' listeners receive in PropertyChangedEventArgs.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local first means a handler removed on another thread
            ' between the check and the call cannot leave a Nothing reference to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                ' Passes Me as the sender, so one handler attached to several instances can tell
                ' which object changed.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps an array of ConsoleHost items so the collection serializes as one element holding a
    ''' child element per item; it carries no other data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class SQLMigrationConsoles
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private dataField() As ConsoleHost
        
        ''' <summary>
        ''' XmlArray writes a wrapper element named after the property, data, that contains the
        ''' items. With IsNullable:=true, a Nothing array is written as a nil data element, while an
        ''' empty array gives an empty wrapper. Readers can therefore see either Nothing or a
        ''' zero-length array.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true, Order:=0)>  _
        Public Property data() As ConsoleHost()
            Get
                Return Me.dataField
            End Get
            Set
                ' Only the array reference is stored. Replacing an element inside the array
                ' afterwards does not pass through this setter and raises no PropertyChanged, so
                ' assign a new array when listeners must be notified.
                Me.dataField = value
                Me.RaisePropertyChanged("data")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same wrapper shape as SQLMigrationConsoles, but the array holds MigrationBatchInfo records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class SQLBatchData
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private dataField() As MigrationBatchInfo
        
        ''' <summary>
        ''' As with the other wrapper, check for both Nothing and zero length before indexing,
        ''' because a nil element and an empty element deserialize to different values.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true, Order:=0)>  _
        Public Property data() As MigrationBatchInfo()
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
                Me.RaisePropertyChanged("data")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes one batch: identifier and name strings, an assigned host, source and target org
    ''' identifiers, two Boolean mode flags, an array of
    ''' ArrayOfKeyValueOfstringstringKeyValueOfstringstring entries, seven Integer counters, and
    ''' start and completion dates. The counters are stored as received; this class never adds them
    ''' up or checks them against TotalUsers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class MigrationBatchInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' GUID values are held as strings without parsing. Since IsNullable is not set, a Nothing
        ''' value leaves the element out of the XML.
        ''' </summary>
        Private assignedHostGUIDField As String
        
        Private assignedHostNameField As String
        
        Private batchGUIDField As String
        
        Private batchNameField As String
        
        Private batchPathField As String
        
        Private isBackFillField As Boolean
        
        Private isDryRunField As Boolean
        
        ''' <summary>
        ''' Entries are kept in array order and nothing here indexes them by key, so duplicates are
        ''' not detected and finding one entry means scanning the array.
        ''' </summary>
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
        
        Private whenCompletedField As Date
        
        Private whenStartedField As Date
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property AssignedHostGUID() As String
            Get
                Return Me.assignedHostGUIDField
            End Get
            Set
                Me.assignedHostGUIDField = value
                Me.RaisePropertyChanged("AssignedHostGUID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property AssignedHostName() As String
            Get
                Return Me.assignedHostNameField
            End Get
            Set
                Me.assignedHostNameField = value
                Me.RaisePropertyChanged("AssignedHostName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property BatchGUID() As String
            Get
                Return Me.batchGUIDField
            End Get
            Set
                Me.batchGUIDField = value
                Me.RaisePropertyChanged("BatchGUID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property BatchName() As String
            Get
                Return Me.batchNameField
            End Get
            Set
                Me.batchNameField = value
                Me.RaisePropertyChanged("BatchName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property BatchPath() As String
            Get
                Return Me.batchPathField
            End Get
            Set
                Me.batchPathField = value
                Me.RaisePropertyChanged("BatchPath")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property IsBackFill() As Boolean
            Get
                Return Me.isBackFillField
            End Get
            Set
                Me.isBackFillField = value
                Me.RaisePropertyChanged("IsBackFill")
            End Set
        End Property
        
        ''' <summary>
        ''' Both flags are stored only; nothing in this class behaves differently based on IsDryRun
        ''' or IsBackFill.
        ''' </summary>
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
        ''' The item element name and namespace are set explicitly and differ from the class's own
        ''' namespace. If either string no longer matches the incoming XML, the entries are skipped
        ''' on read. IsNullable:=false on the items means individual entries are never written as
        ''' nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true, Order:=7),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringstring", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property Properties() As ArrayOfKeyValueOfstringstringKeyValueOfstringstring()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property SourceOrgGUID() As String
            Get
                Return Me.sourceOrgGUIDField
            End Get
            Set
                Me.sourceOrgGUIDField = value
                Me.RaisePropertyChanged("SourceOrgGUID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property TargetOrgGUID() As String
            Get
                Return Me.targetOrgGUIDField
            End Get
            Set
                Me.targetOrgGUIDField = value
                Me.RaisePropertyChanged("TargetOrgGUID")
            End Set
        End Property
        
        ''' <summary>
        ''' The counters are independent values. For example, TotalUsers 10 with TotalCompleted 6
        ''' and TotalFailed 1 is stored exactly as received. Any derived figure, such as 3 not yet
        ''' finished, has to be computed by the caller, and nothing stops the parts from summing
        ''' past the total.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property TotalActive() As Integer
            Get
                Return Me.totalActiveField
            End Get
            Set
                Me.totalActiveField = value
                Me.RaisePropertyChanged("TotalActive")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property TotalBackFillReady() As Integer
            Get
                Return Me.totalBackFillReadyField
            End Get
            Set
                Me.totalBackFillReadyField = value
                Me.RaisePropertyChanged("TotalBackFillReady")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property TotalCompleted() As Integer
            Get
                Return Me.totalCompletedField
            End Get
            Set
                Me.totalCompletedField = value
                Me.RaisePropertyChanged("TotalCompleted")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property TotalFailed() As Integer
            Get
                Return Me.totalFailedField
            End Get
            Set
                Me.totalFailedField = value
                Me.RaisePropertyChanged("TotalFailed")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=14)>  _
        Public Property TotalPending() As Integer
            Get
                Return Me.totalPendingField
            End Get
            Set
                Me.totalPendingField = value
                Me.RaisePropertyChanged("TotalPending")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>  _
        Public Property TotalProvisioned() As Integer
            Get
                Return Me.totalProvisionedField
            End Get
            Set
                Me.totalProvisionedField = value
                Me.RaisePropertyChanged("TotalProvisioned")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=16)>  _
        Public Property TotalUsers() As Integer
            Get
                Return Me.totalUsersField
            End Get
            Set
                Me.totalUsersField = value
                Me.RaisePropertyChanged("TotalUsers")
            End Set
        End Property
        
        ''' <summary>
        ''' Like every Date here, this stays at Date's default value when the element is absent, so
        ''' a missing completion time looks the same as one whose value equals that default.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=17)>  _
        Public Property WhenCompleted() As Date
            Get
                Return Me.whenCompletedField
            End Get
            Set
                Me.whenCompletedField = value
                Me.RaisePropertyChanged("WhenCompleted")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=18)>  _
        Public Property WhenStarted() As Date
            Get
                Return Me.whenStartedField
            End Get
            Set
                Me.whenStartedField = value
                Me.RaisePropertyChanged("WhenStarted")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Status of a single user: display name and e-mail, a numeric state, source and target org
    ''' identifiers, and source and target user identifiers. It holds no reference to a batch
    ''' object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class UserStatus
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private displayNameField As String
        
        Private emailField As String
        
        ''' <summary>
        ''' Kept as a raw Integer with no named values attached to it here. An absent element leaves
        ''' it at zero, which looks the same as a zero that was sent.
        ''' </summary>
        Private migrationStateField As Integer
        
        Private sourceOrgGuidField As String
        
        Private sourceUserDNField As String
        
        Private targetOrgGuidField As String
        
        Private targetUserADGUIDField As String
        
        Private targetUserDNField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set
                Me.displayNameField = value
                Me.RaisePropertyChanged("DisplayName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                Me.RaisePropertyChanged("Email")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=2 places this element after DisplayName and Email when written; renumbering
        ''' changes the written layout.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property MigrationState() As Integer
            Get
                Return Me.migrationStateField
            End Get
            Set
                Me.migrationStateField = value
                Me.RaisePropertyChanged("MigrationState")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property SourceOrgGuid() As String
            Get
                Return Me.sourceOrgGuidField
            End Get
            Set
                Me.sourceOrgGuidField = value
                Me.RaisePropertyChanged("SourceOrgGuid")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property SourceUserDN() As String
            Get
                Return Me.sourceUserDNField
            End Get
            Set
                Me.sourceUserDNField = value
                Me.RaisePropertyChanged("SourceUserDN")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property TargetOrgGuid() As String
            Get
                Return Me.targetOrgGuidField
            End Get
            Set
                Me.targetOrgGuidField = value
                Me.RaisePropertyChanged("TargetOrgGuid")
            End Set
        End Property
        
        ''' <summary>
        ''' The capitalization differs from SourceOrgGuid and TargetOrgGuid. XML element names are
        ''' case-sensitive, so these spellings must be kept exactly as they are for values to be
        ''' read.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property TargetUserADGUID() As String
            Get
                Return Me.targetUserADGUIDField
            End Get
            Set
                Me.targetUserADGUIDField = value
                Me.RaisePropertyChanged("TargetUserADGUID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=7)>  _
        Public Property TargetUserDN() As String
            Get
                Return Me.targetUserDNField
            End Get
            Set
                Me.targetUserDNField = value
                Me.RaisePropertyChanged("TargetUserDN")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same local-copy guard as in ConsoleMessage; reading PropertyChangedEvent twice
            ' instead would reopen the gap between the check and the call.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the six progress counters and the two dates of a batch, without any identifiers. The
    ''' names match those in MigrationBatchInfo, but the classes are unrelated types. Moving values
    ''' between them means copying each property, and each copy raises its own PropertyChanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")>  _
    Public Class BatchStatus
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private totalActiveField As Integer
        
        Private totalBackFillReadyField As Integer
        
        Private totalCompletedField As Integer
        
        Private totalFailedField As Integer
        
        Private totalPendingField As Integer
        
        Private totalProvisionedField As Integer
        
        Private whenCompletedField As Date
        
        Private whenStartedField As Date
        
        ''' <summary>
        ''' Order starts at 0 here, while the same-named counter in MigrationBatchInfo uses Order
        ''' 10. The numbers only rank elements within each class, so they need not line up between
        ''' the two.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property TotalActive() As Integer
            Get
                Return Me.totalActiveField
            End Get
            Set
                Me.totalActiveField = value
                Me.RaisePropertyChanged("TotalActive")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property TotalBackFillReady() As Integer
            Get
                Return Me.totalBackFillReadyField
            End Get
            Set
                Me.totalBackFillReadyField = value
                Me.RaisePropertyChanged("TotalBackFillReady")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property TotalCompleted() As Integer
            Get
                Return Me.totalCompletedField
            End Get
            Set
                Me.totalCompletedField = value
                Me.RaisePropertyChanged("TotalCompleted")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property TotalFailed() As Integer
            Get
                Return Me.totalFailedField
            End Get
            Set
                Me.totalFailedField = value
                Me.RaisePropertyChanged("TotalFailed")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property TotalPending() As Integer
            Get
                Return Me.totalPendingField
            End Get
            Set
                Me.totalPendingField = value
                Me.RaisePropertyChanged("TotalPending")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property TotalProvisioned() As Integer
            Get
                Return Me.totalProvisionedField
            End Get
            Set
                Me.totalProvisionedField = value
                Me.RaisePropertyChanged("TotalProvisioned")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property WhenCompleted() As Date
            Get
                Return Me.whenCompletedField
            End Get
            Set
                Me.whenCompletedField = value
                Me.RaisePropertyChanged("WhenCompleted")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property WhenStarted() As Date
            Get
                Return Me.whenStartedField
            End Get
            Set
                Me.whenStartedField = value
                Me.RaisePropertyChanged("WhenStarted")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class declares its own event and raiser because the only base class they share is
        ''' Object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Subscribers to a BatchStatus instance receive only that instance's property names; there
        ''' is no combined event across objects.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
