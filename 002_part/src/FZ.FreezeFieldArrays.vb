' Writes array elements and object fields to a BinaryWriter as a marker-tagged binary stream, and
' each method returns the bytes it added by comparing BaseStream.Position before and after.
' FreezeField is the dispatcher for one field: it reads the value by reflection, turns ignored,
' null, handle, COM and pointer values into a FieldIsEmpty marker, and routes strings, value
' types, Types, typed arrays and other objects to their own writers. Two tables run through every
' call: oref holds objects and arrays already written, so a repeat becomes an index, and sref
' holds type-name strings, so a repeated name is written as an index instead of text. The typed
' array writers add the array to oref before writing its body. A reader must take entries in
' exactly the order and count written here.
Imports System.Reflection
Imports System.Security
Imports System.Security.Cryptography
Imports UI.Compression.Zip
Imports System.IO

Partial Public Class FZ

    ''' <summary>
    ''' Writes one boxed value-type array element and returns the bytes written. The value is framed
    ''' as marker, value and a trailing ElementEnd marker. Primitives, Decimal, DateTime and Guid use
    ''' fixed layouts; any other struct is written field by field as an object instance.
    ''' BaseStream.Position is read, so the stream must be seekable.
    ''' </summary>
    Private Shared Function FreezeArrayElementValueType(e As ValueType, oref As objRefs, sref As strRefs, bw As BinaryWriter, IgnoreUnsupportedTypes As Boolean) As Integer
        Dim ot As Type
        Dim CurrentPos As Long
        ' CurrentPos is the anchor for every return in this method. For example, with an M-byte
        ' marker an Int32 element returns M + 4 + M.
        CurrentPos = bw.BaseStream.Position
        ' The tests run in a fixed order and the first match returns. Each branch uses the
        ' BinaryWriter overload for that exact type, so the reader must call the matching Read
        ' method.
        If TypeOf (e) Is Boolean Then
            bw.Write(GetMarker(Markers.ElementIsBoolean))
            bw.Write(CBool(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        If TypeOf (e) Is Char Then
            bw.Write(GetMarker(Markers.ElementIsChar))
            ' BinaryWriter writes a Char in the writer's encoding, so its size is not fixed; with
            ' UTF-8 a single char takes one to three bytes.
            bw.Write(CChar(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is Byte Then
            bw.Write(GetMarker(Markers.ElementIsByte))
            bw.Write(CByte(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is Int16 Then
            bw.Write(GetMarker(Markers.ElementIsInt16))
            bw.Write(CShort(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is Int32 Then
            bw.Write(GetMarker(Markers.ElementIsInt32))
            bw.Write(CInt(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is Int64 Then
            bw.Write(GetMarker(Markers.ElementIsInt64))
            bw.Write(CLng(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        If TypeOf (e) Is UInt16 Then
            bw.Write(GetMarker(Markers.ElementIsUInt16))
            bw.Write(CUShort(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is UInt32 Then
            bw.Write(GetMarker(Markers.ElementIsUInt32))
            bw.Write(CUInt(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        If TypeOf (e) Is UInt64 Then
            bw.Write(GetMarker(Markers.ElementIsUInt64))
            bw.Write(CULng(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        If TypeOf (e) Is Single Then
            bw.Write(GetMarker(Markers.ElementIsSingle))
            bw.Write(CSng(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is Double Then
            bw.Write(GetMarker(Markers.ElementIsDouble))
            bw.Write(CDbl(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is Decimal Then
            bw.Write(GetMarker(Markers.ElementIsDecimal))
            ' BinaryWriter writes a Decimal as 16 bytes.
            bw.Write(CDec(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        If TypeOf (e) Is DateTime Then
            bw.Write(GetMarker(Markers.ElementIsDate))
            ' Only Ticks is stored, as an 8-byte Int64.
            bw.Write(CDate(e).Ticks)
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If TypeOf (e) Is SByte Then
            bw.Write(GetMarker(Markers.ElementIsSByte))
            bw.Write(CSByte(e))
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        'GUID
        If TypeOf (e) Is Guid Then
            bw.Write(GetMarker(Markers.ElementIsGuid))
            ' Write(Byte()) emits the 16 bytes of ToByteArray with no length prefix, so the reader
            ' must read exactly 16.
            bw.Write(CType(e, Guid).ToByteArray())
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        ' Any struct not matched above is written as an object. The layout is a start marker, then
        ' the type name or a name reference, then a zero byte, then one entry per field, then any
        ' base sections, then the end marker.
        Dim oFields As FieldInfo()
        Dim strObj As String
        Dim iStrIndex As Integer
        Dim classFields As FieldInfo()
        Dim assemblyName As String
        Dim typename As String
        ot = e.[GetType]()
        ' For a plain struct BaseType is System.ValueType, so the base loop below stops at once
        ' and these fields make up the whole instance.
        oFields = ot.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        bw.Write(GetMarker(Markers.ElementObjectStart))
        assemblyName = ""
        ' The name is FullName plus a comma and the assembly's simple name. An assembly named
        ' mscorlib, in any letter case, adds no suffix. For example, type N.S in assembly A gives
        ' "N.S,A".
        If Not ot.Assembly.[GetName]().Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
            assemblyName = "," + ot.Assembly.[GetName]().Name
        End If
        strObj = ot.FullName + assemblyName
        ' A result of -1 means the name is new. It is then written in full and appended to sref,
        ' so a later use in the same stream writes its index. The reader must append names in the
        ' same order to resolve those indexes.
        iStrIndex = GetStrIndex(strObj, sref)

        If iStrIndex = -1 Then
            bw.Write(GetMarker(Markers.ObjectTypeName))
            bw.Write(strObj)
            sref.Add(strObj)
        Else
            'If the object type has already been written, just write a reference to the type
            bw.Write(GetMarker(Markers.ObjectTypeNameRef))
            bw.Write(iStrIndex)
        End If
        ' This zero byte always sits between the type name and the first field entry, so the
        ' reader must consume it.
        bw.Write(CByte(0))
        ' Every field of this level goes to FreezeField, including those marked with
        ' IgnoreAttribute, which there become a FieldIsEmpty entry. In the base sections below,
        ' such fields are left out entirely.
        For Each f As FieldInfo In oFields

            Dim sFieldName As String = f.Name
            ' The boxed struct e is the parent object, so f.GetValue reads the field from the box.
            FreezeField(e, f, ot, oref, sref, bw, IgnoreUnsupportedTypes)
        Next

        Dim tb As Type = ot.BaseType
        ' The loop climbs the inheritance chain and stops at Object, at ValueType, or when there
        ' is no base type.
        While tb IsNot Nothing AndAlso tb IsNot GetType(Object) AndAlso tb IsNot GetType(ValueType)
            classFields = tb.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Fields carrying exactly one IgnoreAttribute are dropped here. A base type with no
            ' fields left writes no BaseTypeStart section at all.
            Dim pubClasses = From baseField In classFields Where baseField.GetCustomAttributes(GetType(IgnoreAttribute), False).Count() <> 1
            If pubClasses.Count <> 0 Then
                bw.Write(GetMarker(Markers.BaseTypeStart))
                ' This is the same mscorlib rule as above, written the other way round: the suffix
                ' is built first and then cleared for mscorlib.
                assemblyName = "," + tb.Assembly.[GetName]().Name
                If tb.Assembly.[GetName]().Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
                    assemblyName = ""
                End If
                typename = tb.FullName + assemblyName
                iStrIndex = GetStrIndex(typename, sref)
                If iStrIndex = -1 Then
                    bw.Write(GetMarker(Markers.ObjectTypeName))
                    bw.Write(typename)
                    sref.Add(typename)
                Else
                    'If the object type has already been written, just write a reference to the type
                    bw.Write(GetMarker(Markers.ObjectTypeNameRef))
                    bw.Write(iStrIndex)
                End If
                ' Base-type fields are passed with tb as the type argument, while the value is
                ' still read from the same box e.
                For Each f As FieldInfo In pubClasses
                    Dim sFieldName As String = f.Name
                    FreezeField(e, f, tb, oref, sref, bw, IgnoreUnsupportedTypes)
                Next
            End If
            tb = tb.BaseType
        End While
        ' ElementObjectEnd closes the instance after all base sections, so the reader must read
        ' sections until it meets this marker.
        bw.Write(GetMarker(Markers.ElementObjectEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function


    ''' <summary>
    ''' Writes a Type element as its type name, using the same mscorlib rule as above. The Type is
    ''' added to oref on first sight, so later occurrences write ElementIsLinkedRef and an Int32
    ''' index instead. Both forms end with an ElementEnd marker, as value elements do.
    ''' </summary>
    Private Shared Function FreezeArrayElementType(e As [Type], oref As objRefs, sref As strRefs, bw As BinaryWriter) As Integer
        Dim assemblyName As String
        Dim typename As String
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        Dim iStrIndex As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        ' GetRefIndex returns -1 for a Type not yet in oref. Such a Type is added here while
        ' iObjIdx stays -1, so the linked branch below runs only for a Type seen on an earlier
        ' call.
        iObjIdx = GetRefIndex(e, oref)
        If iObjIdx = -1 Then
            oref.Add(e)
        End If
        If iObjIdx <> -1 Then

            'This object has already been written, so just write a reference to it.
            bw.Write(GetMarker(Markers.ElementIsLinkedRef))
            ' The linked form is ElementIsLinkedRef, then the Int32 oref index, then ElementEnd.
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.ElementEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If


        assemblyName = ""
        ' The name follows the same mscorlib rule as struct type names, so a Type element and an
        ' object header of the same type share one sref entry.
        If Not e.Assembly.[GetName]().Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
            assemblyName = "," + e.Assembly.[GetName]().Name
        End If

        typename = e.FullName + assemblyName
        ' The first-sight form is ElementIsType, then either ObjectTypeName with the text or
        ' ObjectTypeNameRef with an Int32 sref index, then ElementEnd. The name may already be in
        ' sref from an object header even though the Type itself is new to oref.
        bw.Write(GetMarker(Markers.ElementIsType))

        iStrIndex = GetStrIndex(typename, sref)

        If iStrIndex = -1 Then
            bw.Write(GetMarker(Markers.ObjectTypeName))
            bw.Write(typename)
            sref.Add(typename)
        Else
            'If the object type has already been written, just write a reference to the type
            bw.Write(GetMarker(Markers.ObjectTypeNameRef))
            bw.Write(iStrIndex)
        End If
        bw.Write(GetMarker(Markers.ElementEnd))
        Return bw.BaseStream.Position - CurrentPos

    End Function

    'Freeze a field of an object.
    Private Shared Function FreezeField(parentObj As Object, f As FieldInfo, ot As Type, oref As objRefs, sref As strRefs, bw As BinaryWriter, IgnoreUnsupportedTypes As Boolean) As Integer
        ' Returns the bytes written. A field that is ignored by field or type, null, a handle, a
        ' COM object or a pointer becomes a single FieldIsEmpty marker, so the reader still finds one
        ' entry per field.
        Dim CurrentPos As Long
        Dim iObjIdx As Integer

        ' An IgnoreAttribute on the field itself is checked before GetValue, so an ignored field's
        ' value is never read.
        If f.GetCustomAttributes(GetType(IgnoreAttribute), False).Count() = 1 Then
            bw.Write(GetMarker(Markers.FieldIsEmpty))
            ' 2 is reported as the size of a lone FieldIsEmpty marker. It must stay in step with what
            ' GetMarker writes, since every return here is a byte count.
            Return 2
        End If
        ' The value's runtime type, not f.FieldType, decides the path below. For example, a field
        ' declared As Object that holds an Int32 goes to FreezeFieldValueType.
        Dim o As Object = f.GetValue(parentObj)
        CurrentPos = bw.BaseStream.Position
        If o Is Nothing Then
            bw.Write(GetMarker(Markers.FieldIsEmpty))
            Return 2
        End If
        Dim tf As Type = o.[GetType]()
        'If field type is marked as ignore, then write a FieldIsEmpty marker
        If tf.GetCustomAttributes(GetType(IgnoreAttribute), False).Length = 1 Then
            bw.Write(GetMarker(Markers.FieldIsEmpty))
            Return 2
        End If

        'Don't try to save handle object references 
        If TypeIsAHandleType(tf) Then
            bw.Write(GetMarker(Markers.FieldIsEmpty))
            Return 2
        End If

        'Don't  save COM CCW objects, may be handle object references 
        If tf.IsCOMObject Then
            bw.Write(GetMarker(Markers.FieldIsEmpty))
            Return 2
        End If

        ' IntPtr, UIntPtr and Pointer values are blanked because they hold raw addresses.
        If tf.IsInterface OrElse tf Is GetType(System.IntPtr) OrElse tf Is GetType(UIntPtr) OrElse tf Is GetType(Pointer) Then
            bw.Write(GetMarker(Markers.FieldIsEmpty))
            Return 2
        End If

        'Check for special FieldTypes
        If TypeOf (o) Is String Then
            ' Strings, value types and Types each have their own writer, whose byte count is
            ' returned directly. The specific shapes are tried before the general Array and object
            ' paths.
            Return FreezeFieldString(CStr(o), f, oref, sref, bw)
        End If

        If TypeOf (o) Is ValueType Then
            ' Every boxed struct stops here, so the typed checks further down see only reference
            ' types.
            Return FreezeFieldValueType(CType(o, ValueType), f, oref, sref, bw, IgnoreUnsupportedTypes)
        End If

        If TypeOf (o) Is Type Then
            Return FreezeFieldType(CType(o, Type), f, oref, sref, bw)
        End If

        ' The element-type test requires the element type to be exactly Byte before the byte-array
        ' writer is used. The other integer array checks below follow the same pattern.
        If TypeOf (o) Is Byte() AndAlso tf.GetElementType() Is GetType(Byte) Then
            Return FreezeFieldByteArray(CType(o, Byte()), f, oref, bw)
        End If

        If TypeOf (o) Is String() Then
            Return FreezeFieldStringArray(CType(o, String()), f, oref, sref, bw)
        End If

        If TypeOf (o) Is Boolean() Then
            Return FreezeFieldBooleanArray(CType(o, Boolean()), f, oref, bw)
        End If

        If TypeOf (o) Is Char() Then
            Return FreezeFieldCharArray(CType(o, Char()), f, oref, bw)
        End If

        If TypeOf (o) Is SByte() AndAlso tf.GetElementType() Is GetType(SByte) Then
            Return FreezeFieldSByteArray(CType(o, SByte()), f, oref, bw)
        End If

        If TypeOf (o) Is Int16() AndAlso tf.GetElementType() Is GetType(Int16) Then
            Return FreezeFieldInt16Array(CType(o, Int16()), f, oref, bw)
        End If

        If TypeOf (o) Is Int32() AndAlso tf.GetElementType() Is GetType(Int32) Then
            Return FreezeFieldInt32Array(CType(o, Int32()), f, oref, bw)
        End If

        If TypeOf (o) Is Int64() AndAlso tf.GetElementType() Is GetType(Int64) Then
            Return FreezeFieldInt64Array(CType(o, Int64()), f, oref, bw)
        End If

        If TypeOf (o) Is UInt16() AndAlso tf.GetElementType() Is GetType(UInt16) Then
            Return FreezeFieldUInt16Array(CType(o, UInt16()), f, oref, bw)
        End If

        If TypeOf (o) Is UInt32() AndAlso tf.GetElementType() Is GetType(UInt32) Then
            Return FreezeFieldUInt32Array(CType(o, UInt32()), f, oref, bw)
        End If

        If TypeOf (o) Is UInt64() AndAlso tf.GetElementType() Is GetType(UInt64) Then
            Return FreezeFieldUInt64Array(CType(o, UInt64()), f, oref, bw)
        End If

        If TypeOf (o) Is [Single]() Then
            Return FreezeFieldSingleArray(CType(o, [Single]()), f, oref, bw)
        End If

        If TypeOf (o) Is [Double]() Then
            Return FreezeFieldDoubleArray(CType(o, [Double]()), f, oref, bw)
        End If

        If TypeOf (o) Is [Decimal]() Then
            Return FreezeFieldDecimalArray(CType(o, [Decimal]()), f, oref, bw)
        End If

        If TypeOf (o) Is DateTime() Then
            Return FreezeFieldDateArray(CType(o, DateTime()), f, oref, bw)
        End If

        If TypeOf (o) Is Guid() Then
            Return FreezeFieldGuidArray(CType(o, Guid()), f, oref, bw)
        End If

        If TypeOf (o) Is Type() Then
            ' Type() arrays go to the name-only writer below, so their Type objects are not added
            ' to oref one by one.
            Return FreezeFieldTypeArray(CType(o, Type()), f, oref, sref, bw)
        End If

        If TypeOf (o) Is Array Then
            ' Any array not caught by a typed path goes to FreezeFieldArray, including
            ' multi-dimensional arrays and arrays of structs or objects.
            Return FreezeFieldArray(CType(o, Array), f, oref, sref, bw, IgnoreUnsupportedTypes)
        End If

        If TypeOf (o) Is SecureString Then
            ' SecureString and Uri have their own writers; any other reference type falls through
            ' to the generic object path.
            Return FreezeFieldSecureString(CType(o, SecureString), f, oref, bw)
        End If


        If TypeOf (o) Is Uri Then
            Return FreezeFieldURI(CType(o, Uri), f, oref, bw)
        End If


        ' CurrentPos is taken again just before the object entry because it is also the rewind
        ' point if FreezeObject writes nothing.
        CurrentPos = bw.BaseStream.Position

        iObjIdx = -1
        ' GetRefIndex finds o only if an earlier write added it to oref. In that case the entry is
        ' only FieldIsLinkedRef, the field name, the Int32 index and FieldEnd.
        iObjIdx = GetRefIndex(o, oref)
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If

        If Not (o Is Nothing) Then
            bw.Write(GetMarker(Markers.FieldIsObject))
            bw.Write(f.Name)
            ' A non-zero return from FreezeObject means an object body was written, so
            ' FieldObjectEnd closes the entry. Zero means nothing freezable was written.
            If FreezeObject(o, oref, sref, bw, IgnoreUnsupportedTypes) <> 0 Then
                bw.Write(GetMarker(Markers.FieldObjectEnd))
            Else
                'This type is not freezable, so just write a blank value
                bw.BaseStream.Position = CurrentPos
                ' After the rewind, this FieldIsEmpty marker overwrites the FieldIsObject marker
                ' and field name written above, so the field reads back as empty.
                bw.Write(GetMarker(Markers.FieldIsEmpty))
                Return 2
            End If
        End If

        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' The layout is a FieldIsTypeArray marker, the field name, an Int32 length, one entry per
    ''' element, then FieldEnd. A null element writes ElementIsEmpty, so the number of entries always equals
    ''' the length.
    ''' </summary>
    Private Shared Function FreezeFieldTypeArray(fobj As [Type](), f As FieldInfo, oref As objRefs, sref As strRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        Dim tp As Type
        Dim st As String
        Dim iStrIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        ' The array is added to oref before its elements are written, so another field holding
        ' this same array writes only a FieldIsLinkedRef.
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsTypeArray))
        bw.Write(f.Name)
        ' The Int32 length tells the reader how many entries follow. An empty array writes 0 and
        ' goes straight to FieldEnd.
        bw.Write(fobj.Length)
        ' Unlike FreezeArrayElementType, these entries carry no ElementIsType or ElementEnd
        ' marker, and the Type objects are not added to oref; only their names go through sref.
        For Each tp In fobj
            If tp Is Nothing Then
                bw.Write(GetMarker(Markers.ElementIsEmpty))
            Else
                st = ""
                If Not tp.Assembly.GetName().Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
                    st = "," + tp.Assembly.GetName().Name
                End If
                Dim typename As String = tp.FullName + st
                ' For example, take {GetType(String), Nothing, GetType(String)} where
                ' System.String lives in mscorlib. The first entry writes ObjectTypeName and
                ' "System.String", the second writes ElementIsEmpty, and the third writes
                ' ObjectTypeNameRef with the index GetStrIndex now finds.
                iStrIdx = GetStrIndex(typename, sref)
                If iStrIdx = -1 Then
                    bw.Write(GetMarker(Markers.ObjectTypeName))
                    bw.Write(typename)
                    sref.Add(typename)
                Else
                    bw.Write(GetMarker(Markers.ObjectTypeNameRef))
                    bw.Write(iStrIdx)
                End If
            End If
        Next

        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' This follows the same linked-ref-or-body pattern as FreezeFieldTypeArray, and the array is
    ''' registered in oref before its body. A null array never arrives here, because FreezeField
    ''' writes FieldIsEmpty for Nothing.
    ''' </summary>
    Private Shared Function FreezeFieldGuidArray(fobj As Guid(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsGuidArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Guid In fobj
            ' Each Guid is 16 raw bytes, so n elements take 16n bytes after the Int32 length;
            ' three Guids add 48.
            bw.Write(t.ToByteArray())
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Dates use the linked-ref-or-body layout; each element is stored as its Ticks value.
    ''' </summary>
    Private Shared Function FreezeFieldDateArray(fobj As DateTime(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsDateArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As DateTime In fobj
            ' Each element is an 8-byte Int64, so a two-element array adds 16 data bytes after the
            ' length.
            bw.Write(t.Ticks)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Each Decimal is written as 16 bytes, so n elements add 16n data bytes after the Int32
    ''' length.
    ''' </summary>
    Private Shared Function FreezeFieldDecimalArray(fobj As Decimal(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer

        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsDecimalArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Decimal In fobj
            bw.Write(t)
        Next

        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Doubles are written as 8 bytes each after the Int32 length; for example, 5 elements add 40
    ''' bytes.
    ''' </summary>
    Private Shared Function FreezeFieldDoubleArray(fobj As [Double](), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsDoubleArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Double In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Singles are written as 4 bytes each after the Int32 length, half the size of the Double
    ''' layout above.
    ''' </summary>
    Private Shared Function FreezeFieldSingleArray(fobj As [Single](), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsSingleArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Single In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' UInt64 elements are written as 8 bytes each; a reader must use ReadUInt64 so values above
    ''' Int64.MaxValue keep their meaning.
    ''' </summary>
    Private Shared Function FreezeFieldUInt64Array(fobj As UInt64(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsUInt64Array))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As UInt64 In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' UInt32 elements are written as 4 bytes each after the Int32 length.
    ''' </summary>
    Private Shared Function FreezeFieldUInt32Array(fobj As UInt32(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsUInt32Array))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As UInt32 In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' UInt16 elements are written as 2 bytes each after the Int32 length.
    ''' </summary>
    Private Shared Function FreezeFieldUInt16Array(fobj As UInt16(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsUInt16Array))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As UInt16 In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Int64 elements are written as 8 bytes each after the Int32 length.
    ''' </summary>
    Private Shared Function FreezeFieldInt64Array(fobj As Int64(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsInt64Array))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Int64 In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Worked size for a 3-element array in a field named "xs", with M-byte markers: M for
    ''' FieldIsInt32Array, plus 3 for the length-prefixed name, plus 4 for the length, plus 12 for
    ''' the elements, plus M for FieldEnd, for a total of 2M + 19.
    ''' </summary>
    Private Shared Function FreezeFieldInt32Array(fobj As Int32(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsInt32Array))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Int32 In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

    ''' <summary>
    ''' Int16 elements are written as 2 bytes each, so an empty array still costs both markers, the
    ''' name and the 4-byte length.
    ''' </summary>
    Private Shared Function FreezeFieldInt16Array(fobj As Int16(), f As FieldInfo, oref As objRefs, bw As BinaryWriter) As Integer
        Dim CurrentPos As Long
        Dim iObjIdx As Integer
        CurrentPos = bw.BaseStream.Position
        iObjIdx = -1
        iObjIdx = GetRefIndex(fobj, oref)
        If iObjIdx = -1 Then
            oref.Add(fobj)
        End If
        If iObjIdx <> -1 Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(iObjIdx)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return bw.BaseStream.Position - CurrentPos
        End If
        bw.Write(GetMarker(Markers.FieldIsInt16Array))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each t As Int16 In fobj
            bw.Write(t)
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return bw.BaseStream.Position - CurrentPos
    End Function

End Class
