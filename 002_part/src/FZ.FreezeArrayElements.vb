Imports System.IO
Imports UI.Compression.Zip
Imports Encryption
Imports System.Security.Cryptography
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public Class FZ

    Private Shared Function FreezeArrayElement(ByVal e As Object, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        Dim streamStartposition As Long = bw.BaseStream.Position
        Dim size As Integer
        Dim refIndex As Integer = -1

        If e Is Nothing Then
            bw.Write(CUShort(GetMarker(Markers.ElementIsEmpty)))
            size = 2
        Else
            Dim t As Type = e.GetType

            Dim ignoreAttributes() As Object = t.GetCustomAttributes(GetType(IgnoreAttribute), False)
            If ignoreAttributes.Length = 1 Then
                bw.Write(CUShort(GetMarker(Markers.ElementIsEmpty)))
                size = 2
                Return size
            End If

            If TypeIsAHandleType(t) Then
                bw.Write(CUShort(GetMarker(Markers.ElementIsEmpty)))
                size = 2
                Return size
            End If

            If t.IsCOMObject OrElse t.IsInterface OrElse t Is GetType(IntPtr) OrElse t Is GetType(UIntPtr) Then
                bw.Write(CUShort(GetMarker(Markers.ElementIsEmpty)))
                size = 2
                Return size
            End If

            If TypeOf e Is String Then
                size = FreezeArrayElementString(CStr(e), oref, sref, bw)
                Return size
            End If

            If TypeOf e Is Uri Then
                size = FreezeArrayElementURI(CType(e, Uri), oref, bw)
                Return size
            End If

            If TypeOf e Is Type Then
                size = FreezeArrayElementType(CType(e, Type), oref, sref, bw)
                Return size
            End If

            If TypeOf e Is System.Security.SecureString Then
                size = FreezeArrayElementSecureString(CType(e, System.Security.SecureString), oref, bw)
                Return size
            End If

            If TypeOf e Is ValueType Then
                size = FreezeArrayElementValueType(CType(e, ValueType), oref, sref, bw, IgnoreUnsupportedTypes)
                Return size
            End If

            If TypeOf e Is String() Then
                size = FreezeArrayElementStringArray(CType(e, String()), oref, sref, bw)
                Return size
            End If

            If TypeOf e Is Boolean() Then
                size = FreezeArrayElementBooleanArray(CType(e, Boolean()), oref, bw)
                Return size
            End If

            If TypeOf e Is Char() Then
                size = FreezeArrayElementCharArray(CType(e, Char()), oref, bw)
                Return size
            End If

            If TypeOf e Is Byte() AndAlso t.GetElementType Is GetType(Byte) Then
                size = FreezeArrayElementByteArray(CType(e, Byte()), oref, bw)
                Return size
            End If

            If TypeOf e Is SByte() AndAlso t.GetElementType Is GetType(SByte) Then
                size = FreezeArrayElementSByteArray(CType(e, SByte()), oref, bw)
                Return size
            End If

            If TypeOf e Is Int16() AndAlso t.GetElementType Is GetType(Int16) Then
                size = FreezeArrayElementInt16Array(CType(e, Int16()), oref, bw)
                Return size
            End If

            If TypeOf e Is Int32() AndAlso t.GetElementType Is GetType(Int32) Then
                size = FreezeArrayElementInt32Array(CType(e, Int32()), oref, bw)
                Return size
            End If

            If TypeOf e Is Int64() AndAlso t.GetElementType Is GetType(Int64) Then
                size = FreezeArrayElementInt64Array(CType(e, Int64()), oref, bw)
                Return size
            End If

            If TypeOf e Is UInt16() AndAlso t.GetElementType Is GetType(UInt16) Then
                size = FreezeArrayElementUInt16Array(CType(e, UInt16()), oref, bw)
                Return size
            End If

            If TypeOf e Is UInt32() AndAlso t.GetElementType Is GetType(UInt32) Then
                size = FreezeArrayElementUInt32Array(CType(e, UInt32()), oref, bw)
                Return size
            End If

            If TypeOf e Is UInt64() AndAlso t.GetElementType Is GetType(UInt64) Then
                size = FreezeArrayElementUInt64Array(CType(e, UInt64()), oref, bw)
                Return size
            End If

            If TypeOf e Is Single() Then
                size = FreezeArrayElementSingleArray(CType(e, Single()), oref, bw)
                Return size
            End If

            If TypeOf e Is Double() Then
                size = FreezeArrayElementDoubleArray(CType(e, Double()), oref, bw)
                Return size
            End If

            If TypeOf e Is [Decimal]() Then
                size = FreezeArrayElementDecimalArray(CType(e, [Decimal]()), oref, bw)
                Return size
            End If

            If TypeOf e Is DateTime() Then
                size = FreezeArrayElementDateArray(CType(e, DateTime()), oref, bw)
                Return size
            End If

            If TypeOf e Is Guid() Then
                size = FreezeArrayElementGuidArray(CType(e, Guid()), oref, bw)
                Return size
            End If

            If TypeOf e Is Type() Then
                size = FreezeArrayElementTypeArray(CType(e, Type()), oref, sref, bw)
                Return size
            End If

            If TypeOf e Is Array Then
                size = FreezeArrayElementArray(CType(e, Array), oref, sref, bw, IgnoreUnsupportedTypes)
                Return size
            End If

            Dim savedPosition1 As Long = bw.BaseStream.Position

            refIndex = GetRefIndex(e, oref)
            If refIndex <> -1 Then
                bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
                bw.Write(refIndex)
                bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
                size = CInt(bw.BaseStream.Position - savedPosition1)
            Else


                If Not (e Is Nothing) Then
                    bw.Write(CUShort(GetMarker(Markers.ElementIsObject)))
                    If FreezeObject(e, oref, sref, bw, IgnoreUnsupportedTypes) Then
                        bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
                    Else
                        bw.BaseStream.Position = streamStartposition
                        bw.Write(CUShort(GetMarker(Markers.ElementIsEmpty)))
                        size = 2
                        Return size
                    End If
                End If
                size = CInt(bw.BaseStream.Position - savedPosition1)
            End If
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementTypeArray(ByVal e As Type(), ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If
        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)

        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsTypeArray)))
            bw.Write(e.Length)

            For Each value As Type In e
                If value Is Nothing Then
                    bw.Write("")
                    Continue For
                End If

                Dim assemblyname As String = ""

                If Not value.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
                    assemblyname = "," & value.Assembly.GetName.Name
                End If

                Dim typefullname As String = value.FullName & assemblyname

                bw.Write(typefullname)

            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function


    Private Shared Function FreezeArrayElementGuidArray(ByVal e As Guid(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)

        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsGuidArray)))
            bw.Write(e.Length)

            For Each value As Guid In e
                bw.Write(value.ToByteArray)
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementDateArray(ByVal e As DateTime(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsDateArray)))
            bw.Write(e.Length)

            For Each value As DateTime In e
                bw.Write(value.Ticks)
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementDecimalArray(ByVal e As [Decimal](), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)

        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsDecimalArray)))
            bw.Write(e.Length)

            For Each value As [Decimal] In e
                bw.Write(value)
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)

        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementDoubleArray(ByVal e As Double(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)

        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsDoubleArray)))
            bw.Write(e.Length)

            For Each value As Double In e
                bw.Write(value)
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementSingleArray(ByVal e As Single(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)

        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsSingleArray)))
            bw.Write(e.Length)

            For Each value As Single In e
                bw.Write(value)
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementUInt64Array(ByVal e As UInt64(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else
            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsUInt64Array)))
            bw.Write(e.Length)

            For Each value As UInt64 In e
                bw.Write(value)
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementUInt32Array(ByVal e As UInt32(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim objectSize As Integer
        Dim refIndex As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsUInt32Array)))
            bw.Write(e.Length)

            For Each value As UInteger In e
                bw.Write(value)
            Next

            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        End If
        Return objectSize
    End Function

    Private Shared Function FreezeArrayElementUInt16Array(ByVal e As UInt16(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim size As Integer
        Dim refIndex As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsUInt16Array)))
            bw.Write(e.Length)

            For Each value As UInt16 In e
                bw.Write(value)
            Next

            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementInt64Array(ByVal e As Int64(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim objectSize As Integer
        Dim refIndex As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsInt64Array)))
            bw.Write(e.Length)

            For Each value As Long In e
                bw.Write(value)
            Next

            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        End If
        Return objectSize
    End Function


    Private Shared Function FreezeArrayElementInt16Array(ByVal e As Int16(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsInt16Array)))
            bw.Write(e.Length)

            For Each value As Int16 In e
                bw.Write(value)
            Next

            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function



    Private Shared Function FreezeArrayElementSByteArray(ByVal e As SByte(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim objectSize As Integer
        Dim refIndex As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsSByteArray)))
            bw.Write(e.Length)

            For Each value As SByte In e
                bw.Write(value)
            Next

            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        End If
        Return objectSize
    End Function

    Private Shared Function FreezeArrayElementCharArray(ByVal e As Char(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer

        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim objectSize As Integer
        Dim refIndex As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsCharArray)))

            bw.Write(New String(e)) 'store as string


            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            objectSize = CInt(bw.BaseStream.Position - savedPosition1)
        End If
        Return objectSize
    End Function

    Private Shared Function FreezeArrayElementBooleanArray(ByVal e As Boolean(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim t As Type = e.GetType
            bw.Write(CUShort(GetMarker(Markers.ElementIsBooleanArray)))
            bw.Write(e.Length)

            For Each value As [Boolean] In e
                bw.Write(value)
            Next

            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))

            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementStringArray(ByVal e As String(), ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else
            bw.Write(CUShort(GetMarker(Markers.ElementIsStringArray)))
            bw.Write(e.Length)

            For Each value As String In e
                If value Is Nothing Then
                    bw.Write(CUShort(GetMarker(Markers.ObjectIsEmpty)))
                    Continue For
                End If
                Dim sidx As Integer = GetStrIndex(value, sref)
                If sidx = -1 Then
                    sref.Add(value)
                End If

                refIndex = GetRefIndex(value, oref)
                If refIndex = -1 Then
                    oref.Add(value)
                End If

                If refIndex = -1 Then
                    If sidx <> -1 Then
                        bw.Write(CUShort(GetMarker(Markers.ObjectIsLinkedStr)))
                        bw.Write(sidx)
                    Else
                        bw.Write(CUShort(GetMarker(Markers.ObjectIsString)))
                        bw.Write(value)
                    End If
                Else
                    bw.Write(CUShort(GetMarker(Markers.ObjectIsLinkedRef)))
                    bw.Write(refIndex)
                End If
            Next
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementDate(ByVal e As DateTime, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim size As Integer

        bw.Write(CUShort(GetMarker(Markers.ElementIsDate)))
        bw.Write(e.Ticks)
        size = CInt(bw.BaseStream.Position - savedPosition1)

        Return size
    End Function

    Private Shared Function FreezeArrayElementGuid(ByVal e As Guid, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim size As Integer

        bw.Write(CUShort(GetMarker(Markers.ElementIsGuid)))
        bw.Write(e.ToByteArray)
        size = CInt(bw.BaseStream.Position - savedPosition1)

        Return size
    End Function

    Private Shared Function FreezeArrayElementString(ByVal e As String, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim size As Integer

        Dim sidx As Integer = GetStrIndex(e, sref)
        If sidx = -1 Then
            sref.Add(e)
        End If

        Dim refIndex As Integer
        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex = -1 Then
            If sidx <> -1 Then
                bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedStr)))
                bw.Write(sidx)
                bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
                size = CInt(bw.BaseStream.Position - savedPosition1)
                Return size
            Else
                bw.Write(CUShort(GetMarker(Markers.ElementIsString)))
                bw.Write(e)
                bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
                size = CInt(bw.BaseStream.Position - savedPosition1)
                Return size
            End If
        Else
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
            Return size
        End If
    End Function

    Private Shared Function FreezeArrayElementSecureString(ByVal e As System.Security.SecureString, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim size As Integer
        Dim refIndex As Integer = -1

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim bstr As IntPtr = Marshal.SecureStringToBSTR(e)
            Dim s As String
            Try
                s = Marshal.PtrToStringUni(bstr)
            Finally
                Marshal.ZeroFreeBSTR(bstr)
            End Try

            Dim k As New Encryption.Data("SecureString")
            Dim c As New Encryption.Symmetric(Symmetric.Provider.DES, True)
            s = c.Encrypt(New Encryption.Data(s), k).ToBase64()

            bw.Write(CUShort(GetMarker(Markers.ElementIsSecureString)))
            bw.Write(s)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementURI(ByVal e As Uri, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim size As Integer
        Dim refIndex As Integer = -1

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            Dim s As String = e.ToString
            bw.Write(CUShort(GetMarker(Markers.ElementIsURI)))
            bw.Write(s)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If

        Return size
    End Function

    Private Shared Function FreezeArrayElementByteArray(ByVal e As Byte(), ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim savedPosition1 As Long = bw.BaseStream.Position
        Dim refIndex As Integer
        Dim size As Integer

        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        Else

            bw.Write(CUShort(GetMarker(Markers.ElementIsByteArray)))
            bw.Write(e.Length)
            bw.Write(e)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            size = CInt(bw.BaseStream.Position - savedPosition1)
        End If
        Return size
    End Function

    Private Shared Function FreezeArrayElementArray(ByVal e As Array, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        Dim savedPosition As Long = bw.BaseStream.Position
        Dim objectSize As Integer
        Dim refIndex As Integer = -1
        refIndex = GetRefIndex(e, oref)
        If refIndex = -1 Then
            oref.Add(e)
        End If

        If refIndex <> -1 Then     'ahhhhh?, I've already pickled you! You mad man
            bw.Write(CUShort(GetMarker(Markers.ElementIsLinkedRef)))
            bw.Write(refIndex)
            bw.Write(CUShort(GetMarker(Markers.ElementObjectEnd)))
            objectSize = CInt(bw.BaseStream.Position - savedPosition)
        Else

            'If all elements are bytes, store them as a byte block

            Try
                If Not e Is Nothing Then

                    Dim numbyte As Integer = 0
                    For Each o As Object In e

                        If TypeOf o Is Byte Then
                            numbyte += 1
                        End If

                    Next

                    If numbyte = e.Length Then
                        bw.Write(CUShort(GetMarker(Markers.ElementIsByteArrayInObjectArray)))
                        bw.Write(e.Length)
                        Dim cb(e.Length - 1) As Byte ' Byte()
                        Dim idx As Int32 = 0
                        For idx = 0 To e.Length - 1
                            cb(idx) = CByte(e(idx))
                        Next
                        bw.Write(cb)
                        bw.Write(CUShort(GetMarker(Markers.ElementArrayEnd)))
                    Else
                        bw.Write(CUShort(GetMarker(Markers.ElementIsArray)))
                        FreezeArray(e, oref, sref, bw, IgnoreUnsupportedTypes)
                    End If
                Else
                    bw.Write(CUShort(GetMarker(Markers.ElementIsEmpty)))
                End If
            Catch e1 As Exception
                Throw
            End Try

            objectSize = CInt(bw.BaseStream.Position - savedPosition)
        End If
        Return objectSize
    End Function


End Class
