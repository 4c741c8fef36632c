Imports System
Imports System.IO
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters

Partial Public Class FZ
    
    Private Shared Function FreezeUInt32Array(ByVal obj As UInt32(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsUInt32Array), UInt16))
            bw.Write(obj.Length)
            Dim val As UInt32
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeUInt16Array(ByVal obj As UInt16(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsUInt16Array), UInt16))
            bw.Write(obj.Length)
            Dim val As UInt16
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeInt64Array(ByVal obj As Int64(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsInt64Array), UInt16))
            bw.Write(obj.Length)
            Dim val As Int64
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeInt32Array(ByVal obj As Int32(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsInt32Array), UInt16))
            bw.Write(obj.Length)
            Dim val As Int32
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeInt16Array(ByVal obj As Int16(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsInt16Array), UInt16))
            bw.Write(obj.Length)
            Dim val As Int16
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeSByteArray(ByVal obj As SByte(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsSByteArray), UInt16))
            bw.Write(obj.Length)
            Dim val As SByte
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeCharArray(ByVal obj As Char(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsCharArray), UInt16))
            bw.Write(New String(obj))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeBooleanArray(ByVal obj As Boolean(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsBooleanArray), UInt16))
            bw.Write(obj.Length)
            Dim val As Boolean
            For Each val In obj
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeStringArray(ByVal obj As String(), ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim idx As Integer = -1
        Dim s1 As Long = bw.BaseStream.Position
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsStringArray), UInt16))
            bw.Write(obj.Length)
            For Each val As String In obj
                If val Is Nothing Then
                    bw.Write(CType(GetMarker(Markers.ObjectIsEmpty), UInt16))
                    Continue For
                End If
                Dim strIdx As Integer = GetStrIndex(val, sref)
                If (strIdx = -1) Then
                    ' this string is new
                    sref.Add(val)
                End If
                idx = GetRefIndex(val, oref)
                If (idx = -1) Then
                    ' this instance is new
                    oref.Add(val)
                End If
                If (idx = -1) Then
                    If (strIdx <> -1) Then
                        bw.Write(CType(GetMarker(Markers.ObjectIsLinkedStr), UInt16))
                        bw.Write(strIdx)
                    Else
                        bw.Write(CType(GetMarker(Markers.ObjectIsString), UInt16))
                        bw.Write(val)
                    End If
                Else
                    bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
                    bw.Write(idx)
                End If
            Next
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - s1),Integer)
    End Function
    
    Private Shared Function FreezeChar(ByVal obj As Object, ByVal bw As BinaryWriter) As Integer
        Dim s1 As Long = bw.BaseStream.Position
        Return CType((bw.BaseStream.Position - s1),Integer)
    End Function
    
    Private Shared Function FreezeDate(ByVal obj As DateTime, ByVal bw As BinaryWriter) As Integer
        Dim s1 As Long = bw.BaseStream.Position
        bw.Write(CType(GetMarker(Markers.ObjectIsDate), UInt16))
        bw.Write(obj.Ticks)
        bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Return CType((bw.BaseStream.Position - s1),Integer)
    End Function
    
    Private Shared Function FreezeGuid(ByVal obj As Guid, ByVal bw As BinaryWriter) As Integer
        Dim s1 As Long = bw.BaseStream.Position
        bw.Write(CType(GetMarker(Markers.ObjectIsGuid), UInt16))
        bw.Write(obj.ToByteArray)
        bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Return CType((bw.BaseStream.Position - s1),Integer)
    End Function
    
    Private Shared Function FreezeByteArray(ByVal obj As Byte(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            Dim tObj As Type = obj.GetType
            bw.Write(CType(GetMarker(Markers.ObjectIsByteArray), UInt16))
            bw.Write(obj.Length)
            bw.Write(obj)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeString(ByVal obj As String, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim idx As Integer = GetStrIndex(obj, sref)
        If (idx = -1) Then
            ' this string is new
            sref.Add(obj)
        End If
        Dim idx2 As Integer = GetRefIndex(obj, oref)
        If (idx2 = -1) Then
            oref.Add(obj)
        End If
        Dim tObj As Type = obj.GetType
        Dim startPos As Integer = CType(bw.BaseStream.Position,Integer)
        If (idx2 = -1) Then
            If (idx <> -1) Then
                bw.Write(CType(GetMarker(Markers.ObjectIsLinkedStr), UInt16))
                bw.Write(idx)
            Else
                bw.Write(CType(GetMarker(Markers.ObjectIsString), UInt16))
                bw.Write(obj)
            End If
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx2)
        End If
        bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeSecureString(ByVal obj As System.Security.SecureString, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        
        Dim startPos As Long = bw.BaseStream.Position
        Dim bstr As IntPtr = Marshal.SecureStringToBSTR(obj)
        Dim unencrypted As String
        Try
            unencrypted = Marshal.PtrToStringUni(bstr)
        Finally
            Marshal.ZeroFreeBSTR(bstr)
        End Try
        Dim sEncryptorKey As Encryption.Data = New Encryption.Data("SecureString")
        Dim sEncryptor As Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
        unencrypted = sEncryptor.Encrypt(New Encryption.Data(unencrypted), sEncryptorKey).ToBase64
        
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsSecureString), UInt16))
            bw.Write(unencrypted)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If

        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeURI(ByVal obj As System.Uri, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsURI), UInt16))
            bw.Write(obj.ToString)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeType(ByVal obj As Type, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
        End If
        Dim s As String = ""
        ' Add the assembly name if the type is not a builtin type
        If (Not obj.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase)) Then
            s = ("," + obj.Assembly.GetName.Name)
        End If
        ' write design-time type
        bw.Write(CType(GetMarker(Markers.ObjectIsType), UInt16))
        bw.Write((obj.FullName + s))
        bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeValueType(ByVal obj As System.ValueType, ByVal oref As objRefs, ByVal sref As strRefs, _
            ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        Dim startPos As Integer = CType(bw.BaseStream.Position,Integer)
        If TypeOf obj Is Boolean Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsBoolean), UInt16))
            bw.Write(CType(obj,Boolean))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Char Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsChar), UInt16))
            bw.Write(CType(obj,Char))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Byte Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsByte), UInt16))
            bw.Write(CType(obj,Byte))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Int16 Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsInt16), UInt16))
            bw.Write(CType(obj,Int16))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Int32 Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsInt32), UInt16))
            bw.Write(CType(obj,Int32))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Int64 Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsInt64), UInt16))
            bw.Write(CType(obj,Int64))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is UInt16 Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsUInt16), UInt16))
            bw.Write(CType(obj,UInt16))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is UInt32 Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsUInt32), UInt16))
            bw.Write(CType(obj,UInt32))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is UInt64 Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsUInt64), UInt16))
            bw.Write(CType(obj,UInt64))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Single Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsSingle), UInt16))
            bw.Write(CType(obj,Single))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Double Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsDouble), UInt16))
            bw.Write(CType(obj,Double))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Decimal Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsDecimal), UInt16))
            bw.Write(CType(obj,Decimal))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is DateTime Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsDate), UInt16))
            bw.Write(CType(obj,DateTime).Ticks)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is SByte Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsSByte), UInt16))
            bw.Write(CType(obj,SByte))
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        ElseIf TypeOf obj Is Guid Then
            
            bw.Write(CType(GetMarker(Markers.ObjectIsGuid), UInt16))
            bw.Write(CType(obj,Guid).ToByteArray())
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
            
        Else
            Dim tObj As Type = obj.GetType
            Dim objFields As FieldInfo() = tObj.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public)

            bw.Write(CType(GetMarker(Markers.ObjectStart), UInt16))
            Dim s As String = ""
            ' Add the assembly name if the type is not a builtin type
            If (Not tObj.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase)) Then
                ' Check for assembly acceptance list
                If _acceptedAssemblies IsNot Nothing Then
                    If Not _acceptedAssemblies.Contains(tObj.Assembly.GetName().Name) Then
                        Throw New UnsupportedAssemblyException("The object type exists in an assembly for which the caller has not loaded.  Only types loaded in the caller's AppDomain are allowed because the 'AllowedAssemblies' option was used.", tObj.Assembly)
                    End If
                End If

                s = ("," + tObj.Assembly.GetName.Name)
            End If
            s = tObj.FullName & s
            Dim idx As Integer = GetStrIndex(s, sref)
            If (idx = -1) Then
                bw.Write(CType(GetMarker(Markers.ObjectTypeName), UInt16))
                bw.Write(s)
                sref.Add(s)
            Else
                bw.Write(CType(GetMarker(Markers.ObjectTypeNameRef), UInt16))
                bw.Write(idx)
            End If
            bw.Write(CType(0,Byte))
            
            Dim fld As FieldInfo
            For Each fld In objFields
                Dim fldName As String = fld.Name
                FreezeField(obj, fld, tObj, oref, sref, bw, IgnoreUnsupportedTypes)
            Next
            
            ' next freeze all the baseclass down till but not inluding the object or value type
            Dim bObj As Type = tObj.BaseType
            
            While (Not (bObj) Is Nothing AndAlso _
                    (bObj IsNot GetType(Object) AndAlso bObj IsNot GetType(System.ValueType)))
                Dim bFields As FieldInfo() = bObj.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public)
                ' to retrieve all the non-public member info.
                
                Dim vFields = From fi In bFields Where (fi.Attributes And FieldAttributes.NotSerialized) <> FieldAttributes.NotSerialized 
                If vFields.Count <> 0 Then
                    bw.Write(CType(GetMarker(Markers.BaseTypeStart), UInt16))
                    Dim s2 As String = ("," + bObj.Assembly.GetName.Name)
                    If bObj.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
                        s2 = ""
                    End If
                    Dim n As String = (bObj.FullName + s2)
                    Dim idx2 As Integer = GetStrIndex(n, sref)
                    If (idx2 = -1) Then
                        ' this string is new
                        bw.Write(CType(GetMarker(Markers.ObjectTypeName), UInt16))
                        bw.Write(n)
                        sref.Add(n)
                    Else
                        bw.Write(CType(GetMarker(Markers.ObjectTypeNameRef), UInt16))
                        bw.Write(idx2)
                    End If
                    Dim fld2 As FieldInfo
                    For Each fld2 In vFields
                        Dim fldName2 As String = fld2.Name
                        FreezeField(obj, fld2, bObj, oref, sref, bw, IgnoreUnsupportedTypes)
                    Next
                End If
                bObj = bObj.BaseType
            End While
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
            Return CType((bw.BaseStream.Position - startPos),Integer)
        End If
    End Function
    
    Private Shared Function FreezeCultureInfo(ByVal obj As System.Globalization.CultureInfo, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        Else
            bw.Write(CType(GetMarker(Markers.ObjectIsCultureInfo), UInt16))
            ' write culture name.
            Dim strIdx As Integer = GetStrIndex(obj.Name, sref)
            If (strIdx = -1) Then
                ' this string is new
                bw.Write(CType(GetMarker(Markers.CultureInfoName), UInt16))
                bw.Write(obj.Name)
                sref.Add(obj.Name)
            Else
                bw.Write(CType(GetMarker(Markers.ObjectTypeNameRef), UInt16))
                bw.Write(strIdx)
            End If
            bw.Write(CType(GetMarker(Markers.ObjectEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeArray(ByVal obj As System.Array, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        Dim tObj As Type = obj.GetType
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(obj, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(obj)
        End If
        bw.Write(CType(GetMarker(Markers.ObjectIsArray), UInt16))
        Dim s As String = tObj.GetElementType.Assembly.GetName.Name
        If s = "mscorlib" Then
            s = ""
        Else
            s = ("," + s)
        End If
        Dim ElementType As String = (tObj.GetElementType.FullName + s)
        Dim idx2 As Integer = GetStrIndex(ElementType, sref)
        If (idx2 = -1) Then
            bw.Write(CType(GetMarker(Markers.ObjectTypeName), UInt16))
            bw.Write(ElementType)
            sref.Add(ElementType)
        Else
            bw.Write(CType(GetMarker(Markers.ObjectTypeNameRef), UInt16))
            bw.Write(idx2)
        End If
        bw.Write(obj.Length)
        Dim e As IEnumerator = obj.GetEnumerator
        While e.MoveNext
            FreezeArrayElement(e.Current, oref, sref, bw, IgnoreUnsupportedTypes)
        End While
        bw.Write(CType(GetMarker(Markers.ElementArrayEnd), UInt16))
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
    Private Shared Function FreezeArrayElementInt32Array(ByVal e As Int32(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim startPos As Long = bw.BaseStream.Position
        Dim idx As Integer = -1
        idx = GetRefIndex(e, oref)
        If (idx = -1) Then
            ' this instance is new
            oref.Add(e)
        End If
        If (idx <> -1) Then
            bw.Write(CType(GetMarker(Markers.ElementIsLinkedRef), UInt16))
            bw.Write(idx)
            bw.Write(CType(GetMarker(Markers.ElementEnd), UInt16))
        Else
            Dim eltObj As Type = e.GetType
            bw.Write(CType(GetMarker(Markers.ElementIsInt32Array), UInt16))
            bw.Write(e.Length)
            Dim val As Int32
            For Each val In e
                bw.Write(val)
            Next
            bw.Write(CType(GetMarker(Markers.ElementEnd), UInt16))
        End If
        Return CType((bw.BaseStream.Position - startPos),Integer)
    End Function
    
End Class
