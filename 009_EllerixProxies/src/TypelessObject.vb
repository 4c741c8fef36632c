' Converts arbitrary .NET objects and PowerShell PSObject results into a tree of TypelessObject
' nodes: CoreType leaves for types that pass IsObjectCoreType, EnumType for enums,
' TypelessException for exceptions, and ComplexType nodes whose Properties hold converted public
' properties and fields. Collection-like objects become ComplexDictionary, ComplexList,
' ComplexCollection or ComplexEnumerable, chosen by the names of the interfaces their runtime type
' implements, and their elements are converted recursively through the same CreateFromObject entry
' point. CreateFromPSObject and CreateFromObject call each other, so PSObjects nested anywhere are
' unwrapped, and a per-thread stack of objects under conversion breaks reference cycles. The Is
' and To members and the conversion operators let callers inspect and build nodes without knowing
' the concrete subclass.
Imports EnEx
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Management.Automation
Imports System.Reflection

Public Class TypelessObject
    ''' <summary>
    ''' Simple interface names, as Type.Name reports them, so generic ones carry the backtick arity
    ''' such as IDictionary`2; matching is case-insensitive and ignores namespace, so any interface
    ''' bearing one of these names marks an object as collection-like.
    ''' </summary>
    Private Shared _hsi As HashSet(Of String)

    ''' <summary>
    ''' Objects being converted on this thread, compared by reference; CreateFromObject pushes
    ''' before descending into a complex object and pops in a Finally, so the list mirrors the
    ''' current call chain. Being ThreadStatic, it starts as Nothing on every thread, which is why
    ''' it is created lazily in CreateFromObject rather than here.
    ''' </summary>
    <ThreadStatic()> Private Shared _inProgress As List(Of Object)

    Shared Sub New()
        _hsi = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        
        _hsi.Add("IDictionary`2")
        _hsi.Add("IDictionary")
        _hsi.Add("IList`1")
        _hsi.Add("IList")
        _hsi.Add("ICollection`1")
        _hsi.Add("ICollection")
        _hsi.Add("IEnumerable`1")
        _hsi.Add("IEnumerable")
    End Sub

    ''' <summary>
    ''' Because the complex classes inherit from one another, these tests are also true for
    ''' subclasses: IsComplexType is true for every list, collection, enumerable and dictionary, and
    ''' IsComplexEnumerable is true for ComplexCollection and ComplexList.
    ''' </summary>
    Public ReadOnly Property IsCoreType() As Boolean
        Get
            Return TypeOf Me Is CoreType
        End Get
    End Property

    Public ReadOnly Property IsComplexType() As Boolean
        Get
            Return TypeOf Me Is ComplexType
        End Get
    End Property

    Public ReadOnly Property IsComplexList() As Boolean
        Get
            Return TypeOf Me Is ComplexList
        End Get
    End Property

    Public ReadOnly Property IsComplexEnumerable() As Boolean
        Get
            Return TypeOf Me Is ComplexEnumerable
        End Get
    End Property

    Public ReadOnly Property IsComplexCollection() As Boolean
        Get
            Return TypeOf Me Is ComplexCollection
        End Get
    End Property

    Public ReadOnly Property IsComplexDictionary() As Boolean
        Get
            Return TypeOf Me Is ComplexDictionary
        End Get
    End Property

    ''' <summary>
    ''' Each To method returns this same instance typed as the subclass and throws
    ''' InvalidCastException, rather than returning Nothing, when the runtime type does not match; a
    ''' subclass instance passes, so ToComplexType accepts a ComplexList.
    ''' </summary>
    Public Function ToComplexList() As ComplexList
        If TypeOf Me Is ComplexList Then
            Return DirectCast(Me, ComplexList)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexList")
        End If
    End Function

    Public Function ToComplexType() As ComplexType
        If TypeOf Me Is ComplexType Then
            Return DirectCast(Me, ComplexType)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexType")
        End If
    End Function

    Public Function ToTyplessException() As TypelessException
        If TypeOf Me Is TypelessException Then
            Return DirectCast(Me, TypelessException)
        Else
            Throw New InvalidCastException("Cannot cast this instnace of '" & Me.GetType.Name & "' to a TypelessException")
        End If
    End Function

    ''' <summary>
    ''' Unlike the other To methods this does not return Me: it unwraps a TypelessException and
    ''' returns the value held in its Exception member.
    ''' </summary>
    Public Function ToSimplifiedException() As SimplifiedException
        If TypeOf Me Is TypelessException Then
            Return DirectCast(Me, TypelessException).Exception
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a SimplifiedException")
        End If
    End Function

    Public Function ToCoreType() As CoreType
        If TypeOf Me Is CoreType Then
            Return DirectCast(Me, CoreType)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a CoreType")
        End If
    End Function

    Public Function ToEnumType() As EnumType
        If TypeOf Me Is EnumType Then
            Return DirectCast(Me, EnumType)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a EnumType")
        End If
    End Function

    Public Function ToComplexDictionary() As ComplexDictionary
        If TypeOf Me Is ComplexDictionary Then
            Return DirectCast(Me, ComplexDictionary)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexDictionary")
        End If
    End Function

    Public Function ToComplexEnumerable() As ComplexEnumerable
        If TypeOf Me Is ComplexEnumerable Then
            Return DirectCast(Me, ComplexEnumerable)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexEnumerable")
        End If
    End Function

    Public Function ToComplexCollection() As ComplexCollection
        If TypeOf Me Is ComplexCollection Then
            Return DirectCast(Me, ComplexCollection)
        Else
            Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexCollection")
        End If
    End Function

    ''' <summary>
    ''' A single result is returned unwrapped rather than as a one-element list; any other count,
    ''' including zero, yields a ComplexList, so an empty result becomes an empty ComplexList rather
    ''' than Nothing.
    ''' </summary>
    Public Shared Function CreateFromPSObjects(ByVal PSOs As Collection(Of PSObject), ByVal propsToInclude As HashSet(Of String)) As TypelessObject
        If PSOs.Count = 1 Then
            Return CreateFromPSObject(PSOs(0), propsToInclude)
        Else
            Return ComplexList.PSObjectsToComplexList(PSOs, propsToInclude)
        End If
    End Function

    ''' <summary>
    ''' propsToInclude filters only the top level: Nothing or an empty set keeps every property, and
    ''' nested PSObject values are converted with no filter.
    ''' </summary>
    Public Shared Function CreateFromPSObject(ByVal PSO As PSObject, ByVal propsToInclude As HashSet(Of String)) As TypelessObject
        If PSO Is Nothing Then
            Return Nothing
        End If

        ' Anything that is not a PSCustomObject, including a Nothing base object, is converted
        ' from the base object itself, dropping the PowerShell wrapper; a Nothing base comes back
        ' as Nothing from CreateFromObject.
        If TypeOf (PSO.BaseObject) IsNot PSCustomObject Then
            Return CreateFromObject(PSO.BaseObject, propsToInclude)
        End If

        ' The base object is a PSCustomObject here; it goes to CreateFromObject only if its type
        ' passes the core-type check.
        If PSO.BaseObject IsNot Nothing AndAlso IsObjectCoreType(PSO.BaseObject.GetType()) Then
            Return CreateFromObject(PSO.BaseObject, propsToInclude)
        End If

        Dim result As New ComplexType
        result.OriginalType = PSO.GetType.FullName

        ' Starts from the PSObject's own type name and prefers the first TypeNames entry when
        ' there is one, so the node records the PowerShell type name rather than PSObject.
        If PSO.TypeNames IsNot Nothing AndAlso PSO.TypeNames.Count <> 0 Then
            result.OriginalType = PSO.TypeNames(0)
        End If


        ' An object with exactly one property collapses to that property's converted value: a
        ' custom object whose only property is Name = "x" yields the conversion of "x", not a
        ' ComplexType, and result, its OriginalType and propsToInclude are discarded. Zero
        ' properties fall through to the loop and return an empty ComplexType.
        If PSO.Properties.Count = 1 Then
            Return CreateFromObject(PSO.Properties.First.Value)
        Else
            For Each prop As PSPropertyInfo In PSO.Properties
                If propsToInclude Is Nothing OrElse propsToInclude.Count <= 0 OrElse propsToInclude.Contains(prop.Name) Then

                    ' Nested PSObjects go straight back to CreateFromPSObject; other values go
                    ' through CreateFromObject, which would also re-route a PSObject, so both
                    ' paths meet the same conversion.
                    If TypeOf (prop.Value) Is PSObject Then
                        result.Properties.Item(prop.Name) = CreateFromPSObject(prop.Value, Nothing)
                    Else
                        result.Properties.Item(prop.Name) = CreateFromObject(prop.Value)
                    End If

                End If
            Next

            Return result
        End If

    End Function

    Public Shared Function CreateFromObject(ByVal obj As Object) As TypelessObject
        Return CreateFromObject(obj, Nothing)
    End Function

    Public Shared Function GetSimplifiedException(ByVal ex As Exception) As TypelessException
        Return New TypelessException(SimplifiedException.CreateFromException(ex))
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: Nothing, PSObject, core type, exception, enum, then collection
    ''' or plain object. Because the core check comes first, an enum or exception whose type passes
    ''' IsObjectCoreType is stored as a CoreType and never reaches its own branch.
    ''' </summary>
    Private Shared Function CreateFromObject(ByVal obj As Object, ByVal propsToInclude As HashSet(Of String)) As TypelessObject
        If obj Is Nothing Then
            Return Nothing
        End If

        If TypeOf obj Is PSObject Then
            Return CreateFromPSObject(obj, propsToInclude)
        End If

        ' From here an empty set means include everything, the rule SetPropertiesOnComplexType
        ' applies.
        If propsToInclude Is Nothing Then
            propsToInclude = New HashSet(Of String)
        End If

        Dim t As Type = obj.GetType()

        If IsObjectCoreType(t) Then
            Dim result As New CoreType
            result.BaseType = t

            ' The result of FZ.Freeze is materialised with ToArray and discarded; only whether the
            ' call throws matters. On failure Value becomes a descriptive string while BaseType
            ' still names the original type, so callers cannot assume Value is of BaseType.
            Try
                FZ.Freeze(obj, False, Nothing).ToArray()
                result.Value = obj
            Catch ex As Exception
                result.Value = "<Unable to marshall the value.  Object type '" & t.FullName & "' cannot be frozen: " & ex.Message & ">"
            End Try

            Return result
        ElseIf TypeOf obj Is Exception Then
            ' The exception is first reduced to a TypelessException, and that wrapper, not the
            ' original exception, must pass the same Freeze test; if it throws, the node is
            ' replaced by the conversion of a message string naming the original exception type.
            Dim ex As TypelessObject = GetSimplifiedException(obj)

            Try
                FZ.Freeze(ex, False, Nothing).ToArray()

            Catch ex2 As Exception
                ex = CreateFromObject("<Unable to marshall the value.  Object type '" & t.FullName & "' cannot be frozen: " & ex2.Message & ">")
            End Try

            Return ex
        ElseIf t.IsEnum Then
            Return New EnumType With {
                .OriginalType = t.FullName,
                .EnumName = [Enum].GetName(t, obj),
                .EnumValue = obj
            }
        Else
            ' Interface simple names of the runtime type, used both to decide whether the object
            ' is collection-like and to pick which kind of collection node to build.
            Dim objListInterfaces As New HashSet(Of String)(t.GetInterfaces().Select(Function(__) __.Name), StringComparer.OrdinalIgnoreCase)
            Dim result As ComplexType

            If _inProgress Is Nothing Then
                _inProgress = New List(Of Object)
            End If

            ' An object already being converted further up this chain (for example an array's
            ' SyncRoot) converts to Nothing here.
            If _inProgress.Any(Function(__) __ Is obj) Then
                Return Nothing
            End If

            ' Everything after this Add runs inside the Try, so the Finally's RemoveAt pops
            ' exactly this entry even when an element conversion or a property getter throws;
            ' nested calls push and pop in LIFO order, which is why removing the last entry is
            ' enough.
            _inProgress.Add(obj)

            Try
                ' Branch order sets precedence: dictionary, then list, then collection, then plain
                ' enumerable. A List(Of T) implements all four families and becomes a ComplexList;
                ' a type with ICollection(Of T) but no IList, such as HashSet(Of T), becomes a
                ' ComplexCollection. Every name in _hsi is covered by one branch, so result is
                ' always assigned once this test passes.
                If objListInterfaces.Any(Function(__) _hsi.Contains(__)) Then
                    If objListInterfaces.Contains("IDictionary`2") OrElse objListInterfaces.Contains("IDictionary") Then
                        ' Takes the first generic interface whose name starts with IDictionary;
                        ' its first generic argument is the key type, which decides whether keys
                        ' can be kept as strings.
                        Dim gt As Type = t.GetInterfaces.FirstOrDefault(Function(__) __.IsGenericType AndAlso __.Name.StartsWith("IDictionary"))

                        If gt IsNot Nothing Then
                            Dim t1 As Type = gt.GetGenericArguments(0)

                            ' Core-typed keys are stored by their ToString text, so two keys with
                            ' the same text overwrite each other and the later one wins; _dict
                            ' uses the default string comparer, so these keys are case-sensitive,
                            ' unlike ComplexType.Properties.
                            If IsObjectCoreType(t1) Then
                                result = New ComplexDictionary()
                                Dim x As ComplexDictionary = result

                                ' Iteration is late-bound: each item must expose Key and Value
                                ' members, as the KeyValuePair items of a generic dictionary do.
                                For Each kv In obj
                                    x._dict.Item(kv.key.ToString) = CreateFromObject(kv.value)
                                Next
                            Else
                                ' With a non-core key type the keys are dropped and only the
                                ' values survive, in enumeration order, as a ComplexList.
                                result = New ComplexList()
                                Dim x As ComplexList = result

                                For Each kv In obj.values
                                    x._values.Add(CreateFromObject(kv))
                                Next
                            End If
                        Else
                            ' Non-generic dictionaries: a key whose own runtime type is core uses
                            ' its ToString text, and any other key is stored under HashedIndex:
                            ' plus its hash code, so a key hashing to 12345 becomes
                            ' "HashedIndex:12345" and keys with equal hashes overwrite each other.
                            result = New ComplexDictionary()
                            Dim x As ComplexDictionary = result

                            For Each kv In obj
                                If IsObjectCoreType(kv.key.GetType()) Then
                                    x._dict.Item(kv.key.ToString) = CreateFromObject(kv.value)
                                Else
                                    x._dict.Item("HashedIndex:" & kv.key.GetHashCode) = CreateFromObject(kv.value)
                                End If
                            Next
                        End If
                    ElseIf objListInterfaces.Contains("IList`1") OrElse objListInterfaces.Contains("IList") Then
                        result = New ComplexList()
                        Dim x As ComplexList = result

                        ' Elements are converted without the caller's filter, which applies only
                        ' to the object's own members.
                        For Each obj1 In obj
                            x._values.Add(CreateFromObject(obj1))
                        Next
                    ElseIf objListInterfaces.Contains("ICollection`1") OrElse objListInterfaces.Contains("ICollection") Then
                        result = New ComplexCollection()
                        Dim x As ComplexCollection = result

                        For Each obj1 In obj
                            x._values.Add(CreateFromObject(obj1))
                        Next
                    ElseIf objListInterfaces.Contains("IEnumerable`1") OrElse objListInterfaces.Contains("IEnumerable") Then
                        result = New ComplexEnumerable()

                        For Each obj1 In obj
                            DirectCast(result, ComplexEnumerable)._values.Add(CreateFromObject(obj1))
                        Next
                    End If

                    ' Collection nodes also receive the object's public properties and fields,
                    ' such as Count and Capacity for a List(Of T), alongside the elements.
                    SetPropertiesOnComplexType(obj, t, result, propsToInclude)
                Else
                    ' A plain object keeps only its readable public properties and public fields.
                    result = New ComplexType()
                    SetPropertiesOnComplexType(obj, t, result, propsToInclude)
                End If
            Finally
                _inProgress.RemoveAt(_inProgress.Count - 1)
            End Try

            Return result
        End If
    End Function

    ''' <summary>
    ''' Copies each readable public instance property that takes no index parameters, then each
    ''' public instance field, into complexType.Properties, converting every value with no filter;
    ''' OriginalType comes from the runtime type. Properties ignores case, so a field whose name
    ''' differs from a property only in case replaces it. A throwing getter surfaces as a
    ''' TargetInvocationException from GetValue.
    ''' </summary>
    Private Shared Sub SetPropertiesOnComplexType(ByVal obj As Object, ByVal objType As Type, ByVal complexType As ComplexType, ByVal propsToInclude As HashSet(Of String))
        complexType.OriginalType = obj.GetType().FullName

        For Each p As PropertyInfo In objType.GetProperties(BindingFlags.Instance Or BindingFlags.Public).Where(Function(__) __.CanRead)
            If propsToInclude.Count = 0 OrElse propsToInclude.Contains(p.Name) Then
                ' Indexers such as Item(index) are skipped because GetValue would need index
                ' arguments for them.
                If p.GetIndexParameters.Length = 0 Then
                    complexType.Properties(p.Name) = CreateFromObject(p.GetValue(obj, Nothing), Nothing)
                End If
            End If
        Next

        For Each fld As FieldInfo In objType.GetFields(BindingFlags.Instance Or BindingFlags.Public)
            If propsToInclude.Count = 0 OrElse propsToInclude.Contains(fld.Name) Then
                complexType.Properties(fld.Name) = CreateFromObject(fld.GetValue(obj), Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True for primitive types, String, DateTime and Guid, and for arrays whose element type is
    ''' one of these. Decimal is not primitive in .NET, so Decimal and Decimal() return False; a
    ''' jagged Integer()() also returns False because its element type Integer() is not primitive.
    ''' </summary>
    Public Shared Function IsTypePrimativeType(ByVal objType As Type) As Boolean
        If objType.IsPrimitive Then
            Return True
        ElseIf objType Is GetType(String) Then
            Return True
        ElseIf objType Is GetType(DateTime) Then
            Return True
        ElseIf objType Is GetType(Guid) Then
            Return True
        ElseIf objType.IsArray AndAlso objType.GetElementType.IsPrimitive Then
            Return True
        ElseIf objType.IsArray AndAlso objType.GetElementType Is GetType(String) Then
            Return True
        ElseIf objType.IsArray AndAlso objType.GetElementType Is GetType(DateTime) Then
            Return True
        ElseIf objType.IsArray AndAlso objType.GetElementType Is GetType(Guid) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Decided by whether the simple name of the type's assembly is in FZ.CoreAssemblies. A generic
    ''' type from such an assembly counts only if every generic argument does too, checked
    ''' recursively, so Dictionary(Of String, Foo) fails when Foo's assembly is not listed and is
    ''' then converted as a collection rather than stored whole.
    ''' </summary>
    Protected Shared Function IsObjectCoreType(ByVal objType As Type) As Boolean
        If objType.IsGenericType AndAlso FZ.CoreAssemblies.Contains(objType.Assembly.GetName.Name) Then
            Return objType.GetGenericArguments.All(Function(__) IsObjectCoreType(__))
        ElseIf FZ.CoreAssemblies.Contains(objType.Assembly.GetName.Name) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' These operators build nodes directly and skip the FZ.Freeze test that CreateFromObject
    ''' applies.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal value As Exception) As TypelessObject
        Return GetSimplifiedException(value)
    End Operator

    Public Shared Widening Operator CType(ByVal value As Guid) As TypelessObject
        Return New CoreType With {.Value = value, .BaseType = GetType(Guid)}
    End Operator

    Public Shared Widening Operator CType(ByVal value As Long) As TypelessObject
        Return New CoreType With {.Value = value, .BaseType = GetType(Long)}
    End Operator

    Public Shared Widening Operator CType(ByVal value As DateTime) As TypelessObject
        Return New CoreType With {.Value = value, .BaseType = GetType(DateTime)}
    End Operator

    Public Shared Widening Operator CType(ByVal value As Integer) As TypelessObject
        Return New CoreType With {.Value = value, .BaseType = GetType(Integer)}
    End Operator

    Public Shared Widening Operator CType(ByVal value As Boolean) As TypelessObject
        Return New CoreType With {.Value = value, .BaseType = GetType(Boolean)}
    End Operator

    Public Shared Widening Operator CType(ByVal value As String) As TypelessObject
        ' A Nothing String converts to Nothing rather than to a CoreType holding Nothing.
        If value Is Nothing Then
            Return Nothing
        Else
            Return New CoreType With {.Value = value, .BaseType = GetType(String)}
        End If
    End Operator

