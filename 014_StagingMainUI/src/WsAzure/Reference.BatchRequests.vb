' Defines the message shapes that the WsAzure client sends to a SOAP service, with one request
' class per operation. The wrapper name and namespace on each class name the body element, and the
' Order values fix the sequence of child elements. Every request carries SharedKey as its first
' body member. The two generic operations also carry a Type string and a data array of key/value
' pairs built from the first class. The other requests carry identifiers or status objects.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Namespace WsAzure
    
    ''' <summary>
    ''' One key/value entry in the dictionary-style array that the generic operations send. It is
    ''' anonymous in the Arrays namespace, so it has no type name of its own and takes its element
    ''' name, KeyValueOfstringanyType, from the XmlArrayItem attribute where it is used.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")>  _
    Public Class ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private keyField As String
        
        Private valueField As Object
        
        ''' <summary>
        ''' Raised by both setters on every assignment, even when the new value equals the old one.
        ''' RaiseEvent with no subscribers does nothing, so no null check is needed.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Order 0 makes Key come before Value in the XML. IsNullable writes a Nothing key as an
        ''' xsi:nil element instead of leaving it out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
                Me.RaisePropertyChanged("Key")
            End Set
        End Property
        
        ''' <summary>
        ''' Typed as Object, so the serializer writes the runtime type of the stored value with the
        ''' element. A value whose type the serializer cannot handle makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property Value() As Object
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Both setters call this helper to notify listeners, passing the property name as a
        ''' literal. If a property is renamed, its string must change too, or listeners will watch a
        ''' name that never fires.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for the Generic_ReadOperation call. Its three members have the same names,
    ''' types and order as the write request, so code can build either request from the same inputs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="Generic_ReadOperation", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class Generic_ReadOperationRequest
        
        ''' <summary>
        ''' Order 0 puts the key first inside the wrapper element. IsNullable sends Nothing as a nil
        ''' element, so the element is present even without a value.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public [Type] As String
        
        ''' <summary>
        ''' Nothing sends a nil array element. An empty array sends an empty wrapper. Each entry is
        ''' written as a KeyValueOfstringanyType element in the Arrays namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2),  _
         System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringanyType", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType
        
        ''' <summary>
        ''' Parameterless constructor that serialization uses before it assigns the fields.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The [Type] parameter shadows the field, so Me.Type is needed to reach the field. Without
        ''' Me, the parameter would be assigned to itself.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal [Type] As String, ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.Type = [Type]
            Me.data = data
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for Generic_WriteOperation, with the same members and order as the read
    ''' request. Only the wrapper name that selects the operation differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="Generic_WriteOperation", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class Generic_WriteOperationRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public [Type] As String
        
        ''' <summary>
        ''' Serialized the same way as the read request's data. With Nothing you get a nil element;
        ''' with zero entries you get an empty element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2),  _
         System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringanyType", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SharedKey As String, ByVal [Type] As String, ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.Type = [Type]
            Me.data = data
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetMigrationBatch, which sends the key and a batch identifier.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetMigrationBatch", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetMigrationBatchRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        ''' <summary>
        ''' Unlike SharedKey, this has no IsNullable setting, so a Nothing BatchGuid is left out of
        ''' the message rather than sent as nil.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public BatchGuid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SharedKey As String, ByVal BatchGuid As String)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.BatchGuid = BatchGuid
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for UpdateMigrationBatchStats. It sends key, batch identifier and status in
    ''' that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateMigrationBatchStats", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class UpdateMigrationBatchStatsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public BatchGuid As String
        
        ''' <summary>
        ''' A BatchStatus object set to Nothing is still sent, as a nil element, so the receiver
        ''' sees the member with no value.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public status As BatchStatus
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As BatchStatus)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.BatchGuid = BatchGuid
            Me.status = status
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for UpdateUserStatus, which sends the key followed by one UserStatus object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateUserStatus", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class UpdateUserStatusRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        ''' <summary>
        ''' Order 1 places the user object after the key. Nothing is sent as a nil element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public User As UserStatus
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SharedKey As String, ByVal User As UserStatus)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.User = User
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetBatchesByTargetOrg, which sends the key and a target organization
    ''' identifier.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetBatchesByTargetOrg", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetBatchesByTargetOrgRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public SharedKey As String
        
        ''' <summary>
        ''' Like BatchGuid, this has no IsNullable setting, so a Nothing value drops the element
        ''' from the message.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public TargetOrgGuid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies both arguments into the fields without any checks, so empty or Nothing values
        ''' pass straight through to serialization.
        ''' </summary>
        Public Sub New(ByVal SharedKey As String, ByVal TargetOrgGuid As String)
            MyBase.New
            Me.SharedKey = SharedKey
            Me.TargetOrgGuid = TargetOrgGuid
        End Sub
    End Class
End Namespace
