Imports UI.Compression.Zip
Imports UI.Compression
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Text
Imports Encryption
Imports UI.Compression.Lib

''' <summary>
''' <c>FZ</c> is a collection of Compression and Encryption Routines.
''' </summary>
Partial Public Class FZ
#Region "Frizzle Functionality"
    Private Shared Function ThawArrayElement(ByVal data As System.IO.BinaryReader, ByVal oref As objRefs, _
                                             ByVal sref As strRefs) As Object
        'get element type 
        Dim marker As Markers = GetMarker(data)
        Dim failed As Boolean = False
        Try
            Select Case marker
                Case Markers.ElementIsEmpty
                    data.BaseStream.Position -= 2
                    data.BaseStream.Write(BitConverter.GetBytes(CUShort(Markers.ElementEnd)), 0, 2)
                    data.BaseStream.Position -= 2
                    Return Nothing
                Case Markers.ElementIsArray
                    GetMarker(data)
                    Dim typeString As String = ""
                    marker = GetMarker(data)
                    If marker = Markers.ObjectTypeName Then
                        typeString = data.ReadString
                        sref.Add(typeString)
                    ElseIf marker = Markers.ObjectTypeNameRef Then
                        typeString = sref(data.ReadInt32)
                    End If
                    Dim arr As Array = Array.CreateInstance(GetTypeFromTypeString(typeString), data.ReadInt32)
                    oref.Add(arr)
                    For i As Integer = 0 To arr.Length - 1
                        arr(i) = ThawArrayElement(data, oref, sref)
                    Next
                    Return arr
                Case Markers.ElementIsBoolean
                    Return data.ReadBoolean
                Case Markers.ElementIsBooleanArray
                    Dim ba As Boolean() = DirectCast(Array.CreateInstance(GetType(Boolean), data.ReadInt32), Boolean())
                    For i As Integer = 0 To ba.Length - 1
                        ba(i) = data.ReadBoolean
                    Next
                    oref.Add(ba)
                    Return ba
                Case Markers.ElementIsURI
                    Dim u As System.Uri = New Uri(data.ReadString)
                    oref.Add(u)
                    Return u
                Case Markers.ElementIsByte
                    Return data.ReadByte
                Case Markers.ElementIsByteArrayInObjectArray
                    Dim b() As Byte = data.ReadBytes(data.ReadInt32)
                    Dim ba As Array = Array.CreateInstance(GetType(Object), b.Length)
                    For i As Integer = 0 To b.Length - 1
                        ba(i) = b(i)
                    Next
                    oref.Add(ba)
                    Return ba
                Case Markers.ElementIsByteArray
                    Dim b() As Byte = data.ReadBytes(data.ReadInt32)
                    oref.Add(b)
                    Return b
                Case Markers.ElementIsChar
                    Return data.ReadChar
                Case Markers.ElementIsCharArray
                    Dim c() As Char = data.ReadString.ToCharArray
                    oref.Add(c)
                    Return c
                Case Markers.ElementIsDate
                    Return New Date(data.ReadInt64)
                Case Markers.ElementIsDateArray
                    Dim da As Date() = DirectCast(Array.CreateInstance(GetType(Date), data.ReadInt32), Date())
                    For i As Integer = 0 To da.Length - 1
                        da(i) = New Date(data.ReadInt64)
                    Next
                    oref.Add(da)
                    Return da
                Case Markers.ElementIsDecimal
                    Return data.ReadDecimal
                Case Markers.ElementIsDecimalArray
                    Dim da As Decimal() = DirectCast(Array.CreateInstance(GetType(Decimal), data.ReadInt32), Decimal())
                    For i As Integer = 0 To da.Length - 1
                        da(i) = data.ReadDecimal
                    Next
                    oref.Add(da)
                    Return da
                Case Markers.ElementIsDouble
                    Return data.ReadDouble
                Case Markers.ElementIsDoubleArray
                    Dim da As Double() = DirectCast(Array.CreateInstance(GetType(Double), data.ReadInt32), Double())
                    For i As Integer = 0 To da.Length - 1
                        da(i) = data.ReadDouble
                    Next
                    oref.Add(da)
                    Return da
                Case Markers.ElementIsGuid
                    Return New Guid(data.ReadBytes(16))
                Case Markers.ElementIsGuidArray
                    Dim ga As Guid() = DirectCast(Array.CreateInstance(GetType(Guid), data.ReadInt32), Guid())
                    For i As Integer = 0 To ga.Length - 1
                        ga(i) = New Guid(data.ReadBytes(16))
                    Next
                    oref.Add(ga)
                    Return ga
                Case Markers.ElementIsInt16
                    Return data.ReadInt16
                Case Markers.ElementIsInt16Array
                    Dim ia As Int16() = DirectCast(Array.CreateInstance(GetType(Int16), data.ReadInt32), Int16())
                    For i As Integer = 0 To ia.Length - 1
                        ia(i) = data.ReadInt16
                    Next
                    oref.Add(ia)
                    Return ia
                Case Markers.ElementIsInt32
                    Return data.ReadInt32
                Case Markers.ElementIsInt32Array
                    Dim ia As Int32() = DirectCast(Array.CreateInstance(GetType(Int32), data.ReadInt32), Int32())
                    For i As Integer = 0 To ia.Length - 1
                        ia(i) = data.ReadInt32
                    Next
                    oref.Add(ia)
                    Return ia
                Case Markers.ElementIsInt64
                    Return data.ReadInt64
                Case Markers.ElementIsInt64Array
                    Dim ia As Int64() = DirectCast(Array.CreateInstance(GetType(Int64), data.ReadInt32), Int64())
                    For i As Integer = 0 To ia.Length - 1
                        ia(i) = data.ReadInt64
                    Next
                    oref.Add(ia)
                    Return ia
                Case Markers.ElementIsLinkedRef
                    Dim index As Integer = data.ReadInt32
                    Return oref(index)
                Case Markers.ElementIsLinkedStr
                    Dim index As Integer = data.ReadInt32
                    oref.Add(sref(index))
                    Return System.String.Copy(sref(index))
                Case Markers.ElementIsObject
                    Try
                        Dim l As Long = data.BaseStream.Position
                        Dim o = ThawObject(data, oref, sref)
                        Dim i As Markers = GetMarker(data)
                        If i <> Markers.ObjectEnd Then
                            Throw New ObjectEndExpectedException
                        End If
                        Return o
                    Catch ex As Exception
                        Debugger.Break()
                        Throw
                    End Try
                Case Markers.ElementIsSByte
                    Return data.ReadSByte
                Case Markers.ElementIsSByteArray
                    Dim sb As SByte() = DirectCast(Array.CreateInstance(GetType(SByte), data.ReadInt32), SByte())
                    For i As Integer = 0 To sb.Length - 1
                        sb(i) = data.ReadSByte
                    Next
                    oref.Add(sb)
                    Return sb
                Case Markers.ElementIsSecureString
                    Dim _txt As String = data.ReadString
                    Dim key As New Encryption.Data("SecureString")
                    Dim s As New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
                    _txt = s.Decrypt(New Encryption.Data(Encryption.Utils.FromBase64(_txt)), key).ToString
                    Dim d As New System.Security.SecureString
                    For Each c As Char In _txt
                        d.AppendChar(c)
                    Next
                    oref.Add(d)
                    Return d
                Case Markers.ElementIsSerialized
                    Dim bf As New BinaryFormatter
                    Dim o As Object = bf.Deserialize(data.BaseStream)
                    If Not TypeOf (o) Is ValueType Then
                        oref.Add(o)
                    End If
                    Return o
                Case Markers.ElementIsSingle
                    Return data.ReadSingle
                Case Markers.ElementIsSingleArray
                    Dim ba As Single() = DirectCast(Array.CreateInstance(GetType(Single), data.ReadInt32), Single())
                    For i As Integer = 0 To ba.Length - 1
                        ba(i) = data.ReadSingle
                    Next
                    oref.Add(ba)
                    Return ba
                Case Markers.ElementIsString
                    Dim _s As String = data.ReadString
                    oref.Add(_s)
                    sref.Add(_s)
                    Return _s
                Case Markers.ElementIsStringArray
                    Dim arr As String() = DirectCast(Array.CreateInstance(GetType(String), data.ReadInt32), String())
                    oref.Add(arr)
                    For i As Integer = 0 To arr.Length - 1
                        arr(i) = CStr(ThawObject(data, oref, sref))
                    Next
                    Return arr
                Case Markers.ElementIsType
                    Dim typeName As String
                    If GetMarker(data) = Markers.ObjectTypeName Then
                        typeName = data.ReadString
                        sref.Add(typeName)
                    Else
                        typeName = sref(data.ReadInt32)
                    End If
                    Dim elementType As Type = GetTypeFromTypeString(typeName)
                    oref.Add(elementType)
                    Return elementType
                Case Markers.ElementIsTypeArray
                    Dim arr As Type() = DirectCast(Array.CreateInstance(GetType(Type), data.ReadInt32), Type())
                    Dim s As String
                    For i As Integer = 0 To arr.Length - 1
                        s = data.ReadString
                        If s <> "" Then
                            arr(i) = Type.GetType(s)
                        End If
                    Next
                    oref.Add(arr)
                    Return arr
                Case Markers.ElementIsUInt16
                    Return data.ReadUInt16
                Case Markers.ElementIsUInt16Array
                    Dim ba As UInt16() = DirectCast(Array.CreateInstance(GetType(UInt16), data.ReadInt32), UInt16())
                    For i As Integer = 0 To ba.Length - 1
                        ba(i) = data.ReadUInt16
                    Next
                    oref.Add(ba)
                    Return ba
                Case Markers.ElementIsUInt32
                    Return data.ReadUInt32
                Case Markers.ElementIsUInt32Array
                    Dim ba As UInt32() = DirectCast(Array.CreateInstance(GetType(UInt32), data.ReadInt32), UInt32())
                    For i As Integer = 0 To ba.Length - 1
                        ba(i) = data.ReadUInt32
                    Next
                    oref.Add(ba)
                    Return ba
                Case Markers.ElementIsUInt64
                    Return data.ReadUInt64
                Case Markers.ElementIsUInt64Array
                    Dim ba As UInt64() = DirectCast(Array.CreateInstance(GetType(UInt64), data.ReadInt32), UInt64())
                    For i As Integer = 0 To ba.Length - 1
                        ba(i) = data.ReadUInt64
                    Next
                    oref.Add(ba)
                    Return ba
                Case Markers.ElementObjectStart
                    Return ThawArrayElementStart(data, oref, sref)
                Case Markers.ElementObjectEnd
                Case Markers.ElementArrayEnd
                Case Markers.ElementEnd
                Case Markers.ElementIsException
            End Select
        Catch
            failed = True
            Throw
        Finally
            If Not failed Then
                marker = GetMarker(data)
                If marker <> Markers.ElementEnd AndAlso marker <> Markers.ElementObjectEnd _
                AndAlso marker <> Markers.ElementArrayEnd Then
                    Throw New EndOfArrayElementException(marker.ToString)
                End If
            End If
        End Try
    End Function
#End Region
End Class
