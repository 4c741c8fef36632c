' Packages the result of a proxied call and names types that the freeze/thaw code may convert
' from. ConvertibleFromAttribute only stores a type's full name. [Return] freezes its value to
' bytes with FZ.Freeze when built, and it also keeps the unfrozen object. Value thaws those bytes
' lazily and may drop them afterwards. The narrowing CType to Byte() rebuilds the bytes if needed
' before freezing the whole [Return]. Value and the operator share _value and _thawedValue under
' _valueLocker.
Imports System.Net
Imports Migration.Helper.Core

Namespace Powershell

    ''' <summary>
    ''' Used to define a convertible type for the exception freeze/thaw implementation.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=False)> Public Class ConvertibleFromAttribute
        Inherits Attribute
        Private ReadOnly _convertFromType As String
        Public Sub New(ByVal ConvertFromType As System.Type)
            ' The Type overload keeps only FullName, so both constructors end up storing a string;
            ' passing Nothing fails on the FullName access.
            Me.New(ConvertFromType.FullName)
        End Sub
        Public Sub New(ByVal ConvertFromType As String)
            MyBase.New()
            _convertFromType = ConvertFromType
        End Sub

        Public ReadOnly Property ConvertFromType As String
            Get
                Return _convertFromType
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Represents the return data from a PsProxy call. Is used to contain the method
    ''' invocation results, the type of the object(s), and the exception information.
    ''' </summary>
    ''' <remarks>Sessionid + OriginalMethodID form a unique identifier.
    ''' A session is a instance of a RemotePsProxy.
    ''' </remarks>
    Public Class [Return]
        Private _valueType As System.Type
        Private _valueCount As Int32
        Private _code As HttpStatusCode
        Private _sent As DateTime
        Private _originalMethodID As Guid
        Private _value As Byte()
        Private _sessionID As System.Guid
        ''' <summary>
        ''' Both Value and the CType operator read and replace _value and _thawedValue, so every
        ''' access to either goes through this lock.
        ''' </summary>
        <Ignore()> Private ReadOnly _valueLocker As New Object()
        <Ignore()> Private _thawedValue As TypelessObject

        Public Sub New(ByVal valueType As System.Type, ByVal code As HttpStatusCode, ByVal originalMethodID As Guid, ByVal sessionID As System.Guid, ByVal value As TypelessObject)
            _valueType = valueType

            _code = code

            ' Now() records local time at construction, not when the bytes are actually sent.
            _sent = Now()

            _originalMethodID = originalMethodID
            _sessionID = sessionID


            ' When value is Nothing, count is never used and _valueCount keeps its default of 0.
            Dim count As Int32 = 0

            If (value IsNot Nothing) Then
                Dim tValue As TypelessObject

                If (TypeOf value Is TypelessObject) Then
                    tValue = value
                Else
                    tValue = TypelessObject.CreateFromObject(value)
                End If

                ' A one-item collection is flattened: only its item is frozen, and ValueType
                ' becomes that item's runtime type with count 1. A three-item collection instead
                ' gives count 3, the whole collection frozen, and the caller's valueType kept.
                If (TypeOf tValue Is ComplexEnumerable) Then
                    '' if the collection is a single object, set that as the value to be serialized.
                    If (DirectCast(value, ComplexEnumerable).Count = 1) Then
                        _value = FZ.Freeze(DirectCast(value, ComplexEnumerable)._values(0), False, Nothing).ToArray
                        _valueType = DirectCast(value, ComplexEnumerable)._values(0).GetType
                        count = 1
                    Else
                        count = DirectCast(tValue, ComplexEnumerable).Count
                        _value = FZ.Freeze(tValue, False, Nothing).ToArray
                    End If
                Else
                    count = 1
                    _value = FZ.Freeze(tValue, False, Nothing).ToArray
                End If

                _valueCount = count
                ' In the one-item case this still holds the whole collection, while _value holds
                ' only the item's bytes.
                _thawedValue = tValue
            Else
                ' With no value, Value returns Nothing and ValueCount stays 0.
                _value = Nothing
            End If
        End Sub

        Public Overrides Function ToString() As String
            Dim ret As New System.Text.StringBuilder()
            ' Reading Me.Value below may thaw the stored bytes as a side effect of building this
            ' text.
            ret.AppendLine("Object of type " & Me.GetType.FullName)
            ret.AppendLine(vbTab & "SessionID = " & Me.SessionID.ToString)
            ret.AppendLine(vbTab & "OriginalMethodID = " & Me.OriginalMethodID.ToString)
            ret.AppendLine(" Sent = " & Me.Sent.ToString)
            ret.AppendLine(vbTab & "Code = " & CType(Me.Code, Object).ToString)
            ret.AppendLine(vbTab & "ValueType = " & If(Me.ValueType Is Nothing, "<NULL>", Me.ValueType.FullName))
            ret.AppendLine(vbTab & "ValueCount = " & Me.ValueCount.ToString)
            If (Me.Value Is Nothing) Then
                ret.AppendLine(vbTab & "Value = <NULL>")
            Else
                ret.AppendLine(vbTab & "Value = " & Me.Value.ToString)
            End If


            Return ret.ToString()
        End Function

        ''' <summary>
        ''' Used to create a new instance after being deserialized.
        ''' </summary>
        Private Sub New()
        End Sub


        Public ReadOnly Property SessionID As System.Guid
            Get
                Return _sessionID
            End Get
        End Property

        Public ReadOnly Property OriginalMethodID As Guid
            Get
                Return _originalMethodID
            End Get
        End Property


        Public ReadOnly Property Sent As System.DateTime
            Get
                Return _sent
            End Get
        End Property

        Public ReadOnly Property Code As HttpStatusCode
            Get
                Return _code
            End Get
        End Property

        ''' <summary>
        ''' Gets the System.Type of the results from the method call.
        ''' </summary>
        ''' <remarks>If this represents a complex enumerable, this is the
        ''' type of the IEnumerable(Of T) where T is the type of items.</remarks>
        Public ReadOnly Property ValueType As System.Type
            Get
                Return _valueType
            End Get
        End Property

        Public ReadOnly Property ValueCount As Int32
            Get
                Return _valueCount
            End Get
        End Property

        Public ReadOnly Property Value As TypelessObject
            Get
                SyncLock _valueLocker
                    ' Thawing happens only on the first read. Later reads return the cached object
                    ' without touching the bytes.
                    If (_thawedValue Is Nothing) Then
                        If (_value Is Nothing) Then
                            Return Nothing
                        Else
                            _thawedValue = FZ.Thaw(_value)
                            ' The bytes are dropped only when the thaw produced an object and
                            ' ValueType is known. If the thaw returns Nothing, _value is kept and
                            ' the next read tries again.
                            If (_thawedValue IsNot Nothing AndAlso Me.ValueType IsNot Nothing) Then
                                _value = Nothing
                            End If

                            Return _thawedValue
                        End If
                    End If

                    Return _thawedValue
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' The operator is narrowing, so callers must convert explicitly. The lock is held across
        ''' both freezes, so Value cannot drop or replace the bytes partway through.
        ''' </summary>
        Public Shared Narrowing Operator CType(ByVal value As [Return]) As Byte()
            SyncLock value._valueLocker
                ' Value may have dropped _value after thawing. Refreezing the cached object first
                ' ensures the serialized [Return] still carries its value bytes.
                If (value._thawedValue IsNot Nothing AndAlso value._value Is Nothing) Then
                    value._value = FZ.Freeze(value._thawedValue, True, Nothing).ToArray
                End If
                Return FZ.Freeze(value, False, Nothing).ToArray
            End SyncLock
        End Operator
    End Class
End Namespace