End Class

''' <summary>
''' Holds an enum as its type's full name, its member name and its numeric value widened to Long.
''' </summary>
Public Class EnumType
    Inherits TypelessObject

    Public OriginalType As String
    Public EnumName As String
    Public EnumValue As Long

    Public Overrides Function ToString() As String
        Return "EnumType of original type:" & OriginalType & "; Value = " & EnumName & " [" & EnumValue & "]"
    End Function

    Public Shared Narrowing Operator CType(ByVal value As EnumType) As String
        Return value.EnumName
    End Operator

    ''' <summary>
    ''' CInt throws OverflowException when EnumValue lies outside the Integer range, for example a
    ''' Long-based enum member holding 2^40.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal value As EnumType) As Integer
        Return CInt(value.EnumValue)
    End Operator

    Public Shared Narrowing Operator CType(ByVal value As EnumType) As Long
        Return value.EnumValue
    End Operator

    ''' <summary>
    ''' Name comparison ignores case, so an EnumType named Monday equals "monday".
    ''' </summary>
    Public Shared Operator =(ByVal a As EnumType, ByVal b As String) As Boolean
        Return String.Equals(a.EnumName, b, StringComparison.OrdinalIgnoreCase)
    End Operator

    Public Shared Operator <>(ByVal a As EnumType, ByVal b As String) As Boolean
        Return Not String.Equals(a.EnumName, b, StringComparison.OrdinalIgnoreCase)
    End Operator

    Public Shared Operator =(ByVal a As EnumType, ByVal b As [Enum]) As Boolean
        Return (a.EnumValue = [Enum].ToObject(b.GetType(), b))
    End Operator

    Public Shared Operator <>(ByVal a As EnumType, ByVal b As [Enum]) As Boolean
        Return Not (a.EnumValue = [Enum].ToObject(b.GetType(), b))
    End Operator

    ''' <summary>
    ''' Only the numbers are compared, not OriginalType, so members of two different enums with the
    ''' same value are equal.
    ''' </summary>
    Public Shared Operator =(ByVal a As EnumType, ByVal b As EnumType) As Boolean
        Return (a.EnumValue = b.EnumValue)
    End Operator

    Public Shared Operator <>(ByVal a As EnumType, ByVal b As EnumType) As Boolean
        Return Not (a.EnumValue = b.EnumValue)
    End Operator

End Class

''' <summary>
''' Properties keys ignore case; the default property and PropValue index that dictionary directly,
''' so a missing name throws KeyNotFoundException, unlike ComplexDictionary's indexer.
''' </summary>
Public Class ComplexType
    Inherits TypelessObject

    Public OriginalType As String
    Public Properties As New Dictionary(Of String, TypelessObject)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property [Property](ByVal propName As String) As Object
        Get
            Return Properties(propName)
        End Get
    End Property

    ''' <summary>
    ''' A CoreType is unwrapped to its raw Value; every other entry is returned as the stored node
    ''' itself.
    ''' </summary>
    Public ReadOnly Property PropValue(ByVal propName As String) As Object
        Get
            If TypeOf (Properties(propName)) Is CoreType Then
                Return Properties(propName).ToCoreType().Value
            ElseIf TypeOf (Properties(propName)) Is ComplexType Then
                Return Properties(propName).ToComplexType
            ElseIf TypeOf (Properties(propName)) Is ComplexList Then
                Return Properties(propName).ToComplexList()
            ElseIf TypeOf (Properties(propName)) Is ComplexCollection Then
                Return Properties(propName).ToComplexCollection
            ElseIf TypeOf (Properties(propName)) Is ComplexEnumerable Then
                Return Properties(propName).ToComplexEnumerable
            Else
                Return Properties(propName)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Recursive: each nested node appends its own ToString text, so a deep tree prints as nested
    ''' multi-line blocks.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine("ComplexType of original type: " & OriginalType)

        For Each kv As KeyValuePair(Of String, TypelessObject) In Properties
            If kv.Value Is Nothing Then
                sb.AppendLine(kv.Key & ": <NULL>")
            Else
                sb.AppendLine(kv.Key & ": " & kv.Value.ToString)
            End If
        Next

        Return sb.ToString()
    End Function
