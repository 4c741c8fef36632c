' Defines the message shapes that carry requests to a remote web service and the argument objects
' that hand back the results of its asynchronous calls. Each request class wraps its fields inside
' one named XML element and writes them in the order set by each member's Order value. Each
' request class also offers an empty constructor for the serializer and a positional one for
' callers. Each completed-event class keeps the raw results array it is given and exposes typed
' properties. Those properties first rethrow any stored error or cancellation and only then cast a
' fixed slot of the array. Element names come from the wrapper names and field names, so renaming
' a field or reordering members changes what the service receives.
Namespace WsAzure
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CheckForPendingLicenseRequest", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class CheckForPendingLicenseRequestRequest
        
        ''' <summary>
        ''' The wrapper element takes its name from WrapperName in the class attribute, not from the
        ''' class name. Members inside it are written as Order 0, 1 and 2, so SharedKey always goes
        ''' first. IsNullable true means a Nothing key is still sent, as an element flagged nil,
        ''' instead of being left out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        ''' <summary>
        ''' EmailAddress is written second. No ElementName is given, so the element takes the
        ''' field's own spelling, and renaming this field renames the element the service must read.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public EmailAddress As String
        
        ''' <summary>
        ''' Order 2 places this field last in the body. Like the other two, a Nothing value is
        ''' written as a nil element rather than omitted.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public UserPassword As String
        
        ''' <summary>
        ''' The XML serializer requires a public parameterless constructor on the type, so removing
        ''' this one stops the message from being built.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments map to fields by position, so callers must pass key, email and password in
        ''' that order. All three are strings, so swapping two still compiles but sends each value
        ''' under the wrong element.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.EmailAddress = EmailAddress
            Me.UserPassword = UserPassword
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="DeleteLicenseRequest", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class DeleteLicenseRequestRequest
        
        ''' <summary>
        ''' The wrapping rules match the pending-request message: the key is at Order 0 and the
        ''' license object at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        ''' <summary>
        ''' Li is a complex type, written as a nested element. When it is Nothing, IsNullable true
        ''' sends a nil element, so the service sees the element present but empty.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Li As StagingMainUI.WsAzure.LicenseTransfer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Unlike the all-string constructors, the two parameters differ in type, so the compiler
        ''' catches a swapped argument order here.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal Li As StagingMainUI.WsAzure.LicenseTransfer)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.Li = Li
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOffice365OrgName", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class GetOffice365OrgNameRequest
        
        ''' <summary>
        ''' The key field is spelled sharedKey here but SharedKey in the first two messages. Since
        ''' the field name becomes the element name, the two spellings produce different elements
        ''' and each must stay as it is.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sharedKey As String
        
        ''' <summary>
        ''' UserName and Password follow at Order 1 and 2. This class and the two after it share the
        ''' same three-string layout and differ only in the wrapper element name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public UserName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Password As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameter names shadow the fields, so the Me qualifier is what sends each value to
        ''' the field rather than back to the parameter.
        ''' </summary>
        Public Sub New(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String)
            MyBase.New
            Me.sharedKey = sharedKey
            Me.UserName = UserName
            Me.Password = Password
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOffice365OrgGuid", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class GetOffice365OrgGuidRequest
        
        ''' <summary>
        ''' The body layout is identical to the name request, and only WrapperName tells the two
        ''' calls apart. Copying one class to make another therefore needs that attribute changed as
        ''' well.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sharedKey As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public UserName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Password As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The positional order is key, user name, password. All three are strings, so a swapped
        ''' call compiles without warning.
        ''' </summary>
        Public Sub New(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String)
            MyBase.New
            Me.sharedKey = sharedKey
            Me.UserName = UserName
            Me.Password = Password
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOffice365OrgDetails", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class GetOffice365OrgDetailsRequest
        
        ''' <summary>
        ''' This is a third request with the same three-field body; the wrapper element is the only
        ''' thing that distinguishes the operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sharedKey As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public UserName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Password As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String)
            MyBase.New
            Me.sharedKey = sharedKey
            Me.UserName = UserName
            Me.Password = Password
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SaveNewLDAPInstanceRequest", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class SaveNewLDAPInstanceRequestRequest
        
        ''' <summary>
        ''' The wire uses the WrapperName value, which ends in a single Request; the class name
        ''' carries an extra suffix that never appears in the message.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sharedKey As String
        
        ''' <summary>
        ''' The field's type is written without the namespace prefix used elsewhere, so it resolves
        ''' through the enclosing namespace. The whole object is written as one nested element, or
        ''' as nil when it is Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public LDAP365InstanceRequestData As LDAP365InstanceRequest
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sharedKey As String, ByVal LDAP365InstanceRequestData As LDAP365InstanceRequest)
            MyBase.New
            Me.sharedKey = sharedKey
            Me.LDAP365InstanceRequestData = LDAP365InstanceRequestData
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="DeleteRequestInLDAP365InstanceQueue", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Partial Public Class DeleteRequestInLDAP365InstanceQueueRequest
        
        ''' <summary>
        ''' The key again comes first at Order 0, and the identifier follows at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sharedKey As String
        
        ''' <summary>
        ''' OrgGuid has no XmlElement attribute, so IsNullable keeps its default of false. Under
        ''' XmlSerializer rules, a Nothing value is then left out of the body entirely rather than
        ''' written as nil. It is a String, not a Guid, so no format check happens on this side.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public OrgGuid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Both parameters are strings, so passing the identifier first and the key second compiles
        ''' but sends each value under the wrong element.
        ''' </summary>
        Public Sub New(ByVal sharedKey As String, ByVal OrgGuid As String)
            MyBase.New
            Me.sharedKey = sharedKey
            Me.OrgGuid = OrgGuid
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class SaveConsoleDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values returned by the asynchronous call in a fixed order. Each typed property
        ''' below reads one slot of this array by index.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception, cancellation flag and caller's user state go to the base class, which
        ''' reports them through Error, Cancelled and UserState. The results array reference is
        ''' stored as given.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The result is read only after the check runs, so a failed or cancelled call surfaces as
        ''' an exception instead of a value.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, and an InvalidOperationException when it was cancelled.
                ' Otherwise it returns and the slot is read.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 is converted with CType. If it holds Nothing the property returns False,
                ' because Nothing converts to a Boolean's default value.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class SaveMetricsDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The layout is the same single slot as the console-data arguments: slot 0 holds the
        ''' Boolean outcome.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Runs before the slot is touched, so when the call was cancelled the results
                ' array is never indexed.
                Me.RaiseExceptionIfNecessary
                ' A slot value that cannot be converted to Boolean makes CType throw an
                ' InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class SaveExchangeOrgDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' A single-slot array whose element 0 is the Boolean outcome of the save.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' The check runs on every read. Reading Result twice on a failed call throws both
                ' times, while a successful call returns the same value each time.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class SaveExchangeOrgData1CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Mirrors the class above field for field: the same one-slot array and the same Boolean
        ''' read.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other Boolean results, a Nothing in slot 0 reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class SaveMigrationBatchDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 carries the Boolean outcome of the batch save.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a boxed True yields True. A value that cannot be converted throws
                ' before the caller sees any result.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class Generic_ReadOperationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Unlike the other classes, this array carries two values: slot 0 holds the key-value data
        ''' array and slot 1 holds the Boolean outcome.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' data reads slot 0 after the same check. For results = {rows, True}, data returns rows
        ''' and Result returns True. Swapping the two indices would make both casts throw an
        ''' InvalidCastException.
        ''' </summary>
        Public ReadOnly Property data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType()
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 0 comes back as Nothing, because casting Nothing to an array
                ' type yields a null reference, so callers must test for it.
                Return CType(Me.results(0),ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType())
            End Get
        End Property
        
        ''' <summary>
        ''' Result reads slot 1, so the array must hold at least two elements. A one-element array
        ''' makes this read throw an IndexOutOfRangeException even though data succeeds.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 1 reads as False, which is the same default the single-slot
                ' classes give.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class Generic_WriteOperationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' A single slot holds the Boolean outcome of the write; there is no data slot, unlike the
        ''' read arguments.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads index 0, not 1: the write operation returns only its flag.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class GetMigrationBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a batch-information object rather than a flag.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As MigrationBatchInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' A slot value of any other type makes the cast throw an InvalidCastException
                ' after the error check has passed.
                Return CType(Me.results(0),MigrationBatchInfo)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class UpdateMigrationBatchStatsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' A single-slot array whose element 0 is the Boolean outcome of the statistics update.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other Boolean results, a Nothing in slot 0 reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class UpdateUserStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the Boolean outcome of the status update.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' A cancelled update throws here, so callers handling the event should check
                ' Cancelled or Error before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class GetBatchesByTargetOrgCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a batch data object for the requested target.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SQLBatchData
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast expects exactly the SQLBatchData type; anything else throws an
                ' InvalidCastException.
                Return CType(Me.results(0),SQLBatchData)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class GetAllMigrationConsolesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the collection object listing the consoles.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SQLMigrationConsoles
            Get
                Me.RaiseExceptionIfNecessary
                ' Callers receive whatever object the array holds, because the cast converts the
                ' reference without building a new object.
                Return CType(Me.results(0),SQLMigrationConsoles)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class GetAllMigrationUsersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a typed data table of users.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The full nested path to the table type is written out. The cast throws if slot 0 holds a
        ''' table of any other class.
        ''' </summary>
        Public ReadOnly Property Result() As StagingMainUI.WsAzure.DsMigrationDB.MigrationUsersDataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),StagingMainUI.WsAzure.DsMigrationDB.MigrationUsersDataTable)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class GetConsoleMessagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds an array of console messages.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As StagingMainUI.WsAzure.ConsoleMessage()
            Get
                Me.RaiseExceptionIfNecessary
                ' Casting an array reference returns the same array instance, so changes a caller
                ' makes to its elements are visible through this object too.
                Return CType(Me.results(0),StagingMainUI.WsAzure.ConsoleMessage())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class GetAllConsolesGUIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a single string rather than a list type.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 0 stays Nothing for a String, unlike the Boolean properties,
                ' where it becomes False.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class ServiceReadyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the Boolean answer to whether the service reports itself ready.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' If the call failed, this throws instead of returning False, so a failure to
                ' reach the service is not read as "not ready".
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class DoSaveLicenseTransferCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the Boolean outcome of saving the license transfer.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other Boolean results, a Nothing in slot 0 reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Partial Class CheckForPendingLicenseRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds an array of pending license-transfer objects.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A Nothing in slot 0 is returned unchanged, so callers must check for Nothing separately
        ''' from an array of length zero.
        ''' </summary>
        Public ReadOnly Property Result() As StagingMainUI.WsAzure.LicenseTransfer()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast requires an array of LicenseTransfer. A single object or an array of
                ' another element type throws an InvalidCastException.
                Return CType(Me.results(0),StagingMainUI.WsAzure.LicenseTransfer())
            End Get
        End Property
    End Class
End Namespace
