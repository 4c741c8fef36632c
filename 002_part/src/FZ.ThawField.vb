Imports System.IO
Imports FZ.Markers

Partial Public Class FZ

#Region " Thaw Routines "
#Region " Field and element routines "

    Private Shared Sub ThawField(ByVal data As BinaryReader, ByVal oref As objRefs, _
                                 ByVal sref As strRefs, _
                                 ByVal fObj As Object, ByVal fObjType As Type, _
                                 ByRef val As ValueType, ByRef vt As Markers)

        Dim fldName As String
        Dim fObjFld As Reflection.FieldInfo

        Select Case vt
            Case FieldObjectStart, _
                 FieldIsArray, FieldIsBoolean, FieldIsBooleanArray, FieldIsByte, _
                 FieldIsByteArray, FieldIsChar, FieldIsCharArray, FieldIsDate, _
                 FieldIsDateArray, FieldIsDecimal, FieldIsDecimalArray, FieldIsDouble, _
                 FieldIsDoubleArray, FieldIsGuid, FieldIsGuidArray, FieldIsInt16, _
                 FieldIsInt16Array, FieldIsInt32, FieldIsInt32Array, FieldIsInt64, _
                 FieldIsInt64Array, FieldIsLinkedRef, FieldIsLinkedStr, FieldIsObject, _
                 FieldIsSByte, FieldIsSByteArray, FieldIsSecureString, FieldIsSingle, _
                 FieldIsSingleArray, FieldIsString, FieldIsStringArray, FieldIsType, _
                 FieldIsTypeArray, FieldIsUInt16, FieldIsUInt16Array, FieldIsUInt32, _
                 FieldIsUInt32Array, FieldIsUInt64, FieldIsUInt64Array, FieldIsURI

                ' Read field name 
                fldName = data.ReadString

                ' Get fldInfo
                fObjFld = fObjType.GetField(fldName, Reflection.BindingFlags.Instance Or _
                                                     Reflection.BindingFlags.Public Or _
                                                     Reflection.BindingFlags.NonPublic)
                If AppDomain.CurrentDomain.GetData("DbgThawField") = True Then
                End If

            Case FieldEnd, FieldIsException, FieldIsEmpty, FieldIsSerialized, _
                 FieldArrayEnd, FieldObjectEnd
                Return

            Case Else : Return
        End Select

        Select Case vt

            Case FieldIsArray
                Dim arr As Object = ThawObject(data, oref, sref)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsBoolean
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadBoolean)
                Else
                    fObjFld.SetValue(fObj, data.ReadBoolean)
                End If

            Case FieldIsBooleanArray
                Dim arr(data.ReadInt32 - 1) As Boolean
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadBoolean
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsByte
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadByte)
                Else
                    fObjFld.SetValue(fObj, data.ReadByte)
                End If

            Case FieldIsByteArray
                Dim arrSz As Integer
                Dim arr() As Byte

                arrSz = data.ReadInt32
                arr = data.ReadBytes(arrSz)
                oref.Add(arr)

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsChar
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadChar)
                Else
                    fObjFld.SetValue(fObj, data.ReadChar)
                End If

            Case FieldIsCharArray
                Dim arr() As Char = data.ReadString.ToCharArray
                oref.Add(arr)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsDate
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, New Date(data.ReadInt64))
                Else
                    fObjFld.SetValue(fObj, New Date(data.ReadInt64))
                End If

            Case FieldIsDateArray
                Dim arr(data.ReadInt32 - 1) As Date
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = New Date(data.ReadInt64)
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsDecimal
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadDecimal)
                Else
                    fObjFld.SetValue(fObj, data.ReadDecimal)
                End If

            Case FieldIsDecimalArray
                Dim arr(data.ReadInt32 - 1) As Decimal
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadDecimal
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsDouble
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadDouble)
                Else
                    fObjFld.SetValue(fObj, data.ReadDouble)
                End If

            Case FieldIsDoubleArray
                Dim arr(data.ReadInt32 - 1) As Double
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadDouble
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsGuid
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, New Guid(data.ReadBytes(16)))
                Else
                    fObjFld.SetValue(fObj, New Guid(data.ReadBytes(16)))
                End If

            Case FieldIsGuidArray
                Dim arr(data.ReadInt32 - 1) As Guid
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = New Guid(data.ReadBytes(16))
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsInt16
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadInt16)
                Else
                    fObjFld.SetValue(fObj, data.ReadInt16)
                End If

            Case FieldIsInt16Array
                Dim arr(data.ReadInt32 - 1) As Short
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadInt16
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsInt32
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadInt32)
                Else
                    fObjFld.SetValue(fObj, data.ReadInt32)
                End If

            Case FieldIsInt32Array
                Dim arr(data.ReadInt32 - 1) As Integer
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadInt32
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsInt64
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadInt64)
                Else
                    fObjFld.SetValue(fObj, data.ReadInt64)
                End If

            Case FieldIsInt64Array
                Dim arr(data.ReadInt32 - 1) As Long
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadInt64
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsLinkedRef
                Dim refID As Integer
                refID = data.ReadInt32
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, oref.Item(refID))
                Else
                    fObjFld.SetValue(fObj, oref.Item(refID))
                End If

            Case FieldIsLinkedStr
                Dim refID As Integer
                refID = data.ReadInt32
                oref.Add(sref.Item(refID))
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, String.Copy(sref.Item(refID)))
                Else
                    fObjFld.SetValue(fObj, String.Copy(sref.Item(refID)))
                End If

            Case FieldIsObject
                Dim obj As Object = ThawObject(data, oref, sref)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, obj)
                Else
                    fObjFld.SetValue(fObj, obj)
                End If
                vt = GetMarker(data)

            Case FieldIsSByte
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadSByte)
                Else
                    fObjFld.SetValue(fObj, data.ReadSByte)
                End If

            Case FieldIsSByteArray
                Dim arr(data.ReadInt32 - 1) As SByte
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadSByte
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsURI
                Dim fldUri As New Uri(data.ReadString)
                oref.Add(fldUri)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, fldUri)
                Else
                    fObjFld.SetValue(fObj, fldUri)
                End If

            Case FieldIsSecureString
                Dim str As String = data.ReadString
                Dim xd As New Encryption.Data(fldName)
                Dim xs As New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
                str = xs.Decrypt(New Encryption.Data(Encryption.Utils.FromBase64(str)), xd).ToString
                Dim ss As New Security.SecureString

                For Each c As Char In str
                    ss.AppendChar(c)
                Next

                oref.Add(ss)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, ss)
                Else
                    fObjFld.SetValue(fObj, ss)
                End If

            Case FieldIsSingle
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadSingle)
                Else
                    fObjFld.SetValue(fObj, data.ReadSingle)
                End If

            Case FieldIsSingleArray
                Dim arr(data.ReadInt32 - 1) As Single
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadSingle
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsString
                Dim str As String = data.ReadString
                oref.Add(str)
                sref.Add(str)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, str)
                Else
                    fObjFld.SetValue(fObj, str)
                End If

            Case FieldIsStringArray
                Dim arr(data.ReadInt32 - 1) As String
                Dim j As Integer

                oref.Add(arr)
                For j = 0 To arr.Length - 1
                    Select Case GetMarker(data)
                        Case ElementIsEmpty

                        Case FieldIsLinkedStr
                            arr(j) = sref.Item(data.ReadInt32)
                            oref.Add(arr(j))

                        Case FieldIsLinkedRef
                            arr(j) = CStr(oref.Item(data.ReadInt32))

                        Case FieldIsString
                            arr(j) = data.ReadString
                            oref.Add(arr(j))
                            sref.Add(arr(j))
                    End Select
                Next

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsType
                Dim typeName As String = ""
                Dim mk As Markers = GetMarker(data)
                If mk = ObjectTypeName Then
                    typeName = data.ReadString
                    sref.Add(typeName)
                ElseIf mk = ObjectTypeNameRef Then
                    typeName = sref.Item(data.ReadInt32)
                End If

                Try
                    Dim typ As Type = GetTypeFromTypeString(typeName)
                    oref.Add(typ)
                    If fObjType.IsValueType Then
                        fObjFld.SetValue(val, typ)
                    Else
                        fObjFld.SetValue(fObj, typ)
                    End If
                Catch e As Exception

                End Try

            Case FieldIsTypeArray
                Dim arr(data.ReadInt32 - 1) As Type
                Dim j As Integer
                Dim typeName As String
                Dim mk As Markers

                For j = 0 To arr.Length - 1
                    typeName = ""
                    mk = GetMarker(data)
                    If mk = ObjectTypeName Then
                        typeName = data.ReadString
                        sref.Add(typeName)
                    ElseIf mk = ObjectTypeNameRef Then
                        typeName = sref.Item(data.ReadInt32)
                    ElseIf mk = ElementIsEmpty Then
                        Continue For
                    End If
                    arr(j) = GetTypeFromTypeString(typeName)
                Next
                oref.Add(arr)
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsUInt16
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadUInt16)
                Else
                    fObjFld.SetValue(fObj, data.ReadUInt16)
                End If

            Case FieldIsUInt16Array
                Dim arr(data.ReadInt32 - 1) As UInt16
                Dim j As Integer

                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadUInt16
                Next
                oref.Add(arr)

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsUInt32
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadUInt32)
                Else
                    fObjFld.SetValue(fObj, data.ReadUInt32)
                End If

            Case FieldIsUInt32Array
                Dim arr(data.ReadInt32 - 1) As UInt32
                Dim j As Integer

                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadUInt32
                Next
                oref.Add(arr)

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldIsUInt64
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, data.ReadUInt64)
                Else
                    fObjFld.SetValue(fObj, data.ReadUInt64)
                End If

            Case FieldIsUInt64Array
                Dim arr(data.ReadInt32 - 1) As UInt64
                Dim j As Integer

                For j = 0 To arr.Length - 1
                    arr(j) = data.ReadUInt64
                Next
                oref.Add(arr)

                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, arr)
                Else
                    fObjFld.SetValue(fObj, arr)
                End If

            Case FieldObjectStart
                Dim typeName As String = ""
                Dim mk As Markers = GetMarker(data)
                If mk = ObjectTypeName Then
                    typeName = data.ReadString
                    sref.Add(typeName)
                ElseIf mk = ObjectTypeNameRef Then
                    typeName = sref.Item(data.ReadInt32)
                End If
                Dim objType As Type = GetTypeFromTypeString(typeName)
                Dim serialized As Boolean = data.ReadBoolean
                Dim obj As Object = Activator.CreateInstance(objType, True)
                Dim valObj As ValueType = Nothing
                If Not (objType.IsValueType) Then
                    oref.Add(obj)
                Else
                    valObj = CType(obj, ValueType)
                End If
                vt = GetMarker(data)
                While vt <> FieldObjectEnd
                    ThawField(data, oref, sref, obj, objType, valObj, vt)
                    vt = GetMarker(data)
                End While
                If fObjType.IsValueType Then
                    fObjFld.SetValue(val, obj)
                Else
                    fObjFld.SetValue(fObj, obj)
                End If
        End Select
    End Sub

    Private Shared Function ThawArrayElementStart(ByVal data As BinaryReader, _
                                                  ByVal oref As objRefs, ByVal sref As strRefs) As Object
        Dim ot As Markers
        Dim typeName As String = ""
        Dim elmtType As Type
        Dim serialized As Boolean
        Dim valObj As ValueType
        Dim elmt As Object

        ot = GetMarker(data)
        If ot = ObjectTypeName Then
            typeName = data.ReadString
            sref.Add(typeName)
        ElseIf ot = ObjectTypeNameRef Then
            typeName = sref.Item(data.ReadInt32)
        End If

        elmtType = GetTypeFromTypeString(typeName)
        serialized = data.ReadByte
        elmt = Activator.CreateInstance(elmtType, True)
        valObj = Nothing
        If Not (elmtType.IsValueType) Then
            oref.Add(elmt)
        Else
            valObj = CType(elmt, ValueType)
        End If

        ot = GetMarker(data)
        While ot <> ElementEnd AndAlso ot <> ElementObjectEnd
            ThawField(data, oref, sref, elmt, elmtType, valObj, ot)
            ot = GetMarker(data)
        End While
        data.BaseStream.Position -= 2      ' backstep 2 bytes 
        If elmtType.IsValueType Then
            Return valObj
        Else
            Return elmt
        End If
    End Function

#End Region
#End Region

End Class