End Class

''' <summary>
''' Converted elements live in _values, filled directly by TypelessObject and ComplexList through
''' Protected Friend access; enumeration yields the nodes, which are Nothing for null elements and
''' for references already under conversion.
''' </summary>
Public Class ComplexEnumerable
    Inherits ComplexType
    Implements IEnumerable(Of TypelessObject)

    Protected Friend _values As New List(Of TypelessObject)

    Public ReadOnly Property Count() As Integer
        Get
            Return _values.Count
        End Get
    End Property

    ''' <summary>
    ''' Uses the runtime type name, so ComplexCollection and ComplexList print their own names; only
    ''' the elements are printed, not the members stored in Properties.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine(Me.GetType.Name & " of original type: " & OriginalType)

        For Each obj In _values
            If obj Is Nothing Then
                sb.AppendLine("<NULL>")
            Else
                sb.AppendLine(obj.ToString)
            End If
        Next

        Return sb.ToString()
    End Function

    Public Overloads Function GetEnumerator() As IEnumerator(Of TypelessObject) Implements IEnumerable(Of TypelessObject).GetEnumerator
        Return _values.GetEnumerator()
    End Function

    ''' <summary>
    ''' Non-generic enumeration delegates to the generic enumerator, so both walk the same list.
    ''' </summary>
    Private Overloads Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

Public Class ComplexCollection
    Inherits ComplexEnumerable

    ''' <summary>
    ''' Returns a new array on each read, so changing it leaves the stored elements untouched.
    ''' </summary>
    Public ReadOnly Property Items() As TypelessObject()
        Get
            Return _values.ToArray
        End Get
    End Property
