Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Reflection

Imports Ellerix.CommonClasses.Compression

Partial Public Class FZ
    Private Shared Function FreezeFieldSByteArray(ByVal fobj() As SByte, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsSByteArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each v As SByte In fobj : bw.Write(v) : Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldCharArray(ByVal fobj() As Char, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsCharArray))
        bw.Write(f.Name)
        bw.Write(New String(fobj))
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldBooleanArray(ByVal fobj() As Boolean, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsBooleanArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each v As Boolean In fobj : bw.Write(v) : Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldStringArray(ByVal fobj() As String, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsStringArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        For Each V As String In fobj
            If V Is Nothing Then
                bw.Write(GetMarker(Markers.ElementIsEmpty))
                Continue For
            End If
            Dim six As Integer = GetStrIndex(V, sref) 'need for string values as well!
            If six = -1 Then sref.Add(V)
            rix = GetRefIndex(V, oref) 'look for referenced types
            If rix = -1 Then oref.Add(V)
            If rix = -1 Then
                If (six <> -1) Then
                    bw.Write(GetMarker(Markers.FieldIsLinkedStr))
                    bw.Write(six)
                    Continue For
                End If
                bw.Write(GetMarker(Markers.FieldIsString))
                bw.Write(V)
            Else
                bw.Write(GetMarker(Markers.FieldIsLinkedRef))
                bw.Write(rix)
            End If
        Next
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldDate(ByVal fobj As Date, ByVal f As FieldInfo, ByVal bw As BinaryWriter) As Integer
        Dim p As Long = bw.BaseStream.Position
        bw.Write(GetMarker(Markers.FieldIsDate))
        bw.Write(f.Name)
        bw.Write(fobj.Ticks)
        Return (bw.BaseStream.Position - p)
    End Function
    Private Shared Function FreezeFieldGuid(ByVal fobj As Guid, ByVal f As FieldInfo, ByVal bw As BinaryWriter) As Integer
        Dim p As Long = bw.BaseStream.Position
        bw.Write(GetMarker(Markers.FieldIsGuid))
        bw.Write(f.Name)
        bw.Write(fobj.ToByteArray)
        Return (bw.BaseStream.Position - p)
    End Function
    Private Shared Function FreezeFieldString(ByVal fobj As String, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer 'handle string values
        If (fobj Is Nothing) Then Return 0
        Dim six As Integer = GetStrIndex(fobj, sref) 'need for string values as well!
        If six = -1 Then sref.Add(fobj)
        Dim rix As Integer = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        Dim p As Long = bw.BaseStream.Position
        If (rix = -1) Then
            If six <> -1 Then
                bw.Write(GetMarker(Markers.FieldIsLinkedStr))
                bw.Write(f.Name)
                bw.Write(six)
                bw.Write(GetMarker(Markers.FieldEnd))
                Return (bw.BaseStream.Position - p)
            End If
            bw.Write(GetMarker(Markers.FieldIsString))
            bw.Write(f.Name)
            bw.Write(fobj)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - p)
        Else
            bw.Write(GetMarker(Markers.FieldIsLinkedRef))
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - p)
        End If
    End Function
    Private Shared Function FreezeFieldSecureString(ByVal fobj As SecureString, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim _bstr As IntPtr = Marshal.SecureStringToBSTR(fobj)
        Dim _ss As String
        Try
            _ss = Marshal.PtrToStringUni(_bstr)
        Finally
            Marshal.ZeroFreeBSTR(_bstr)
        End Try
        Dim cdata As New Encryption.Data(f.Name)
        Dim c As New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
        _ss = c.Encrypt(New Encryption.Data(_ss), cdata).ToBase64
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsSecureString))
        bw.Write(f.Name)
        bw.Write(_ss)
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldURI(ByVal fobj As Uri, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsURI))
        bw.Write(f.Name)
        bw.Write(fobj.ToString)
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldValueType(ByVal fobj As System.ValueType, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        Dim _start As Integer = bw.BaseStream.Position
        Dim _tc As TypeCode = TypeCode.Empty
        If (TypeOf fobj Is System.Enum) Then _tc = DirectCast(fobj, System.Enum).GetTypeCode
        Select Case True

            Case TypeOf fobj Is Boolean OrElse _tc = TypeCode.Boolean
                bw.Write(GetMarker(Markers.FieldIsBoolean))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Boolean))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Char
                bw.Write(GetMarker(Markers.FieldIsChar))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Char))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Byte OrElse _tc = TypeCode.Byte
                bw.Write(GetMarker(Markers.FieldIsByte))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Byte))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Short OrElse _tc = TypeCode.Int16
                bw.Write(GetMarker(Markers.FieldIsInt16)) 'Short
                bw.Write(f.Name)
                bw.Write(CType(fobj, Short))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Integer OrElse _tc = TypeCode.Int32
                bw.Write(GetMarker(Markers.FieldIsInt32)) 'Integer
                bw.Write(f.Name)
                bw.Write(CType(fobj, Integer))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Long OrElse _tc = TypeCode.Int64
                bw.Write(GetMarker(Markers.FieldIsInt64))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Long))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is UInt16 OrElse _tc = TypeCode.UInt16
                bw.Write(GetMarker(Markers.FieldIsUInt16))
                bw.Write(f.Name)
                bw.Write(CType(fobj, UInt16))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is UInt32 OrElse _tc = TypeCode.UInt32
                bw.Write(GetMarker(Markers.FieldIsUInt32))
                bw.Write(f.Name)
                bw.Write(CType(fobj, UInt32))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is UInt64 OrElse _tc = TypeCode.UInt64
                bw.Write(GetMarker(Markers.FieldIsUInt64))
                bw.Write(f.Name)
                bw.Write(CType(fobj, UInt64))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Single
                bw.Write(GetMarker(Markers.FieldIsSingle))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Single))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Double
                bw.Write(GetMarker(Markers.FieldIsDouble))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Double))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Decimal
                bw.Write(GetMarker(Markers.FieldIsDecimal))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Decimal))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is Date
                bw.Write(GetMarker(Markers.FieldIsDate))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Date).Ticks)
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is SByte OrElse _tc = TypeCode.SByte
                bw.Write(GetMarker(Markers.FieldIsSByte))
                bw.Write(f.Name)
                bw.Write(CType(fobj, SByte))
                bw.Write(GetMarker(Markers.FieldEnd))
            Case TypeOf fobj Is System.Guid
                bw.Write(GetMarker(Markers.FieldIsGuid))
                bw.Write(f.Name)
                bw.Write(CType(fobj, Guid).ToByteArray)
                bw.Write(GetMarker(Markers.FieldEnd))

            Case Else 'it's a custom structure type or a system type we don't handle yet ¿?
                Dim ftype As Type = fobj.GetType 'dereference the boxed containing type
                Dim _fields() As FieldInfo = ftype.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                bw.Write(GetMarker(Markers.FieldObjectStart)) 'write start structure marker
                bw.Write(f.Name)
                Dim _aname As String = "" : If (Not ftype.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase)) Then _aname = "," & ftype.Assembly.GetName.Name
                Dim tname As String = ftype.FullName & _aname
                Dim six As Integer = GetStrIndex(tname, sref) 'need for string values as well!
                If six = -1 Then
                    bw.Write(GetMarker(Markers.ObjectTypeName))
                    bw.Write(tname)
                    sref.Add(tname)
                Else : bw.Write(GetMarker(Markers.ObjectTypeNameRef)) : bw.Write(six) 'write shared type marker and type name
                End If
                bw.Write(CByte(0)) 'no base type needed
                For Each ff As FieldInfo In _fields 'enumerate all non-reference type members
                    Dim _fdt As String = ff.Name
                    FreezeField(fobj, ff, ftype, oref, sref, bw, IgnoreUnsupportedTypes)
                Next

                Dim _ptype As Type = ftype.BaseType 'value types second level recursion to include base classes
                Do Until _ptype Is Nothing OrElse _ptype Is GetType(Object) OrElse _ptype Is GetType(ValueType)
                    Dim _bfields() As FieldInfo = _ptype.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                    Dim _efields As IEnumerable(Of FieldInfo) = _bfields.Where(Function(ff As FieldInfo) [Enum].GetUnderlyingType(ff.FieldType).BaseType Is GetType(ValueType))
                    If Not _efields.Count = 0 Then
                        bw.Write(GetMarker(Markers.BaseTypeStart)) 'base type marker
                        Dim _baname As String = "," & _ptype.Assembly.GetName.Name : If (_ptype.Assembly.GetName.Name.Equals("mscorlib", System.StringComparison.OrdinalIgnoreCase)) Then _baname = ""
                        Dim btname As String = _ptype.FullName & _baname
                        Dim _six As Integer = GetStrIndex(btname, sref) 'need for string values as well!
                        If _six = -1 Then
                            bw.Write(GetMarker(Markers.ObjectTypeName))
                            bw.Write(btname)
                            sref.Add(btname)
                        Else : bw.Write(GetMarker(Markers.ObjectTypeNameRef)) : bw.Write(_six) 'write shared type marker and type name
                        End If
                        For Each ff As FieldInfo In _efields 'enumerate all non-reference type members
                            Dim _fdt2 As String = ff.Name
                            FreezeField(fobj, ff, _ptype, oref, sref, bw, IgnoreUnsupportedTypes)
                        Next
                    End If
                    _ptype = _ptype.BaseType
                Loop

                bw.Write(GetMarker(Markers.FieldObjectEnd)) 'write end structure marker
        End Select
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldByteArray(ByVal fobj() As Byte, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        bw.Write(GetMarker(Markers.FieldIsByteArray))
        bw.Write(f.Name)
        bw.Write(fobj.Length)
        bw.Write(fobj)
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldArray(ByVal fobj As System.Array, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        If fobj Is Nothing Then Return 0
        bw.Write(GetMarker(Markers.FieldIsArray))
        bw.Write(f.Name)
        FreezeArray(fobj, oref, sref, bw, IgnoreUnsupportedTypes)
        bw.Write(GetMarker(Markers.FieldArrayEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function FreezeFieldType(ByVal fobj As Type, ByVal f As FieldInfo, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        Dim _start As Long = bw.BaseStream.Position
        Dim rix As Integer = -1
        rix = GetRefIndex(fobj, oref) 'look for referenced types
        If rix = -1 Then oref.Add(fobj)
        If (rix <> -1) Then
            bw.Write(GetMarker(Markers.FieldIsLinkedRef)) 'write other reference type marker
            bw.Write(f.Name)
            bw.Write(rix)
            bw.Write(GetMarker(Markers.FieldEnd))
            Return (bw.BaseStream.Position - _start)
        End If
        Dim _aname As String = "" : If (Not fobj.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase)) Then _aname = "," & fobj.Assembly.GetName.Name
        bw.Write(GetMarker(Markers.FieldIsType))
        bw.Write(f.Name)
        Dim tname As String = fobj.FullName & _aname
        Dim six As Integer = GetStrIndex(tname, sref) 'need for string values as well!
        If six = -1 Then
            bw.Write(GetMarker(Markers.ObjectTypeName))
            bw.Write(tname)
            sref.Add(tname)
        Else : bw.Write(GetMarker(Markers.ObjectTypeNameRef)) : bw.Write(six) 'write shared type marker and type name
        End If
        bw.Write(GetMarker(Markers.FieldEnd))
        Return (bw.BaseStream.Position - _start)
    End Function
    Private Shared Function GetRefIndex(ByVal o As Object, ByVal oRef As objRefs) As Integer 'in the depth of objRefs
        Dim Index As Integer = -1
        For Index = 0 To oRef.Count - 1
            If oRef.Item(Index) Is o Then Return Index
        Next
        Return -1
    End Function
    Private Shared Function GetStrIndex(ByVal o As String, ByVal sref As strRefs) As Integer 'in strRefs
        Dim Index As Integer = -1
        For Index = 0 To sref.Count - 1
            If sref.Item(Index) = o Then Return Index
        Next
        Return -1
    End Function
    Private Shared Function TypeIsAHandleType(ByVal T As System.Type) As Boolean 'check for platform handles here
        If T.FullName.EndsWith("Handle") AndAlso T.Assembly.FullName.StartsWith("mscorlib") Then Return True
        Dim _base As Type = T.BaseType
        Do Until _base Is Nothing
            If _base.FullName.EndsWith("Handle") AndAlso _base.Assembly.FullName.StartsWith("mscorlib") Then Return True
            _base = _base.BaseType
        Loop
    End Function
    Private Shared Function GetTypeFromLoadedAssemblies(ByVal tname As String, ByVal aname As String) As Type
        'this code is a lot faster than the one line alternative of: return System.Type.GetType(type_full_name & "," & aname)
        Dim asms = AppDomain.CurrentDomain.GetAssemblies.Where(Function(__) (__.FullName & ",").StartsWith(aname & ",", True, Nothing))
        If asms.Count = 1 Then
            Return asms(0).GetType(tname)
        ElseIf asms.Count > 1 Then
            Dim asm As Assembly = asms.FirstOrDefault(Function(__) Not String.IsNullOrEmpty(__.Location))
            If asm IsNot Nothing Then
                Return asm.GetType(tname)
            Else : Return asms(0).GetType(tname)
            End If
        Else
            AppDomain.CurrentDomain.Load(aname) 'attempt to load assembly
            Return System.Type.GetType(tname & "," & aname)     'get type from full assembly qualified name
        End If
    End Function
    Public Shared Function Thaw(ByVal data As Stream) As Object
        Dim oref As New objRefs, sref As New strRefs
        Try
            Dim ics() As Byte = New Byte(11) {}
            data.Read(ics, 0, 12)
            If Not Text.Encoding.Default.GetString(ics) = "UNCOMPRESSED" Then
                data.Position = 0 'not uncompressed => 7z compressed or via STREAMS ¿?
                Return ThawObject(New IO.BinaryReader(SevenZipHelper.Decompress(data)), oref, sref)
            Else
                Return ThawObject(New IO.BinaryReader(data), oref, sref)
            End If
        Finally
            oref.Clear() : oref = Nothing
        End Try
    End Function
    Private Shared Function GetTypeFromTypeString(ByVal type As String) As Type
        Dim _fnwas As String = type
        Dim _assy As String = "mscorlib" 'assume system assembly if not found from regex which returns null if not found
        Dim _m As Match = Regex.Match(type, ",\s*[^\\/:*?""<>|](?:.(?!\]))+$", RegexOptions.Compiled) 'find assembly name(if any after ,)
        If _m.Success Then
            _assy = _m.Value.Trim(","c, " "c).Trim(" "c)
            _fnwas = type.Substring(0, _m.Index)
        End If
        Return GetTypeFromLoadedAssemblies(_fnwas, _assy)
    End Function
End Class
