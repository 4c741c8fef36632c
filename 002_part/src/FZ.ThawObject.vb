Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class FZ

    Private Class MutexThis : Implements IDisposable
        Private disposedValue As Boolean = False        ' To detect redundant calls
        Private m As System.Threading.Mutex
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        Try
                            m.ReleaseMutex()
                        Catch ex1 As Exception

                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub
        Sub New(ByVal Name As String)
            Try
                Name = Name.Replace(":", "_").Replace("\", "_")
                m = New System.Threading.Mutex(False, Name)
                If m IsNot Nothing Then
                    m.WaitOne()
                End If
            Catch ex As System.Threading.AbandonedMutexException
                'ignore

            End Try
        End Sub

    End Class

    Private Class DebugWL
        Shared mx As New System.Threading.Mutex(False, "GetMarker")

        Public Shared Sub WriteLine(ByVal message As String)
            mx.WaitOne()
            mx.ReleaseMutex()
        End Sub
    End Class
#Region "Thaw"

    Private Class strRefs
        Inherits List(Of String)
        Public Overloads Sub Add(ByVal s As String)
            MyBase.Add(s)
        End Sub
    End Class
    Private Class objRefs
        Inherits List(Of Object)
        Public Overloads Sub Add(ByVal o As Object)
            MyBase.Add(o)
        End Sub
    End Class

    Public Shared Function Thaw(Of T)(ByVal data As System.IO.Stream) As T
        Dim value As Object = Thaw(data)
        If TypeOf value Is T Then
            Return CType(value, T)
        End If
        Return Nothing
    End Function

    Public Shared Function Thaw(ByVal data() As Byte) As Object
        Using ms As New System.IO.MemoryStream(data)
            Return FZ.Thaw(ms)
        End Using
    End Function

    Public Shared Function Thaw(Of T)(ByVal data() As Byte) As T
        Using ms As New System.IO.MemoryStream(data)
            Dim value = Thaw(ms)
            If TypeOf (value) Is T Then
                Return DirectCast(value, T)
            End If
            Return Nothing
        End Using

    End Function

    Private Shared Function ThawObject(ByVal data As System.IO.BinaryReader, ByVal oref As objRefs, ByVal sref As strRefs) As Object
        If data.BaseStream.Length < 6 Then
            Return Nothing
        End If

        Dim marker As Markers = GetMarker(data)
        Select Case marker
            Case Markers.ObjectIsArray
                Dim arrTypeName As String = ""
                Dim arrTypeMarker As Markers = GetMarker(data)
                If arrTypeMarker = Markers.ObjectTypeName Then
                    arrTypeName = data.ReadString
                    sref.Add(arrTypeName)
                ElseIf arrTypeMarker = Markers.ObjectTypeNameRef Then
                    arrTypeName = sref(data.ReadInt32)
                End If
                Dim elementType As System.Type = GetTypeFromTypeString(arrTypeName)
                Dim length As Integer = data.ReadInt32
                Dim arr As System.Array = System.Array.CreateInstance(elementType, length)
                oref.Add(arr)
                For i As Integer = 0 To arr.Length - 1
                    arr(i) = ThawArrayElement(data, oref, sref)
                Next
                Return arr

            Case Markers.ObjectIsURI
                Dim uri As New System.Uri(data.ReadString)
                oref.Add(uri)
                Return uri

            Case Markers.ObjectIsBoolean
                Return data.ReadBoolean

            Case Markers.ObjectIsBooleanArray
                Dim boolArr As Boolean() = CType(System.Array.CreateInstance(GetType(Boolean), data.ReadInt32), Boolean())
                For i As Integer = 0 To boolArr.Length - 1
                    boolArr(i) = data.ReadBoolean
                Next
                oref.Add(boolArr)
                Return boolArr

            Case Markers.ObjectIsByte
                Return data.ReadByte

            Case Markers.ObjectIsByteArray
                Dim byteArr As Byte() = data.ReadBytes(data.ReadInt32)
                oref.Add(byteArr)
                Return byteArr

            Case Markers.ObjectIsChar
                Return data.ReadChar

            Case Markers.ObjectIsCharArray
                Dim charArr As Char() = data.ReadString.ToCharArray
                oref.Add(charArr)
                Return charArr

            Case Markers.ObjectIsDate
                Return New DateTime(data.ReadInt64)

            Case Markers.ObjectIsDateArray
                Dim dateArr As DateTime() = CType(System.Array.CreateInstance(GetType(DateTime), data.ReadInt32), DateTime())
                For i As Integer = 0 To dateArr.Length - 1
                    dateArr(i) = New DateTime(data.ReadInt64)
                Next
                oref.Add(dateArr)
                Return dateArr

            Case Markers.ObjectIsDecimal
                Return data.ReadDecimal

            Case Markers.ObjectIsDecimalArray
                Dim decArr As Decimal() = CType(System.Array.CreateInstance(GetType(Decimal), data.ReadInt32), Decimal())
                For i As Integer = 0 To decArr.Length - 1
                    decArr(i) = data.ReadDecimal
                Next
                oref.Add(decArr)
                Return decArr

            Case Markers.ObjectIsDouble
                Return data.ReadDouble

            Case Markers.ObjectIsDoubleArray
                Dim dblArr As Double() = CType(System.Array.CreateInstance(GetType(Double), data.ReadInt32), Double())
                For i As Integer = 0 To dblArr.Length - 1
                    dblArr(i) = data.ReadDouble
                Next
                oref.Add(dblArr)
                Return dblArr

            Case Markers.ObjectIsGuid
                Return New Guid(data.ReadBytes(16))

            Case Markers.ObjectIsGuidArray
                Dim guidArr As Guid() = CType(System.Array.CreateInstance(GetType(Guid), data.ReadInt32), Guid())
                For i As Integer = 0 To guidArr.Length - 1
                    guidArr(i) = New Guid(data.ReadBytes(16))
                Next
                oref.Add(guidArr)
                Return guidArr

            Case Markers.ObjectIsInt16
                Return data.ReadInt16

            Case Markers.ObjectIsInt16Array
                Dim shortArr As Short() = CType(System.Array.CreateInstance(GetType(Short), data.ReadInt32), Short())
                For i As Integer = 0 To shortArr.Length - 1
                    shortArr(i) = data.ReadInt16
                Next
                oref.Add(shortArr)
                Return shortArr

            Case Markers.ObjectIsInt32
                Return data.ReadInt32

            Case Markers.ObjectIsInt32Array
                Dim intArr As Integer() = CType(System.Array.CreateInstance(GetType(Integer), data.ReadInt32), Integer())
                For i As Integer = 0 To intArr.Length - 1
                    intArr(i) = data.ReadInt32
                Next
                oref.Add(intArr)
                Return intArr

            Case Markers.ObjectIsInt64
                Return data.ReadInt64

            Case Markers.ObjectIsInt64Array
                Dim longArr As Long() = CType(System.Array.CreateInstance(GetType(Long), data.ReadInt32), Long())
                For i As Integer = 0 To longArr.Length - 1
                    longArr(i) = data.ReadInt64
                Next
                oref.Add(longArr)
                Return longArr

            Case Markers.ObjectIsLinkedRef
                Return oref(data.ReadInt32)

            Case Markers.ObjectIsLinkedStr
                Dim linkedStr As String = sref(data.ReadInt32)
                oref.Add(linkedStr)
                Return linkedStr

            Case Markers.ObjectIsSByte
                Return data.ReadSByte

            Case Markers.ObjectIsSByteArray
                Dim sbyteArr As SByte() = CType(System.Array.CreateInstance(GetType(SByte), data.ReadInt32), SByte())
                For i As Integer = 0 To sbyteArr.Length - 1
                    sbyteArr(i) = data.ReadSByte
                Next
                oref.Add(sbyteArr)
                Return sbyteArr

            Case Markers.ObjectIsSecureString
                Dim secured As String = data.ReadString
                Dim key As New Encryption.Data("SecureString")
                Dim sym As Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
                secured = (sym.Decrypt(New Encryption.Data(Encryption.Utils.FromBase64(secured)), key)).ToString
                Dim ss As New System.Security.SecureString
                For Each c As Char In secured
                    ss.AppendChar(c)
                Next
                oref.Add(ss)
                Return ss

            Case Markers.ObjectIsSerialized
                Dim bf As New BinaryFormatter
                Dim deserialized As Object = bf.Deserialize(data.BaseStream)
                If Not TypeOf deserialized Is System.ValueType Then
                    oref.Add(deserialized)
                End If
                Return deserialized

            Case Markers.ObjectIsSingle
                Return data.ReadSingle

            Case Markers.ObjectIsSingleArray
                Dim sngArr As Single() = CType(System.Array.CreateInstance(GetType(Single), data.ReadInt32), Single())
                For i As Integer = 0 To sngArr.Length - 1
                    sngArr(i) = data.ReadSingle
                Next
                oref.Add(sngArr)
                Return sngArr

            Case Markers.ObjectIsString
                Dim str As String = data.ReadString
                oref.Add(str)
                sref.Add(str)
                Return str

            Case Markers.ObjectIsStringArray
                Dim strArr As String() = CType(System.Array.CreateInstance(GetType(String), data.ReadInt32), String())
                oref.Add(strArr)
                For i As Integer = 0 To strArr.Length - 1
                    strArr(i) = CStr(ThawObject(data, oref, sref))
                Next
                Return strArr

            Case Markers.ObjectIsType
                Return System.Type.GetType(data.ReadString)

            Case Markers.ObjectIsTypeArray
                Dim typeArr As System.Type() = CType(System.Array.CreateInstance(GetType(System.Type), data.ReadInt32), System.Type())
                For i As Integer = 0 To typeArr.Length - 1
                    typeArr(i) = System.Type.GetType(data.ReadString)
                Next
                oref.Add(typeArr)
                Return typeArr

            Case Markers.ObjectIsUInt16
                Return data.ReadUInt16

            Case Markers.ObjectIsUInt16Array
                Dim ushortArr As UShort() = CType(System.Array.CreateInstance(GetType(UShort), data.ReadInt32), UShort())
                For i As Integer = 0 To ushortArr.Length - 1
                    ushortArr(i) = data.ReadUInt16
                Next
                oref.Add(ushortArr)
                Return ushortArr

            Case Markers.ObjectIsUInt32
                Return data.ReadUInt32

            Case Markers.ObjectIsUInt32Array
                Dim uintArr As UInteger() = CType(System.Array.CreateInstance(GetType(UInteger), data.ReadInt32), UInteger())
                For i As Integer = 0 To uintArr.Length - 1
                    uintArr(i) = data.ReadUInt32
                Next
                oref.Add(uintArr)
                Return uintArr

            Case Markers.ObjectIsUInt64
                Return data.ReadUInt64

            Case Markers.ObjectIsUInt64Array
                Dim ulongArr As ULong() = CType(System.Array.CreateInstance(GetType(ULong), data.ReadInt32), ULong())
                For i As Integer = 0 To ulongArr.Length - 1
                    ulongArr(i) = data.ReadUInt64
                Next
                oref.Add(ulongArr)
                Return ulongArr

            Case Markers.ObjectIsCultureInfo
                Dim cultureMarker As Markers = GetMarker(data)
                Dim cultureName As String = ""
                If cultureMarker = Markers.CultureInfoName Then
                    cultureName = data.ReadString
                    sref.Add(cultureName)
                ElseIf cultureMarker = Markers.ObjectTypeNameRef Then
                    cultureName = sref(data.ReadInt32)
                End If
                Dim culture As New System.Globalization.CultureInfo(cultureName)
                oref.Add(culture)
                Return culture

            Case Markers.ObjectStart

            Case Else
                Return Nothing
        End Select

        Dim obj As Object = Nothing
        Dim objMarker As Markers = GetMarker(data)
        Dim objTypeName As String = ""
        If objMarker = Markers.ObjectTypeName Then
            objTypeName = data.ReadString
            sref.Add(objTypeName)
        ElseIf objMarker = Markers.ObjectTypeNameRef Then
            objTypeName = sref(data.ReadInt32)
        End If
        Dim ot As System.Type = GetTypeFromTypeString(objTypeName)
        Dim ctorType As ConstructorType = CType(data.ReadByte, ConstructorType)

        Select Case ctorType
            Case ConstructorType.GetUninitializedObject
                obj = FormatterServices.GetUninitializedObject(ot)

            Case ConstructorType.StaticField
                Dim fieldName As String = data.ReadString
                obj = ot.GetField(fieldName, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)

            Case ConstructorType.SingleParameter
                For Each ci As ConstructorInfo In ot.GetConstructors(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                    If ci.GetParameters.Length = 1 AndAlso ReaderTypeNames.Contains(ci.GetParameters(0).ParameterType.Name) Then
                        Dim paramType As System.Type = ci.GetParameters(0).ParameterType
                        Dim emptyField As FieldInfo = paramType.GetField("empty", BindingFlags.IgnoreCase Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        If emptyField IsNot Nothing Then
                            obj = ci.Invoke(New Object() {emptyField.GetValue(Nothing)})
                        ElseIf paramType.IsArray Then
                            obj = ci.Invoke(New Object() {System.Array.CreateInstance(paramType.GetElementType, 0)})
                        Else
                            Dim arg As Object = Activator.CreateInstance(paramType)
                            obj = ci.Invoke(New Object() {arg})
                        End If
                        Exit For
                    End If
                Next

            Case ConstructorType.PublicFactoryProperty
                Dim propName As String = data.ReadString
                obj = ot.GetProperty(propName, BindingFlags.Static Or BindingFlags.Public, Nothing, ot, New System.Type() {}, Nothing).GetValue(Nothing, Nothing)

            Case ConstructorType.PublicFactoryMethod
                Dim methodName As String = data.ReadString
                obj = ot.GetMethod(methodName, BindingFlags.Static Or BindingFlags.Public, Nothing, System.Type.EmptyTypes, Nothing).Invoke(Nothing, Nothing)

            Case ConstructorType.PrivateFactoryProperty
                Dim propName As String = data.ReadString
                obj = ot.GetProperty(propName, BindingFlags.Static Or BindingFlags.NonPublic, Nothing, ot, New System.Type() {}, Nothing).GetValue(Nothing, Nothing)

            Case ConstructorType.PrivateFactoryMethod
                Dim methodName As String = data.ReadString
                obj = ot.GetMethod(methodName, BindingFlags.Static Or BindingFlags.NonPublic, Nothing, System.Type.EmptyTypes, Nothing).Invoke(Nothing, Nothing)

            Case Else
                obj = Activator.CreateInstance(ot, True)
        End Select

        If Not ot.IsValueType Then
            oref.Add(obj)
        End If

        Dim boxedValue As ValueType = TryCast(obj, ValueType)
        marker = GetMarker(data)
        Do While marker <> Markers.ObjectEnd
            If marker = Markers.BaseTypeStart Then
                Dim baseTypeName As String = ""
                Dim baseMarker As Markers = GetMarker(data)
                If baseMarker = Markers.ObjectTypeName Then
                    baseTypeName = data.ReadString
                    sref.Add(baseTypeName)
                ElseIf baseMarker = Markers.ObjectTypeNameRef Then
                    Dim index As Integer = data.ReadInt32
                    baseTypeName = sref(index)
                End If
                ot = GetTypeFromTypeString(baseTypeName)
                marker = GetMarker(data)
            End If
            ThawField(data, oref, sref, obj, ot, boxedValue, marker)
            marker = GetMarker(data)
        Loop
        data.BaseStream.Position -= 2
        Return obj
    End Function

    Private Shared Sub GetFieldSecureString(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object, ByVal oref As objRefs)
        'property/field 
        Dim o As New System.Security.SecureString
        Dim x As String = data.ReadString
        Dim e As New Encryption.Data(x)
        Dim a As Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)

        Dim pf As FieldInfo = ot.GetField(x, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)

        Dim s As String = data.ReadString
        s = (a.Decrypt(New Encryption.Data(Encryption.Utils.FromBase64(s)), e)).ToString
        For Each c As Char In s
            o.AppendChar(c)
        Next

        If ot.IsValueType Then
            Dim instancec As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancec, o)
            obj = instancec
        Else
            pf.SetValue(obj, o)
        End If
        oref.Add(o)
    End Sub
    Private Shared Sub GetFieldByteArray(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object, ByVal oref As objRefs)
        'field 
        Dim f As String = data.ReadString
        Dim pf As FieldInfo = ot.GetField(f, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Dim L As Integer = data.ReadInt32
        Dim arr() As Byte = data.ReadBytes(L)
        oref.Add(arr)
        If ot.IsValueType Then
            Dim instancev As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancev, arr)
            obj = instancev
        Else
            pf.SetValue(obj, arr)
        End If
    End Sub
    Private Shared Sub GetFieldString(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object, ByVal oref As objRefs, ByVal sref As strRefs)
        'field 
        Dim f As String = data.ReadString
        Dim pf As FieldInfo = ot.GetField(f, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)

        Dim s As String = data.ReadString
        sref.Add(s)
        oref.Add(s)

        If ot.IsValueType Then
            Dim instancev As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancev, s)
            obj = instancev

        Else
            pf.SetValue(obj, s)
        End If


    End Sub
    'Old Fixed Objects:
    Private Shared Sub GetFieldValueTypeReadable(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object)
        'property/field 
        Dim f As String = data.ReadString

        Dim t As String = data.ReadString
        Dim value As Object = data.GetType.GetMethod("Read" & t).Invoke(data, Nothing)

        Dim pf As FieldInfo = ot.GetField(f, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)


        If ot.IsValueType Then
            Dim instancev As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancev, value)
            obj = instancev
        Else
            pf.SetValue(obj, value)
        End If
    End Sub
    Private Shared Sub GetFieldLinkedRef(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object, oref As objRefs)
        'value property/field as a reference to an existing type
        Dim f As String = data.ReadString
        Dim pf As FieldInfo = ot.GetField(f, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Dim L As Int32 = data.ReadInt32

        If ot.IsValueType Then
            Dim instancec As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancec, oref(L))
            obj = instancec
        Else
            pf.SetValue(obj, oref(L))
        End If
    End Sub
    Private Shared Sub GetFieldLinkedStr(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object, sref As strRefs)
        'value property/field as a reference to an existing string
        Dim f As String = data.ReadString
        Dim pf As FieldInfo = ot.GetField(f, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Dim L As Int32 = data.ReadInt32
        If ot.IsValueType Then
            Dim instancec As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancec, String.Copy(sref(L)))
            obj = instancec
        Else
            pf.SetValue(obj, String.Copy(sref(L)))
        End If
    End Sub
    Private Shared Sub GetFieldFrozenValue(ByVal data As System.IO.BinaryReader, ByVal ot As System.Type, ByRef obj As Object, oref As objRefs, sref As strRefs)
        'typed value property/field
        Dim f As String = data.ReadString
        Dim pf As FieldInfo = ot.GetField(f, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Dim pos As Int32 = data.ReadInt32
        Dim value As Object = FZ.ThawObject(data, oref, sref)
        If ot.IsValueType Then
            Dim instancev As System.ValueType = obj   ' Cast the Object to a ValueType
            pf.SetValue(instancev, value)
            obj = instancev

        Else
            pf.SetValue(obj, value)
        End If
    End Sub

    'Old Repeating Objects:
    Private Shared Function ThawArrayElementSecureString(ByVal data As System.IO.BinaryReader, ByVal oref As objRefs) As System.Security.SecureString
        Dim oe As New System.Security.SecureString
        Dim e As New Encryption.Data("SecureString")
        Dim a As Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)

        'value property/field as string
        Dim s As String = data.ReadString
        s = (a.Decrypt(New Encryption.Data(Encryption.Utils.FromBase64(s)), e)).ToString
        For Each c As Char In s
            oe.AppendChar(c)
        Next
        oref.Add(oe)

        Return oe
    End Function

    Private Shared Function ThawType(ByVal data As System.IO.BinaryReader, ByVal oref As objRefs) As System.Type
        'Read an Object value for an array element
        Return System.Type.GetType(data.ReadString, False)
    End Function
#End Region

    Public Enum ConstructorType As Byte
        Parameterless = 0
        SingleParameter = 1
        PublicFactoryProperty = 2
        PrivateFactoryProperty = 3
        PublicFactoryMethod = 4
        PrivateFactoryMethod = 5
        StaticField = 6
        GetUninitializedObject = 7
    End Enum
End Class
