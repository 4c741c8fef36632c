' Stand-in for Windows PowerShell (System.Management.Automation): the objects, records and
' exceptions that 018 and 015 read, with the framework's names. Objects that come back from the
' Exchange stand-in are deserialized ones, as over remote PowerShell: a PSCustomObject base with
' note properties and "Deserialized." type names.
Imports System.Collections.ObjectModel
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security

Namespace System.Management.Automation

    Public Structure SwitchParameter
        Private ReadOnly _isPresent As Boolean

        Public Sub New(isPresent As Boolean)
            _isPresent = isPresent
        End Sub

        Public ReadOnly Property IsPresent As Boolean
            Get
                Return _isPresent
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _isPresent.ToString()
        End Function
    End Structure

    Public NotInheritable Class PSCredential
        Private ReadOnly _userName As String
        Private ReadOnly _password As SecureString

        Public Sub New(userName As String, password As SecureString)
            _userName = userName
            _password = password
        End Sub

        Public ReadOnly Property UserName As String
            Get
                Return _userName
            End Get
        End Property

        Public ReadOnly Property Password As SecureString
            Get
                Return _password
            End Get
        End Property

        Public Function GetNetworkCredential() As NetworkCredential
            Dim plain = ""
            If _password IsNot Nothing Then
                Dim p = Marshal.SecureStringToGlobalAllocUnicode(_password)
                Try
                    plain = Marshal.PtrToStringUni(p)
                Finally
                    Marshal.ZeroFreeGlobalAllocUnicode(p)
                End Try
            End If
            Return New NetworkCredential(_userName, plain)
        End Function
    End Class

    ''' <summary>The base object of a deserialized object, whose values are its note properties.</summary>
    Public NotInheritable Class PSCustomObject
        Friend Sub New()
        End Sub
    End Class

    Public MustInherit Class PSMemberInfo
        Public MustOverride ReadOnly Property Name As String
        Public MustOverride Property Value As Object
    End Class

    Public MustInherit Class PSPropertyInfo
        Inherits PSMemberInfo
    End Class

    Public Class PSNoteProperty
        Inherits PSPropertyInfo

        Private ReadOnly _name As String
        Private _value As Object

        Public Sub New(name As String, value As Object)
            _name = name
            _value = value
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Overrides Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
            End Set
        End Property
    End Class

    ''' <summary>A public property of a wrapped .NET object.</summary>
    Friend NotInheritable Class PSAdaptedProperty
        Inherits PSPropertyInfo

        Private ReadOnly _target As Object
        Private ReadOnly _property As Reflection.PropertyInfo

        Public Sub New(target As Object, p As Reflection.PropertyInfo)
            _target = target
            _property = p
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return _property.Name
            End Get
        End Property

        Public Overrides Property Value As Object
            Get
                Return _property.GetValue(_target, Nothing)
            End Get
            Set(value As Object)
                _property.SetValue(_target, value, Nothing)
            End Set
        End Property
    End Class

    Public Class PSMemberInfoCollection(Of T As PSMemberInfo)
        Implements IEnumerable(Of T)

        Private ReadOnly _items As Func(Of IEnumerable(Of T))

        Friend Sub New(items As Func(Of IEnumerable(Of T)))
            _items = items
        End Sub

        Default Public ReadOnly Property Item(name As String) As T
            Get
                Return _items().FirstOrDefault(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class PSObject
        Private ReadOnly _base As Object
        Private ReadOnly _typeNames As New Collection(Of String)
        Private ReadOnly _notes As New List(Of PSPropertyInfo)

        Public Sub New()
            Me.New(New PSCustomObject())
        End Sub

        Public Sub New(obj As Object)
            If obj Is Nothing Then Throw New ArgumentNullException("obj")
            _base = obj
            Dim t = obj.GetType()
            While t IsNot Nothing
                _typeNames.Add(t.FullName)
                t = t.BaseType
            End While
        End Sub

        ''' <summary>An object as it comes back from a remote session: its type names and values.</summary>
        Friend Shared Function Deserialized(typeName As String, values As IEnumerable(Of KeyValuePair(Of String, Object))) As PSObject
            Dim o As New PSObject()
            o._typeNames.Clear()
            o._typeNames.Add("Deserialized." & typeName)
            o._typeNames.Add("Deserialized.System.Object")
            For Each kv In values
                o._notes.Add(New PSNoteProperty(kv.Key, kv.Value))
            Next
            Return o
        End Function

        Public ReadOnly Property BaseObject As Object
            Get
                If TypeOf _base Is PSObject Then Return CType(_base, PSObject).BaseObject
                Return _base
            End Get
        End Property

        Public ReadOnly Property ImmediateBaseObject As Object
            Get
                Return _base
            End Get
        End Property

        Public ReadOnly Property TypeNames As Collection(Of String)
            Get
                Return _typeNames
            End Get
        End Property

        Private Function AllProperties() As IEnumerable(Of PSPropertyInfo)
            If TypeOf _base Is PSCustomObject Then Return _notes
            Return _notes.Concat(_base.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Where(Function(p) p.GetIndexParameters().Length = 0).Select(Function(p) CType(New PSAdaptedProperty(_base, p), PSPropertyInfo)))
        End Function

        Public ReadOnly Property Properties As PSMemberInfoCollection(Of PSPropertyInfo)
            Get
                Return New PSMemberInfoCollection(Of PSPropertyInfo)(AddressOf AllProperties)
            End Get
        End Property

        Public ReadOnly Property Members As PSMemberInfoCollection(Of PSMemberInfo)
            Get
                Return New PSMemberInfoCollection(Of PSMemberInfo)(Function() AllProperties().Cast(Of PSMemberInfo)())
            End Get
        End Property

        Public Overrides Function ToString() As String
            If TypeOf _base Is PSCustomObject Then Return "@{" & String.Join("; ", _notes.Select(Function(n) n.Name & "=" & Convert.ToString(n.Value))) & "}"
            Return _base.ToString()
        End Function
    End Class

    Public Enum ErrorCategory
        NotSpecified = 0
        OpenError = 1
        CloseError = 2
        DeviceError = 3
        DeadlockDetected = 4
        InvalidArgument = 5
        InvalidData = 6
        InvalidOperation = 7
        InvalidResult = 8
        InvalidType = 9
        MetadataError = 10
        NotImplemented = 11
        NotInstalled = 12
        ObjectNotFound = 13
        OperationStopped = 14
        OperationTimeout = 15
        SyntaxError = 16
        ParserError = 17
        PermissionDenied = 18
        ResourceBusy = 19
        ResourceExists = 20
        ResourceUnavailable = 21
        ReadError = 22
        WriteError = 23
        FromStdErr = 24
        SecurityError = 25
        ProtocolError = 26
        ConnectionError = 27
        AuthenticationError = 28
        LimitsExceeded = 29
        QuotaExceeded = 30
        NotEnabled = 31
    End Enum

    Public Class ErrorCategoryInfo
        Private ReadOnly _record As ErrorRecord

        Friend Sub New(record As ErrorRecord)
            _record = record
        End Sub

        Public ReadOnly Property Category As ErrorCategory
            Get
                Return _record.Category
            End Get
        End Property

        Public ReadOnly Property Activity As String
            Get
                Return _record.Activity
            End Get
        End Property

        Public ReadOnly Property Reason As String
            Get
                Return If(_record.Reason, _record.Exception.GetType().Name)
            End Get
        End Property

        Public ReadOnly Property TargetName As String
            Get
                Return Convert.ToString(_record.TargetObject)
            End Get
        End Property

        Public ReadOnly Property TargetType As String
            Get
                Return If(_record.TargetObject Is Nothing, "", _record.TargetObject.GetType().Name)
            End Get
        End Property
    End Class

    Public Class ErrorDetails
        Private ReadOnly _message As String

        Public Sub New(message As String)
            _message = message
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

        Public Property RecommendedAction As String
    End Class

    Public Enum CommandOrigin
        Runspace = 0
        Internal = 1
    End Enum

    ''' <summary>Where a command stood: its name and line in the pipeline that ran it.</summary>
    Public Class InvocationInfo
        Friend Sub New(name As String, line As String, position As Integer, length As Integer)
            InvocationName = name
            Me.Line = line
            PipelinePosition = position
            PipelineLength = length
        End Sub

        Public ReadOnly Property CommandOrigin As CommandOrigin = CommandOrigin.Runspace
        Public ReadOnly Property ExpectingInput As Boolean
        Public ReadOnly Property HistoryId As Long = 1
        Public ReadOnly Property InvocationName As String
        Public ReadOnly Property Line As String
        Public ReadOnly Property OffsetInLine As Integer
        Public ReadOnly Property PipelineLength As Integer
        Public ReadOnly Property PipelinePosition As Integer
        Public ReadOnly Property ScriptLineNumber As Integer = 1
        Public ReadOnly Property ScriptName As String = ""

        Public ReadOnly Property PositionMessage As String
            Get
                Return "At line:1 char:1" & vbCrLf & "+ " & Line
            End Get
        End Property
    End Class

    Public Class ErrorRecord
        Private ReadOnly _exception As Exception
        Private ReadOnly _errorId As String
        Friend ReadOnly Category As ErrorCategory
        Private ReadOnly _targetObject As Object
        Friend Activity As String = ""
        ''' <summary>The name of the exception the remote session raised, where the local one stands for it.</summary>
        Friend Reason As String
        Private _invocationInfo As InvocationInfo

        Public Sub New(exception As Exception, errorId As String, errorCategory As ErrorCategory, targetObject As Object)
            _exception = exception
            _errorId = errorId
            Category = errorCategory
            _targetObject = targetObject
        End Sub

        Friend Sub SetInvocation(info As InvocationInfo)
            _invocationInfo = info
            Activity = info.InvocationName
        End Sub

        Public ReadOnly Property Exception As Exception
            Get
                Return _exception
            End Get
        End Property

        Public ReadOnly Property TargetObject As Object
            Get
                Return _targetObject
            End Get
        End Property

        Public ReadOnly Property CategoryInfo As ErrorCategoryInfo
            Get
                Return New ErrorCategoryInfo(Me)
            End Get
        End Property

        Public Property ErrorDetails As ErrorDetails

        Public ReadOnly Property FullyQualifiedErrorId As String
            Get
                Return _errorId
            End Get
        End Property

        Public ReadOnly Property InvocationInfo As InvocationInfo
            Get
                Return _invocationInfo
            End Get
        End Property

        Public Overrides Function ToString() As String
            If ErrorDetails IsNot Nothing Then Return ErrorDetails.Message
            Return _exception.Message
        End Function
    End Class

    Public Class InformationalRecord
        Private ReadOnly _message As String

        Friend Sub New(message As String)
            _message = message
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _message
        End Function
    End Class

    Public Class WarningRecord
        Inherits InformationalRecord

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    <Serializable>
    Public Class RuntimeException
        Inherits SystemException

        Private _errorRecord As ErrorRecord

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Overridable ReadOnly Property ErrorRecord As ErrorRecord
            Get
                If _errorRecord Is Nothing Then _errorRecord = New ErrorRecord(Me, Me.GetType().Name, ErrorCategory.NotSpecified, Nothing)
                Return _errorRecord
            End Get
        End Property

        Friend Sub SetErrorRecord(record As ErrorRecord)
            _errorRecord = record
        End Sub
    End Class

    ''' <summary>An error raised in a remote session, as the local side receives it.</summary>
    <Serializable>
    Public Class RemoteException
        Inherits RuntimeException

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    <Serializable>
    Public Class SessionStateException
        Inherits RuntimeException

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    <Serializable>
    Public Class InvalidPowerShellStateException
        Inherits SystemException

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PSDataCollection(Of T)
        Inherits Collection(Of T)
    End Class

    Public NotInheritable Class PSDataStreams
        Private ReadOnly _error As New PSDataCollection(Of ErrorRecord)
        Private ReadOnly _warning As New PSDataCollection(Of WarningRecord)

        Friend Sub New()
        End Sub

        Public Property [Error] As PSDataCollection(Of ErrorRecord)
            Get
                Return _error
            End Get
            Set(value As PSDataCollection(Of ErrorRecord))
                _error.Clear()
                For Each e In value
                    _error.Add(e)
                Next
            End Set
        End Property

        Public Property Warning As PSDataCollection(Of WarningRecord)
            Get
                Return _warning
            End Get
            Set(value As PSDataCollection(Of WarningRecord))
                _warning.Clear()
                For Each w In value
                    _warning.Add(w)
                Next
            End Set
        End Property

        Public Sub ClearStreams()
            _error.Clear()
            _warning.Clear()
        End Sub
    End Class

    ''' <summary>A snap-in as Windows PowerShell registers it; 018 keeps a field of this type.</summary>
    Public Class PSSnapInInfo
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>Access to a runspace's variables.</summary>
    Public NotInheritable Class PSVariableIntrinsics
        Private ReadOnly _variables As Dictionary(Of String, Object)

        Friend Sub New(variables As Dictionary(Of String, Object))
            _variables = variables
        End Sub

        Public Function GetValue(name As String) As Object
            Return GetValue(name, Nothing)
        End Function

        Public Function GetValue(name As String, defaultValue As Object) As Object
            Dim v As Object = Nothing
            If _variables.TryGetValue(name, v) Then Return v
            Return defaultValue
        End Function

        Public Sub Remove(name As String)
            _variables.Remove(name)
        End Sub
    End Class

    Public NotInheritable Class SessionStateProxy
        Private ReadOnly _variables As Dictionary(Of String, Object)

        Friend Sub New(variables As Dictionary(Of String, Object))
            _variables = variables
        End Sub

        Public Function GetVariable(name As String) As Object
            Dim v As Object = Nothing
            _variables.TryGetValue(name, v)
            Return v
        End Function

        Public Sub SetVariable(name As String, value As Object)
            _variables(name) = value
        End Sub

        Public ReadOnly Property PSVariable As PSVariableIntrinsics
            Get
                Return New PSVariableIntrinsics(_variables)
            End Get
        End Property
    End Class

End Namespace

Namespace System.Management.Automation.Remoting

    <Serializable>
    Public Class PSRemotingTransportException
        Inherits RuntimeException

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace System.Management.Automation.Host

    ''' <summary>The host a local runspace reports to; the program supplies it.</summary>
    Public MustInherit Class PSHost
        Public MustOverride ReadOnly Property Name As String
        Public MustOverride ReadOnly Property Version As Version
        Public MustOverride ReadOnly Property InstanceId As Guid
        Public MustOverride ReadOnly Property UI As PSHostUserInterface
        Public MustOverride ReadOnly Property CurrentCulture As Globalization.CultureInfo
        Public MustOverride ReadOnly Property CurrentUICulture As Globalization.CultureInfo
        Public MustOverride Sub SetShouldExit(exitCode As Integer)
        Public MustOverride Sub EnterNestedPrompt()
        Public MustOverride Sub ExitNestedPrompt()
        Public MustOverride Sub NotifyBeginApplication()
        Public MustOverride Sub NotifyEndApplication()
    End Class

    Public MustInherit Class PSHostUserInterface
    End Class

End Namespace