End Class

Public Class ComplexList
    Inherits ComplexCollection

    ''' <summary>
    ''' Index is zero-based; an out-of-range index throws ArgumentOutOfRangeException from the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As TypelessObject
        Get
            Return _values(index)
        End Get
    End Property

    ''' <summary>
    ''' Each PSObject is converted with the same filter in input order, and a Nothing entry becomes
    ''' a Nothing element; unlike CreateFromPSObjects, a single input still yields a one-element
    ''' list.
    ''' </summary>
    Friend Shared Function PSObjectsToComplexList(ByVal psObjects As Collection(Of PSObject), ByVal propsToInclude As HashSet(Of String)) As ComplexList
        Dim result As New ComplexList

        For Each psObject As PSObject In psObjects
            result._values.Add(TypelessObject.CreateFromPSObject(psObject, propsToInclude))
        Next

        Return result
    End Function

    Public Shared Narrowing Operator CType(ByVal psObjects As Collection(Of PSObject)) As ComplexList
        Return PSObjectsToComplexList(psObjects, Nothing)
    End Operator
End Class

''' <summary>
''' Keyed by the string form of the source keys; OriginalType and Properties are filled by
''' SetPropertiesOnComplexType as for other complex nodes.
''' </summary>
Public Class ComplexDictionary
    Inherits ComplexType

    Friend _dict As New Dictionary(Of String, TypelessObject)

    ''' <summary>
    ''' A missing key returns Nothing instead of throwing, so it looks the same as a key stored with
    ''' a Nothing value.
    ''' </summary>
    Default Public ReadOnly Property Value(key As String) As Object
        Get
            If _dict.ContainsKey(key) Then
                Return _dict(key)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keys and Values return fresh snapshot arrays in the dictionary's enumeration order.
    ''' </summary>
    Public ReadOnly Property Values() As Object()
        Get
            Return _dict.Values.ToArray
        End Get
    End Property

    Public ReadOnly Property Keys() As String()
        Get
            Return _dict.Keys.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Prints only the _dict entries, not the members stored in Properties.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine("ComplexDictionary of original type: " & OriginalType)

        For Each kv As KeyValuePair(Of String, TypelessObject) In _dict
            If kv.Value Is Nothing Then
                sb.AppendLine(kv.Key & ": <NULL>")
            Else
                sb.AppendLine(kv.Key & ": " & kv.Value.ToString)
            End If
        Next

        Return sb.ToString()
    End Function
End Class
