Namespace Powershell


    ''' <summary>
    ''' Represents the result of an enumeration of items derived from one or more exceptions.
    ''' </summary>
    <Serializable()> _
    Public Class MultipleErrorsException
        Inherits Exception

        ''' <summary>
        ''' An array of the exceptions which occured; one or more errors.
        ''' </summary>
        Public ReadOnly Exceptions As Exception()


        Private Sub New()
        End Sub

        ''' <summary>
        ''' Needed so the exception can be rebuilt when it is deserialized, including its inner exceptions.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.Exceptions = DirectCast(info.GetValue("Exceptions", GetType(Exception())), Exception())
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Exceptions", Me.Exceptions, GetType(Exception()))
        End Sub

        ''' <summary>
        ''' Copies the sequence into an array, so later changes to the source are not seen here. A
        ''' Nothing sequence throws from ToArray.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Exceptions As IEnumerable(Of Exception))
            MyBase.New(message)
            Me.Exceptions = Exceptions.ToArray()
        End Sub

        ''' <summary>
        ''' Starts with Message rather than the base ToString, so this exception's own stack trace
        ''' is left out. Each inner exception follows with its full text and a blank line.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(MyBase.Message)
            ' The private constructor leaves Exceptions as Nothing, so the loop has to be guarded.
            If (Me.Exceptions IsNot Nothing) Then
                For Each ex As Exception In Me.Exceptions
                    sb.AppendLine(ex.ToString)
                    sb.AppendLine()
                Next
            End If

            Return sb.ToString()
        End Function

    End Class

    ''' <summary>
    ''' Represents errors which occured on the client, which are not specific to powershell objects.
    ''' Such as authentication errors, invalid connection strings, etc.
    ''' </summary>
    ''' <remarks>Instances of this exception can usually be handled by using the exception message directly,
    ''' such as by presenting it to a user.</remarks>
    <Serializable()> _
    Public Class ProxyException
        Inherits Exception
        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Needed so the exception can be rebuilt when it is deserialized, for example across an
        ''' AppDomain or remoting boundary.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Represents a standard powershell error.
    ''' </summary>
    <Serializable()> _
    Public Class PowerShellException
        Inherits Exception
        Private ReadOnly _activity As String
        Private ReadOnly _category As String
        Private ReadOnly _reason As String
        Private ReadOnly _target As String
        Private ReadOnly _targetType As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Every detail is stored exactly as given and may be Nothing. Note the argument order:
        ''' Activity, Category, Reason, Target, TargetType.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Activity As String, ByVal Category As String, ByVal Reason As String, ByVal Target As String, ByVal TargetType As String)
            MyBase.New(message)
            _targetType = TargetType
            _target = Target
            _reason = Reason
            _category = Category
            _activity = Activity
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            _activity = info.GetString("Activity")
            _category = info.GetString("Category")
            _reason = info.GetString("Reason")
            _target = info.GetString("Target")
            _targetType = info.GetString("TargetType")
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Activity", _activity)
            info.AddValue("Category", _category)
            info.AddValue("Reason", _reason)
            info.AddValue("Target", _target)
            info.AddValue("TargetType", _targetType)
        End Sub

        Public ReadOnly Property Activity As String
            Get
                Return _activity
            End Get
        End Property

        Public ReadOnly Property Category As String
            Get
                Return _category
            End Get
        End Property

        Public ReadOnly Property Reason As String
            Get
                Return _reason
            End Get
        End Property

        Public ReadOnly Property Target As String
            Get
                Return _target
            End Get
        End Property

        Public ReadOnly Property TargetType As String
            Get
                Return _targetType
            End Get
        End Property
    End Class

End Namespace
