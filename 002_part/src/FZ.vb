Imports System.Globalization
Imports System.IO, System.Text.RegularExpressions
Imports System.Reflection
Imports System.Security

Partial Public Class FZ

#Region "Fields"

    ''' <summary>
    ''' Holds the suffix of each BinaryReader Read* method: ReadInt32 gives "Int32" and ReadString
    ''' gives "String". A plain "Read" is skipped by the length test. These suffixes pick
    ''' single-argument constructors whose argument type BinaryReader has a method for.
    ''' </summary>
    Private Shared ReadOnly ReaderTypeNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Shared field initializers run before this body, so CoreAssemblies already exists here
    ''' although it is declared below.
    ''' </summary>
    Shared Sub New()
        For Each m As MethodInfo In GetType(BinaryReader).GetMethods
            If m.Name.StartsWith("Read") AndAlso m.Name.Length > 4 Then
                ReaderTypeNames.Add(m.Name.Substring(4))
            End If
        Next
        ' Entries are simple assembly names and match case-insensitively.
        CoreAssemblies.Add("mscorlib")
        CoreAssemblies.Add("system.core")
        CoreAssemblies.Add("system.data")
        CoreAssemblies.Add("system.xml")
        CoreAssemblies.Add("system")
    End Sub

    Public Shared ReadOnly CoreAssemblies As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

#End Region
#Region "Serialize"
    ''' The set of assemblies the caller was able to load and that we should be allowed to load.
    <ThreadStatic()> Private Shared _acceptedAssemblies As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' Locking object.
    Private Shared ReadOnly _getMarkerLocker As New Object


    ''' <summary>
    ''' Types that should always be ignored from serialization.  Modifying this list
    ''' allows you to specify any arbitrary type that you always want to be ignored during
    ''' serialization.
    ''' </summary>
    Public Shared IgnoredTypes As New HashSet(Of Type)

    ''' <summary>
    ''' Fully qualified type names that should always be ignored from serialization.
    ''' Modifying this list allows you to specify any arbitrary type that you always want
    ''' to be ignored during serialization, based on their name.
    ''' </summary>
    Public Shared IgnoredTypeNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Regular Expressions that, if matched with a full type name would cause the type to be ignored for serialization.
    ''' Modifying this list allows you to specify any arbitrary type that you always want
    ''' to be ignored during serialization, based on their name.
    ''' </summary>
    Public Shared IgnoredTypeNamePatterns As New HashSet(Of Regex)

    ''' <summary>
    ''' Field names that should always be ignored from serialization. Modifying this
    ''' list allows you to specify any arbitrary field that you always want
    ''' to be ignored during serialization.
    ''' </summary>
    Public Shared IgnoredFieldNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Regular Expressions that, if matched with a field name would cause the field to be ignored for serialization.
    ''' Modifying this list allows you to specify any arbitrary field that you always want
    ''' to be ignored during serialization, based on their name.
    ''' </summary>
    Public Shared IgnoredFieldNamePatterns As New HashSet(Of Regex)

#End Region

#Region "Serialization"

    ''' Handles the serialization of an object.
    ''' <param name="obj">The object being serialized.</param>
    ''' <param name="Compress">Whether the output is compressed.</param>
    ''' <param name="AcceptedAssemblies">The assemblies whose types may be serialized, or Nothing to accept all.</param>
    ''' <returns>A memory stream holding the serialized data.</returns>
    Public Shared Function Freeze(ByVal obj As Object,
                                  Optional ByVal Compress As Boolean = True,
                                  Optional ByVal AcceptedAssemblies As HashSet(Of String) = Nothing) As MemoryStream
        ' Prepare the reference objects.
        Dim orefs As New objRefs()
        Dim srefs As New strRefs()
        ' Create a new output(memory) stream. 
        Dim writer As New BinaryWriter(New MemoryStream)
        ' The accepted set is per thread, so concurrent Freeze calls on other threads keep their
        ' own. Nothing, the default, accepts every assembly. Names are simple assembly names,
        ' compared with the comparer of the set passed in, not the case-insensitive one of the
        ' initializer.
        _acceptedAssemblies = AcceptedAssemblies
        ' Freeze this object.
        FreezeObject(obj, orefs, srefs, writer, False)
        ' Mark the end of the stream.
        Dim endMarker As Guid = Guid.NewGuid()
        ' A fresh random 16-byte Guid ends every stream, so freezing the same graph twice gives
        ' different bytes.
        writer.Write(endMarker.ToByteArray())
        ' Reset the stream pointer.
        writer.BaseStream.Position = 0
        Dim rtnMs As MemoryStream
        If Compress Then
            ' The writer was rewound above so compression reads from the first byte. The cast
            ' requires the helper to return a MemoryStream.
            rtnMs = DirectCast(Ellerix.CommonClasses.Compression.SevenZipHelper.Compress(writer.BaseStream), MemoryStream)
        Else
            ' Uncompressed output is the 12 bytes of "UNCOMPRESSED" followed by the payload. A
            ' 100-byte payload gives a 112-byte buffer with the payload starting at offset 12.
            Dim bytesWithHeader = DirectCast(Array.CreateInstance(GetType(Byte), writer.BaseStream.Length + 12), Byte())
            Buffer.BlockCopy(DirectCast(writer.BaseStream, MemoryStream).ToArray, 0, bytesWithHeader, 12, CInt(writer.BaseStream.Length))
            Buffer.BlockCopy(System.Text.Encoding.Default.GetBytes("UNCOMPRESSED"), 0, bytesWithHeader, 0, 12)
            rtnMs = New MemoryStream(bytesWithHeader)
        End If
        ' The tables hold every visited object and type name, and clearing them drops those
        ' references before returning.
        orefs.Clear()
        srefs.Clear()
        orefs = Nothing
        ' Return the output stream.
        Return rtnMs
    End Function

    ''' <summary>
    ''' Each marker is read as two bytes.
    ''' </summary>
    Private Shared Function GetMarker(ByVal Data As BinaryReader) As Markers
        Return CType(CUShort(Data.ReadInt16()), FZ.Markers)
    End Function

#End Region

    Private Shared Function GetMarker(ByVal marker As FZ.Markers) As FZ.Markers
        Return marker
    End Function

#Region "Helpers"

#End Region


#Region "Freeze*"
    ''' <summary>
    ''' Writes obj and everything it reaches, and returns the number of bytes written for it. It
    ''' returns 0 and writes nothing in these cases: Nothing; ignored types, where the nested Ifs
    ''' simply fall off the end; handle, COM, interface and pointer types; and unsupported types
    ''' when IgnoreUnsupportedTypes is True. The accepted-assembly test runs before every other
    ''' branch. Strings and primitives therefore need "mscorlib" in the accepted set, and an ignored
    ''' type from an unaccepted assembly still throws.
    ''' </summary>
    Private Shared Function FreezeObject(ByVal obj As Object, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter, ByVal IgnoreUnsupportedTypes As Boolean) As Integer
        ' Null objects are not written.
        If obj Is Nothing Then Return 0
        ' Get the object's type.
        Dim t As Type = obj.GetType()
        ' Only types from the accepted assemblies may be frozen.
        If _acceptedAssemblies IsNot Nothing AndAlso Not _acceptedAssemblies.Contains(t.Assembly.GetName().Name) Then Throw New UnsupportedAssemblyException("The object type exists in an assembly for which the caller has not loaded.  Only types loaded in the caller's AppDomain are allowed because the 'AllowedAssemblies' option was used.", t.Assembly)
        ' Bail out of serialization now if this is an ignored type.
        If Not IgnoredTypes.Contains(t) Then
            ' Bail out of serialization now if this is an ignored type name.
            If Not IgnoredTypeNames.Contains(t.FullName) Then
                Dim attrs() As Object = t.GetCustomAttributes(False)
                If Not attrs.Any(Function(a) TypeOf a Is IgnoreAttribute) Then
                    ' Handle string objects.
                    If TypeOf obj Is String Then
                        Return FreezeString(CStr(obj), oref, sref, bw)
                    ElseIf TypeOf obj Is ValueType Then
                        ' This branch comes before the array checks and catches every boxed
                        ' struct, enum and primitive. The constructor search below therefore only
                        ' ever sees reference types.
                        Return FreezeValueType(DirectCast(obj, ValueType), oref, sref, bw, IgnoreUnsupportedTypes)
                    ElseIf TypeOf obj Is Type Then
                        Return FreezeType(DirectCast(obj, Type), oref, sref, bw)
                    ElseIf TypeOf obj Is SecureString Then
                        Return FreezeSecureString(DirectCast(obj, SecureString), oref, bw)
                    ElseIf TypeOf obj Is Uri Then ' URI
                        Return FreezeURI(DirectCast(obj, Uri), oref, bw)
                    ElseIf TypeOf obj Is String() Then ' Array of strings
                        Return FreezeStringArray(DirectCast(obj, String()), oref, sref, bw)
                    ElseIf TypeOf obj Is Boolean() Then
                        Return FreezeBooleanArray(DirectCast(obj, Boolean()), oref, bw)
                    ElseIf TypeOf obj Is Char() Then
                        Return FreezeCharArray(CType(obj, Char()), oref, bw)
                    ElseIf TypeOf obj Is Byte() AndAlso t.GetElementType Is GetType(Byte) Then ' Array of bytes
                        Return FreezeByteArray(DirectCast(obj, Byte()), oref, bw)
                    ElseIf TypeOf obj Is SByte() AndAlso t.GetElementType Is GetType(SByte) Then ' Array of signed bytes
                        Return FreezeSByteArray(DirectCast(obj, SByte()), oref, bw)
                    ElseIf TypeOf obj Is Int16() AndAlso t.GetElementType Is GetType(Int16) Then ' Array of Shorts
                        Return FreezeInt16Array(DirectCast(obj, Int16()), oref, bw)
                    ElseIf TypeOf obj Is Int32() AndAlso t.GetElementType Is GetType(Int32) Then ' Array of Integers
                        Return FreezeInt32Array(DirectCast(obj, Int32()), oref, bw)
                    ElseIf TypeOf obj Is Int64() AndAlso t.GetElementType Is GetType(Int64) Then
                        Return FreezeInt64Array(DirectCast(obj, Int64()), oref, bw)
                    ElseIf TypeOf obj Is UInt16() AndAlso t.GetElementType Is GetType(UInt16) Then ' Array of Unsigned Shorts
                        Return FreezeUInt16Array(DirectCast(obj, UInt16()), oref, bw)
                    ElseIf TypeOf obj Is UInt32() AndAlso t.GetElementType Is GetType(UInt32) Then ' Array of Unsigned Integers
                        Return FreezeUInt32Array(DirectCast(obj, UInt32()), oref, bw)
                    ElseIf TypeOf obj Is UInt64() AndAlso t.GetElementType Is GetType(UInt64) Then
                        Return FreezeUInt64Array(DirectCast(obj, UInt64()), oref, bw)
                    ElseIf TypeOf obj Is Single() Then ' Array of Floats
                        Return FreezeSingleArray(DirectCast(obj, Single()), oref, bw)
                    ElseIf TypeOf obj Is Double() Then
                        Return FreezeDoubleArray(DirectCast(obj, Double()), oref, bw)
                    ElseIf TypeOf obj Is Decimal() Then
                        Return FreezeDecimalArray(DirectCast(obj, Decimal()), oref, bw)
                    ElseIf TypeOf obj Is Date() Then
                        Return FreezeDateArray(DirectCast(obj, Date()), oref, bw)
                    ElseIf TypeOf obj Is Guid() Then
                        Return FreezeGuidArray(DirectCast(obj, Guid()), oref, bw)
                    ElseIf TypeOf obj Is Type() Then
                        Return FreezeTypeArray(DirectCast(obj, Type()), oref, sref, bw)
                    ElseIf TypeOf obj Is CultureInfo Then ' CultureInfo
                        Return FreezeCultureInfo(DirectCast(obj, CultureInfo), oref, sref, bw)
                    ElseIf TypeOf obj Is Array Then ' Array
                        Return FreezeArray(DirectCast(obj, Array), oref, sref, bw, IgnoreUnsupportedTypes)
                    Else ' All other classes.
                        ' The live StackTrace is copied into the private _stackTraceString field
                        ' so the trace is frozen with the other fields. This writes into the
                        ' caller's exception object. If that field is not found, GetField returns
                        ' Nothing and SetValue throws.
                        If TypeOf obj Is Exception Then
                            Dim ST As String = CType(obj, Exception).StackTrace
                            GetType(Exception).GetField("_stackTraceString", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase).SetValue(obj, ST)
                        End If
                        ' Nothing is written for these kinds of types, and 0 tells the caller no
                        ' bytes were produced.
                        If TypeIsAHandleType(t) Then Return 0
                        If t.IsCOMObject OrElse t.IsInterface OrElse t Is GetType(IntPtr) OrElse t Is GetType(UIntPtr) Then Return 0
                        ' Save memory stream position for length calculation later on.
                        Dim startPos As Long = bw.BaseStream.Position
                        Dim constructor As ConstructorType = ConstructorType.Parameterless
                        Dim constField As String = Nothing
                        Dim existingRefIndex As Integer = -1
                        ' Determine if the object is already in the reference stream.
                        existingRefIndex = GetRefIndex(obj, oref)
                        ' If the object is not in the reference stream then put it there.
                        If existingRefIndex = -1 Then
                            ' Registering the object here, before any of its fields are frozen,
                            ' means a field that leads back to it (a cycle, or a second path to a
                            ' shared child) finds it in oref and is written as a reference instead
                            ' of recursing forever.
                            oref.Add(obj)
                        End If
                        ' A repeat costs only the ObjectIsLinkedRef marker, an Int32 index and
                        ' ObjectEnd. No type name, constructor kind or fields follow it.
                        If existingRefIndex <> -1 Then
                            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
                            bw.Write(existingRefIndex)
                            bw.Write(GetMarker(Markers.ObjectEnd))
                            Return CType(bw.BaseStream.Position - startPos, Integer)
                        End If
                        ' Get the list of constructors.
                        Dim ctors() As ConstructorInfo = t.GetConstructors(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                        ' If there are no constructors, or only one private parameterless constructor,
                        ' then search for static factory properties and methods.
                        If ctors.Length = 0 Then
                            ' With no instance constructors the search order is: a public static
                            ' property of type t, a public static parameterless method returning
                            ' t, then the non-public property and the non-public method. The first
                            ' match wins and its name goes into constField. If none matches, the
                            ' object is still written with the Parameterless kind.
                            Dim props() As PropertyInfo = t.GetProperties(BindingFlags.Static Or BindingFlags.Public)
                            Dim m As Boolean = False
                            For Each p As PropertyInfo In props
                                If p.GetIndexParameters.Length = 0 AndAlso p.PropertyType Is t Then
                                    constructor = ConstructorType.PublicFactoryProperty
                                    constField = p.Name
                                    m = True
                                    Exit For
                                End If
                            Next
                            If m = True Then
                                ' Write the object to the stream.
                                GoTo WriteObject
                            End If
                            Dim methods() As MethodInfo = t.GetMethods(BindingFlags.Static Or BindingFlags.Public)
                            For Each m1 As MethodInfo In methods
                                If m1.GetParameters.Length = 0 AndAlso m1.ReturnType Is t Then
                                    constructor = ConstructorType.PublicFactoryMethod
                                    constField = m1.Name
                                    m = True
                                    Exit For
                                End If
                            Next
                            If m = True Then
                                ' Write the object to the stream.
                                GoTo WriteObject
                            End If

                            Dim props2() As PropertyInfo = t.GetProperties(BindingFlags.Static Or BindingFlags.NonPublic)
                            m = False
                            For Each p As PropertyInfo In props2
                                If p.GetIndexParameters.Length = 0 AndAlso p.PropertyType Is t Then
                                    constructor = ConstructorType.PrivateFactoryProperty
                                    constField = p.Name
                                    m = True
                                    Exit For
                                End If
                            Next
                            If m = True Then
                                ' Write the object to the stream.
                                GoTo WriteObject
                            End If
                            Dim methods2() As MethodInfo = t.GetMethods(BindingFlags.Static Or BindingFlags.NonPublic)
                            For Each m1 As MethodInfo In methods2
                                If m1.GetParameters.Length = 0 AndAlso m1.ReturnType Is t Then
                                    constructor = ConstructorType.PrivateFactoryMethod
                                    constField = m1.Name
                                    Exit For
                                End If
                            Next


                        ElseIf ctors.Length = 1 AndAlso ctors(0).IsPrivate AndAlso ctors(0).GetParameters.Length = 0 Then

                            ' A lone private parameterless constructor gets the same factory
                            ' search first. The Parameterless kind is kept if no factory is found.
                            Dim props() As PropertyInfo = t.GetProperties(BindingFlags.Static Or BindingFlags.Public)
                            Dim m As Boolean = False
                            For Each p As PropertyInfo In props
                                If p.GetIndexParameters.Length = 0 AndAlso p.PropertyType Is t Then
                                    constructor = ConstructorType.PublicFactoryProperty
                                    constField = p.Name
                                    m = True
                                    Exit For
                                End If
                            Next
                            If m = True Then
                                ' Write the object to the stream.
                                GoTo WriteObject
                            End If
                            Dim methods() As MethodInfo = t.GetMethods(BindingFlags.Static Or BindingFlags.Public)
                            For Each m1 As MethodInfo In methods
                                If m1.GetParameters.Length = 0 AndAlso m1.ReturnType Is t Then
                                    constructor = ConstructorType.PublicFactoryMethod
                                    constField = m1.Name
                                    m = True
                                    Exit For
                                End If
                            Next
                            If m = True Then
                                ' Write the object to the stream.
                                GoTo WriteObject
                            End If

                            Dim props2() As PropertyInfo = t.GetProperties(BindingFlags.Static Or BindingFlags.NonPublic)
                            m = False
                            For Each p As PropertyInfo In props2
                                If p.GetIndexParameters.Length = 0 AndAlso p.PropertyType Is t Then
                                    constructor = ConstructorType.PrivateFactoryProperty
                                    constField = p.Name
                                    m = True
                                    Exit For
                                End If
                            Next
                            If m = True Then
                                ' Write the object to the stream.
                                GoTo WriteObject
                            End If
                            Dim methods2() As MethodInfo = t.GetMethods(BindingFlags.Static Or BindingFlags.NonPublic)
                            For Each m1 As MethodInfo In methods2
                                If m1.GetParameters.Length = 0 AndAlso m1.ReturnType Is t Then
                                    constructor = ConstructorType.PrivateFactoryMethod
                                    constField = m1.Name
                                    Exit For
                                End If
                            Next
                        Else
                            ' A parameterless constructor is used directly.
                            For Each ctor As ConstructorInfo In ctors
                                ' Any parameterless constructor, public or not, is enough for the
                                ' Parameterless kind.
                                If ctor.GetParameters.Length = 0 Then
                                    GoTo WriteObject
                                End If
                            Next
                            If Not t.IsValueType Then
                                ' Look for a constructor that takes a single parameter of a type the binary reader can read.
                                For Each ctor As ConstructorInfo In ctors
                                    ' Only the parameter's short Type.Name is compared,
                                    ' case-insensitively, with the BinaryReader Read* suffixes.
                                    ' The namespace plays no part.
                                    If ctor.GetParameters.Length = 1 AndAlso ReaderTypeNames.Contains(ctor.GetParameters()(0).ParameterType.Name) Then
                                        Try
                                            ' Get the type of the single parameter.
                                            Dim targetType = ctor.GetParameters()(0).ParameterType

                                            ' The probe argument is tried in this order: a static
                                            ' field named "empty" in any case and any visibility,
                                            ' then an empty array for array types, then a default
                                            ' instance from Activator. The constructor really runs
                                            ' here, so its side effects happen during freezing,
                                            ' and the instance is discarded. Any exception,
                                            ' including one from Activator, moves on to the next
                                            ' constructor.
                                            Dim emptyField = targetType.GetField("empty", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.IgnoreCase)
                                            If emptyField IsNot Nothing Then
                                                ' Invoke the constructor to verify that it works.
                                                ctor.Invoke(New Object() {emptyField.GetValue(Nothing)})
                                                constructor = ConstructorType.SingleParameter
                                                GoTo WriteObject
                                            ElseIf targetType.IsArray Then
                                                ' Invoke the constructor with an empty array to verify that it works.
                                                ctor.Invoke(New Object() {Array.CreateInstance(targetType.GetElementType, 0)})
                                                constructor = ConstructorType.SingleParameter
                                                GoTo WriteObject
                                            Else
                                                Dim regularInstance = System.Activator.CreateInstance(targetType)
                                                ' Invoke the constructor to verify that it works.
                                                ctor.Invoke(New Object() {regularInstance})
                                                constructor = ConstructorType.SingleParameter
                                                GoTo WriteObject
                                            End If
                                        Catch ex As Exception
                                            ' This constructor cannot be invoked with a default argument; try the next one.
                                        End Try
                                    End If
                                Next
                                ' If this object type supports serialization then go with that if all else fails.
                                If t.GetCustomAttributes(GetType(SerializableAttribute), False).Length = 1 Then
                                    ' Only a Serializable attribute placed directly on t counts.
                                    ' Inheritance is not searched here, and the attribute cannot
                                    ' appear twice.
                                    Dim fmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                                    Dim ms1 As New MemoryStream
                                    Try
                                        ' This first Serialize goes into a scratch stream. A type
                                        ' that BinaryFormatter rejects therefore throws before any
                                        ' marker reaches bw, and the Catch falls through to the
                                        ' unsupported handling with the stream unchanged.
                                        fmt.Serialize(ms1, obj)
                                        bw.Write(GetMarker(Markers.ObjectIsSerialized))
                                        Dim ms2 As New MemoryStream
                                        fmt.Serialize(ms2, obj)
                                        ' The formatter bytes are written raw, with no length
                                        ' prefix, between ObjectIsSerialized and ObjectEnd.
                                        bw.Write(ms2.ToArray)
                                        bw.Write(GetMarker(Markers.ObjectEnd))
                                        Return CType(bw.BaseStream.Position - startPos, Integer)
                                    Catch
                                    End Try
                                End If
                                ' Explain to the user why this object type cannot be frozen.
                                If IgnoreUnsupportedTypes = False Then
                                    ' Freeze passes False, so an unsupported root object throws.
                                    Throw New NotSupportedException("Cannot Freeze objects that do not have a parameterless constructor and are not decorated as Serializable.  ObjectType: " & t.FullName)
                                Else
                                    ' Ignoring this type.
                                    Return 0
                                End If
                            End If
                        End If

' Object layout: ObjectStart; the type name, as ObjectTypeName plus text or ObjectTypeNameRef plus
' Int32 index; one constructor-kind byte; an optional member name; the fields of t; one BaseTypeStart
' block per base class that declares fields; then ObjectEnd.
WriteObject:
                        bw.Write(GetMarker(Markers.ObjectStart))
                        ' Types from mscorlib are named by FullName alone. Others get "," and the
                        ' assembly's simple name with no version, e.g. "Ns.Widget,WidgetLib". The
                        ' base-class walk below uses the same rule.
                        If t.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
                            ' The first occurrence of a name is added to sref and written in full,
                            ' and each later one writes only its index. sref grows in the same
                            ' order the text is written, so table order matches the order names
                            ' first appear in the stream.
                            Dim existingStrIndex1 As Integer = GetStrIndex(t.FullName, sref)
                            If existingStrIndex1 = -1 Then
                                sref.Add(t.FullName)
                                bw.Write(GetMarker(Markers.ObjectTypeName))
                                bw.Write(t.FullName)
                            Else
                                bw.Write(GetMarker(Markers.ObjectTypeNameRef))
                                bw.Write(existingStrIndex1)
                            End If
                        Else
                            Dim existingStrIndex2 As Integer = GetStrIndex(t.FullName & "," & t.Assembly.GetName.Name, sref)
                            If existingStrIndex2 = -1 Then
                                sref.Add(t.FullName & "," & t.Assembly.GetName.Name)
                                bw.Write(GetMarker(Markers.ObjectTypeName))
                                bw.Write((t.FullName & "," & t.Assembly.GetName.Name))
                            Else
                                bw.Write(GetMarker(Markers.ObjectTypeNameRef))
                                bw.Write(existingStrIndex2)
                            End If
                        End If
                        ' The constructor kind is written as a single byte, so ConstructorType
                        ' values must stay within 0 to 255.
                        bw.Write(CType(constructor, Byte))
                        ' Only the factory property and factory method kinds carry a member name.
                        ' The zero kind, SingleParameter, GetUninitializedObject and StaticField
                        ' write the byte alone.
                        If CType(constructor, Byte) <> 0 AndAlso constructor <> ConstructorType.SingleParameter AndAlso constructor <> ConstructorType.GetUninitializedObject AndAlso constructor <> ConstructorType.StaticField Then
                            bw.Write(constField)
                        End If

                        For Each f As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                            Dim fldName As String = f.Name
                            If Not IgnoredFieldNames.Contains(f.Name) AndAlso Not IgnoredFieldNamePatterns.Any(Function(p) p.IsMatch(f.Name)) Then
                                FreezeField(obj, f, t, oref, sref, bw, IgnoreUnsupportedTypes)
                            End If
                        Next

                        ' Walk up the type hierarchy.
                        Dim objT As Type = t.BaseType
                        ' Object and ValueType declare no instance fields, so the walk stops
                        ' before them.
                        While objT IsNot Nothing AndAlso objT IsNot GetType(Object) AndAlso objT IsNot GetType(ValueType)
                            ' Collect the fields declared by this base class.
                            Dim fields() As FieldInfo = objT.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                            ' Querying a type never returns private fields declared on its base
                            ' classes, which is why each base level is walked. Keeping only fields
                            ' whose DeclaringType is objT writes each field under the level that
                            ' declares it.
                            Dim l2 = From f In fields Where f.DeclaringType Is objT
                            ' A base level that declares no instance fields writes nothing at all,
                            ' not even BaseTypeStart.
                            If l2.Count <> 0 Then
                                bw.Write(GetMarker(Markers.BaseTypeStart))
                                ' Write the class definition to the stream.
                                Dim tn As String = "," & objT.Assembly.GetName.Name
                                If objT.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then tn = ""
                                Dim assyfld As String = objT.FullName & tn
                                Dim existingStrIndex As Integer = GetStrIndex(assyfld, sref)
                                ' Add the string reference to the stream if it isnt already there.
                                If existingStrIndex = -1 Then
                                    sref.Add(assyfld)
                                    bw.Write(GetMarker(Markers.ObjectTypeName))
                                    bw.Write(assyfld)
                                Else
                                    bw.Write(GetMarker(Markers.ObjectTypeNameRef))
                                    bw.Write(existingStrIndex)
                                End If
                                For Each f As FieldInfo In l2
                                    Dim fldName As String = f.Name
                                    FreezeField(obj, f, objT, oref, sref, bw, IgnoreUnsupportedTypes)
                                Next
                            End If
                            objT = objT.BaseType
                        End While
                        bw.Write(GetMarker(Markers.ObjectEnd))
                        ' The length counts everything written since startPos, including nested
                        ' fields frozen inline.
                        Return CType(bw.BaseStream.Position - startPos, Integer)
                    End If
                End If
            End If
        End If
    End Function
#Region "Arrays"
    ''' <summary>
    ''' Each non-null Type is written as its own length-prefixed name string. It follows the same
    ''' mscorlib naming rule as object headers but does not use the string table, so repeated types
    ''' are written in full each time.
    ''' </summary>
    Private Shared Function FreezeTypeArray(ByVal obj() As Type, ByVal oref As objRefs, ByVal sref As strRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            ' Arrays are tracked in oref like other objects, so the same array instance met twice
            ' is written once and then by reference.
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsTypeArray))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As Type In obj
            ' Write an empty string for a null element.
            If val Is Nothing Then
                ' A null element becomes an empty name string, so the number of strings always
                ' equals the count written above.
                bw.Write("")
                Continue For
            End If

            Dim targetTypeString = val.FullName
            Dim joiner = ""
            If Not val.Assembly.GetName.Name.Equals("mscorlib", StringComparison.OrdinalIgnoreCase) Then
                joiner = "," & val.Assembly.GetName.Name
            End If
            bw.Write(targetTypeString & joiner)

        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function

    ''' <summary>
    ''' Layout: the ObjectIsGuidArray marker, an Int32 count, 16 bytes per element from ToByteArray, then
    ''' ObjectEnd. Three Guids give 48 element bytes, and an empty array writes a count of 0
    ''' followed straight by ObjectEnd.
    ''' </summary>
    Private Shared Function FreezeGuidArray(ByVal obj() As Guid, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsGuidArray))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As Guid In obj
            bw.Write(val.ToByteArray)
        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function

    ''' <summary>
    ''' Only Ticks is written, 8 bytes per element. DateTime.Kind is not part of Ticks and is not
    ''' kept.
    ''' </summary>
    Private Shared Function FreezeDateArray(ByVal obj() As Date, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsDateArray))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As Date In obj
            bw.Write(val.Ticks)
        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function
    ''' <summary>
    ''' BinaryWriter writes each Decimal as 16 bytes, so 4 elements take 64 bytes after the count.
    ''' </summary>
    Private Shared Function FreezeDecimalArray(ByVal obj() As Decimal, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsDecimalArray))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As Decimal In obj
            bw.Write(val)
        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function
    ''' <summary>
    ''' Each element takes 8 bytes, and NaN and infinities are written as their IEEE bits.
    ''' </summary>
    Private Shared Function FreezeDoubleArray(ByVal obj() As Double, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsDoubleArray))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As Double In obj
            bw.Write(val)
        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function
    ''' <summary>
    ''' Each element takes 4 bytes, so 10 Singles take 40 bytes after the Int32 count.
    ''' </summary>
    Private Shared Function FreezeSingleArray(ByVal obj() As Single, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsSingleArray))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As Single In obj
            bw.Write(val)
        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function

    ''' <summary>
    ''' Each element takes 8 bytes, and values above Int64.MaxValue keep their full unsigned bits.
    ''' </summary>
    Private Shared Function FreezeUInt64Array(ByVal obj() As UInt64, ByVal oref As objRefs, ByVal bw As BinaryWriter) As Integer
        ' Save the current position in case the length needs to be calculated.
        Dim startPos As Long = bw.BaseStream.Position
        Dim existingRefIndex As Integer = -1
        ' Determine if the object is already in the reference stream.
        existingRefIndex = GetRefIndex(obj, oref)
        ' If the object is not in the reference stream then put it there.
        If existingRefIndex = -1 Then
            oref.Add(obj)
        End If

        ' If the object already exists in the reference then handle things a little different.
        If existingRefIndex <> -1 Then
            ' Reference object marker.
            bw.Write(GetMarker(Markers.ObjectIsLinkedRef))
            ' Write the reference index.
            bw.Write(existingRefIndex)
            ' Write an endobject marker.
            bw.Write(GetMarker(Markers.ObjectEnd))
            ' Calculate the length of the object.
            Return CType(bw.BaseStream.Position - startPos, Integer)
        End If

        ' Save the object's type.
        Dim t As Type = obj.GetType()
        ' Array marker.
        bw.Write(GetMarker(Markers.ObjectIsUInt64Array))
        ' Number of elements in the Array.
        bw.Write(obj.Length)
        ' Array elements.
        For Each val As UInt64 In obj
            bw.Write(val)
        Next
        ' End of object marker.
        bw.Write(GetMarker(Markers.ObjectEnd))
        ' Calculate the length of the object and return.
        Return CType(bw.BaseStream.Position - startPos, Integer)

    End Function
#End Region

#End Region

End Class
