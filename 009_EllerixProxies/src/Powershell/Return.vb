' Holds a reply tied to a session and an originating method ID, with an HTTP status code, a send
' time and a payload. The payload is kept as a byte array from FZ.Freeze, alongside an optional
' cached TypelessObject. The Value getter rebuilds the cached object from the bytes on first read
' through FZ.Thaw. The narrowing conversion to Byte() restores the bytes if they were dropped,
' then passes the whole instance to FZ.Freeze. Both paths lock on the same object, so a thaw and a
' freeze never interleave on one instance.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Net

Namespace Powershell
    Public Class [Return]

        Private _valueType As Type
        ''' <summary>
        ''' Stays 0 when the constructor receives no value; otherwise it holds the element count, or
        ''' 1 for a single value.
        ''' </summary>
        Private _valueCount As Integer
        Private _code As HttpStatusCode
        Private _sent As DateTime
        Private _originalMethodID As Guid
        Private _value As Byte()
        Private _sessionID As Guid

        <Ignore()>
        Private ReadOnly _valueLocker As Object = New Object()

        <Ignore()>
        Private _thawedValue As TypelessObject

        Public Sub New(valueType As Type, code As HttpStatusCode, originalMethodID As Guid, sessionID As Guid, value As TypelessObject)

            _valueType = valueType
            _code = code
            _sent = DateTime.Now
            _originalMethodID = originalMethodID
            _sessionID = sessionID
            Dim count As Integer = 0

            If value IsNot Nothing Then
                Dim v As TypelessObject
                If TypeOf (value) Is TypelessObject Then
                    v = value
                Else
                    v = TypelessObject.CreateFromObject(value)
                End If
                ' A one-element ComplexEnumerable is unwrapped, and the single element's bytes and
                ' runtime type replace the collection. For example, a collection holding one
                ' Integer yields ValueType Integer and ValueCount 1.
                If TypeOf (v) Is ComplexEnumerable Then
                    If CType(value, ComplexEnumerable).Count = 1 Then
                        _value = FZ.Freeze(CType(value, ComplexEnumerable)._values(0), False, Nothing).ToArray
                        _valueType = CType(value, ComplexEnumerable)._values(0).GetType
                        count = 1
                        ' Clearing v leaves no cached object, so the first Value read thaws the
                        ' element's bytes.
                        v = Nothing
                    Else
                        ' For a collection of 3 elements, ValueCount is 3, ValueType stays as
                        ' passed in, and the collection itself is cached.
                        count = CType(v, ComplexEnumerable).Count
                        _value = FZ.Freeze(v, False, Nothing).ToArray
                    End If
                Else
                    count = 1
                    _value = FZ.Freeze(v, False, Nothing).ToArray
                End If
                _valueCount = count
                _thawedValue = v
            Else
                ' A Nothing value leaves ValueCount at 0, and Value then returns Nothing.
                _value = Nothing
            End If
        End Sub

        Private Sub New()
            'EMPTY
        End Sub

        Public Overrides Function ToString() As String
            Dim sb As StringBuilder = New StringBuilder
            sb.AppendLine("Object of type " & Me.GetType.FullName)
            sb.AppendLine(vbTab & "SessionID = " & Me.SessionID.ToString)
            sb.AppendLine(vbTab & "OriginalMethodID = " & Me.OriginalMethodID.ToString)
            sb.AppendLine(" Sent = " & Me.Sent.ToString)
            sb.AppendLine(vbTab & "Code = " & Me.Code.ToString)
            sb.AppendLine(vbTab & "ValueType = " & If(Me.ValueType Is Nothing, "<NULL>", Me.ValueType.FullName))
            sb.AppendLine(vbTab & "ValueCount = " & Me.ValueCount.ToString)
            ' Reading Value here may thaw the bytes and fill the cache as a side effect.
            If Me.Value Is Nothing Then
                sb.AppendLine(vbTab & "Value = <NULL>")
            Else
                sb.AppendLine(vbTab & "Value = " & Me.Value.ToString)
            End If
            Return sb.ToString
        End Function

        Public ReadOnly Property SessionID() As Guid
            Get
                Return _sessionID
            End Get
        End Property

        Public ReadOnly Property OriginalMethodID As Guid
            Get
                Return _originalMethodID
            End Get

        End Property

        Public ReadOnly Property Sent As DateTime
            Get
                Return _sent
            End Get

        End Property

        Public ReadOnly Property Code As HttpStatusCode
            Get
                Return _code
            End Get
        End Property

        Public ReadOnly Property ValueType As Type
            Get
                Return _valueType
            End Get
        End Property


        Public ReadOnly Property ValueCount As Integer
            Get
                Return _valueCount
            End Get
        End Property

        Public ReadOnly Property Value As TypelessObject
            Get

                ' Serializes the lazy thaw so that concurrent readers thaw at most once. It shares
                ' its lock object with the Byte() conversion.
                SyncLock _valueLocker

                    If _thawedValue Is Nothing Then
                        If _value Is Nothing Then
                            Return Nothing
                        Else
                            _thawedValue = FZ.Thaw(_value)

                            ' The bytes are dropped only when a thawed object exists and ValueType
                            ' is known; otherwise both the bytes and the object stay held.
                            If _thawedValue IsNot Nothing AndAlso ValueType IsNot Nothing Then
                                _value = Nothing
                            End If

                        End If
                    End If
                End SyncLock

                Return _thawedValue
            End Get

        End Property

        ''' <summary>
        ''' Produces the frozen form of the entire instance, with its payload bytes in place.
        ''' </summary>
        Public Shared Narrowing Operator CType(value As [Return]) As Byte()
            SyncLock value._valueLocker
                ' If Value earlier discarded the bytes, they are rebuilt from the cached object,
                ' here with the second Freeze argument True. This ensures the frozen instance
                ' carries its payload.
                If value._thawedValue IsNot Nothing AndAlso value._value Is Nothing Then
                    value._value = FZ.Freeze(value._thawedValue, True, Nothing).ToArray
                End If

                Return FZ.Freeze(value, False, Nothing).ToArray
            End SyncLock
        End Operator

    End Class
End Namespace
