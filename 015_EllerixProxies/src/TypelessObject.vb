' Converts arbitrary .NET objects and PowerShell PSObjects into a tree of TypelessObject
' subclasses. CreateFromPSObjects, CreateFromPSObject and CreateFromObject are the entry points.
' Types from assemblies listed in FZ.CoreAssemblies become CoreType, exceptions become
' TypelessException, and enums become EnumType. Every other object goes through
' CreateComplexFromObject, which picks a dictionary, list, collection, enumerable or plain
' container from its interface names. It then copies the object's public readable properties and
' fields, converting each one recursively. A per-thread list of objects being converted stops
' reference cycles from recursing forever.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Collections.Generic
Imports System.Text
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.CompilerServices


Public Class TypelessObject
    ''' <summary>
    ''' Interface names that mark an object as a container. Type.Name is matched without a namespace
    ''' and with the generic arity suffix, so any interface with one of these names counts, whatever
    ''' its namespace. Matching ignores case.
    ''' </summary>
    Private Shared _hsi As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Objects whose conversion is under way on this thread, compared by reference and used as a
    ''' stack. Because the field is ThreadStatic, it starts as Nothing on each thread, is created
    ''' lazily in CreateFromObject, and concurrent conversions on different threads never see each
    ''' other's entries.
    ''' </summary>
    <ThreadStatic> Private Shared _inProgress As List(Of Object)
    Shared Sub New()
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
    ''' The Is* checks test the runtime type, so subclasses also pass. A ComplexList reports True
    ''' for IsComplexType, IsComplexEnumerable, IsComplexCollection and IsComplexList.
    ''' </summary>
    Public ReadOnly Property IsCoreType As Boolean
        Get
            Return TypeOf Me Is CoreType
        End Get
    End Property

    Public ReadOnly Property IsComplexType As Boolean
        Get
            Return TypeOf Me Is ComplexType
        End Get
    End Property

    Public ReadOnly Property IsComplexList As Boolean
        Get
            Return TypeOf Me Is ComplexList
        End Get
    End Property

    Public ReadOnly Property IsComplexEnumerable As Boolean
        Get
            Return TypeOf Me Is ComplexEnumerable
        End Get
    End Property

    Public ReadOnly Property IsComplexCollection As Boolean
        Get
            Return TypeOf Me Is ComplexCollection
        End Get
    End Property

    Public ReadOnly Property IsComplexDictionary As Boolean
        Get
            Return TypeOf Me Is ComplexDictionary
        End Get
    End Property

    ''' <summary>
    ''' Each To* helper returns this same instance typed as the target class, or throws
    ''' InvalidCastException naming the runtime type; a subclass instance passes.
    ''' </summary>
    Public Function ToComplexList() As ComplexList
        If TypeOf (Me) Is ComplexList Then
            Return DirectCast(Me, ComplexList)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexList")
    End Function

    Public Function ToComplexType() As ComplexType
        If TypeOf (Me) Is ComplexType Then
            Return DirectCast(Me, ComplexType)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexType")
    End Function

    Public Function ToTyplessException() As TypelessException
        If TypeOf (Me) Is TypelessException Then
            Return DirectCast(Me, TypelessException)
        End If

        Throw New InvalidCastException("Cannot cast this instnace of '" & Me.GetType.Name & "' to a TypelessException")
    End Function

    ''' <summary>
    ''' Unlike the other To* helpers, this one returns the Exception member held by a
    ''' TypelessException rather than the instance itself.
    ''' </summary>
    Public Function ToSimplifiedException() As SimplifiedException
        If TypeOf (Me) Is TypelessException Then
            Return DirectCast(Me, TypelessException).Exception
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a SimplifiedException")
    End Function

    Public Function ToCoreType() As CoreType
        If TypeOf (Me) Is CoreType Then
            Return DirectCast(Me, CoreType)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a CoreType")
    End Function

    Public Function ToEnumType() As EnumType
        If TypeOf (Me) Is EnumType Then
            Return DirectCast(Me, EnumType)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a EnumType")
    End Function

    Public Function ToComplexDictionary() As ComplexDictionary
        If TypeOf (Me) Is ComplexDictionary Then
            Return DirectCast(Me, ComplexDictionary)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexDictionary")
    End Function

    Public Function ToComplexEnumerable() As ComplexEnumerable
        If TypeOf (Me) Is ComplexEnumerable Then
            Return DirectCast(Me, ComplexEnumerable)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexEnumerable")
    End Function

    Public Function ToComplexCollection() As ComplexCollection
        If TypeOf (Me) Is ComplexCollection Then
            Return DirectCast(Me, ComplexCollection)
        End If

        Throw New InvalidCastException("Cannot cast this instance of '" & Me.GetType.Name & "' to a ComplexCollection")
    End Function

    ''' <summary>
    ''' A single PSObject is returned unwrapped. Any other count, including zero, produces a
    ''' ComplexList, which is empty when there are no objects.
    ''' </summary>
    Public Shared Function CreateFromPSObjects(PSOs As Collection(Of PSObject), propsToInclude As HashSet(Of String)) As TypelessObject
        If PSOs.Count = 1 Then
            Return CreateFromPSObject(PSOs(0), propsToInclude)
        Else
            Return ComplexList.PSObjectsToComplexList(PSOs, propsToInclude)
        End If
    End Function

    Public Shared Function CreateFromPSObject(PSO As PSObject, propsToInclude As HashSet(Of String)) As TypelessObject
        If PSO Is Nothing Then Return Nothing
        ' TypeOf Nothing Is PSCustomObject is False, so a null BaseObject also goes to
        ' CreateFromObject, which returns Nothing for it. Only PSCustomObject-based objects
        ' continue past this line.
        If TypeOf (PSO.BaseObject) IsNot PSCustomObject Then Return CreateFromObject(PSO.BaseObject, propsToInclude)
        If PSO.BaseObject IsNot Nothing AndAlso IsObjectCoreType(PSO.BaseObject.GetType) Then Return CreateFromObject(PSO.BaseObject, propsToInclude)
        'Create an anonymous complex type
        Dim ct As New ComplexType
        Dim pi As PSPropertyInfo

        ' The name defaults to the PSObject's own .NET type and is replaced by the first entry of
        ' TypeNames when one exists.
        ct.OriginalType = PSO.GetType.FullName
        If PSO.TypeNames IsNot Nothing AndAlso PSO.TypeNames.Count <> 0 Then
            ct.OriginalType = PSO.TypeNames(0)
        End If

        ' A single-property object collapses to the converted value of that property, with no
        ' wrapper and no filter. For example, one property Name = "x" yields the conversion of the
        ' string "x" instead of a ComplexType holding Name.
        If PSO.Properties.Count = 1 Then
            Return CreateFromObject(PSO.Properties.First.Value)
        End If

        For Each pi In PSO.Properties

            ' A null or empty filter keeps every property. A non-empty filter uses the set's own
            ' comparer to decide which property names stay.
            If propsToInclude IsNot Nothing AndAlso propsToInclude.Count > 0 AndAlso propsToInclude.Contains(pi.Name) = False Then Continue For

            If TypeOf (pi.Value) Is PSObject Then
                ' Nested values get a Nothing filter, so propsToInclude applies only at the top
                ' level.
                ct.Properties(pi.Name) = CreateFromPSObject(pi.Value, Nothing)
            Else
                ct.Properties(pi.Name) = CreateFromObject(pi.Value)
            End If
        Next

        Return ct
    End Function

    Public Shared Function CreateFromObject(obj As Object) As TypelessObject
        Return CreateFromObject(obj, Nothing)
    End Function

    Public Shared Function GetSimplifiedException(ex As Exception) As TypelessException
        Return New TypelessException(SimplifiedException.CreateFromException(ex))
    End Function

    ''' <summary>
    ''' Dispatches in a fixed order: null, PSObject, core type, exception, enum, and finally the
    ''' cycle-guarded complex conversion.
    ''' </summary>
    Private Shared Function CreateFromObject(obj As Object, propsToInclude As HashSet(Of String)) As TypelessObject
        If obj Is Nothing Then Return Nothing
        If TypeOf (obj) Is PSObject Then Return CreateFromPSObject(obj, propsToInclude)
        ' Normalising Nothing to an empty set lets SetPropertiesOnComplexType test Count without a
        ' null check. An empty set means include everything.
        If propsToInclude Is Nothing Then propsToInclude = New HashSet(Of String)

        Dim objType = obj.GetType
        If IsObjectCoreType(objType) Then
            Dim ct As New CoreType
            ct.BaseType = objType

            ' The result of FZ.Freeze is forced with ToArray so that any exception surfaces here.
            ' On failure, Value holds a message string, but BaseType still records the original
            ' type.
            Try
                FZ.Freeze(obj, False, Nothing).ToArray()
                ct.Value = obj
            Catch ex As Exception
                ct.Value = "<Unable to marshall the value.  Object type '" & objType.FullName & "' cannot be frozen: " & ex.Message & ">"
            End Try
            Return ct
        ElseIf TypeOf (obj) Is Exception Then
            ' The exception is converted first, and the same FZ.Freeze check then runs on the
            ' converted wrapper. If that check throws, the result is replaced by the conversion of
            ' a message string.
            Dim tex As TypelessObject = GetSimplifiedException(obj)
            Try
                FZ.Freeze(tex, False, Nothing).ToArray()
            Catch ex As Exception
                tex = CreateFromObject("<Unable to marshall the value.  Object type '" & objType.FullName & "' cannot be frozen: " & ex.Message & ">")
            End Try
            Return tex
        ElseIf objType.IsEnum Then
            ' CLng gives the numeric value of the member. For DayOfWeek.Tuesday, EnumName is
            ' "Tuesday" and EnumValue is 2. When the value matches no single member name,
            ' Enum.GetName returns Nothing.
            Dim et As New EnumType
            et.OriginalType = objType.FullName
            et.EnumName = [Enum].GetName(objType, obj)
            et.EnumValue = CLng(obj)
            Return et
        End If

        ' An object already being converted further up this chain (for example an array's
        ' SyncRoot) converts to Nothing here.
        If _inProgress Is Nothing Then _inProgress = New List(Of Object)
        ' The comparison uses Is, so only the same instance counts. Equal but distinct objects are
        ' still converted, and the linear scan grows with nesting depth.
        If _inProgress.Any(Function(__) __ Is obj) Then Return Nothing
        _inProgress.Add(obj)
        Try
            Return CreateComplexFromObject(obj, objType, propsToInclude)
        Finally
            ' The Finally block pops even when conversion throws. Every nested call removes its
            ' own entry before returning, so the last element is always the one added above.
            _inProgress.RemoveAt(_inProgress.Count - 1)
        End Try
    End Function

    Private Shared Function CreateComplexFromObject(obj As Object, objType As Type, propsToInclude As HashSet(Of String)) As ComplexType
        'Create an anonymous complex type
        Dim result As ComplexType

        ' Interface names are collected without namespaces to match the names stored in _hsi.
        Dim interfaces As New HashSet(Of String)(objType.GetInterfaces.Select(Function(__) __.Name), StringComparer.OrdinalIgnoreCase)
        'See if this is one of the list types. 
        If interfaces.Any(Function(__) _hsi.Contains(__)) Then
            ' Dictionaries are tested first because they also implement ICollection and
            ' IEnumerable and would otherwise land in a later branch. Each name in _hsi has a
            ' branch below, so result is always assigned inside this If.
            If interfaces.Contains("IDictionary`2") OrElse interfaces.Contains("IDictionary") Then
                ' Takes the first generic interface whose name begins with IDictionary. Its first
                ' type argument is the key type.
                Dim dictFace As Type = objType.GetInterfaces.FirstOrDefault(Function(__) __.IsGenericType AndAlso __.Name.StartsWith("IDictionary"))
                If dictFace IsNot Nothing Then
                    ' Core-typed keys are stored under their ToString form, and two keys with the
                    ' same text overwrite each other, with the last one winning. Other key types
                    ' keep only the values, in a ComplexList.
                    If IsObjectCoreType(dictFace.GetGenericArguments()(0)) Then
                        result = New ComplexDictionary
                        With DirectCast(result, ComplexDictionary)
                            ' The members key and value are resolved at run time through late
                            ' binding. The enumerated items are KeyValuePair values for generic
                            ' dictionaries and DictionaryEntry values for non-generic ones.
                            For Each kvp In obj
                                ._dict(kvp.key.ToString) = CreateFromObject(kvp.value)
                            Next
                        End With
                    Else
                        result = New ComplexList
                        With DirectCast(result, ComplexList)
                            For Each kvp In obj.values
                                ._values.Add(CreateFromObject(kvp))
                            Next
                        End With
                    End If
                Else
                    result = New ComplexDictionary
                    With DirectCast(result, ComplexDictionary)
                        For Each item In obj
                            ' The key type is judged per entry here. A key with hash code 12345
                            ' whose type is not core becomes "HashedIndex:12345", so equal hashes
                            ' overwrite one another.
                            If IsObjectCoreType(item.key.GetType) Then
                                ._dict(item.key.ToString) = CreateFromObject(item.value)
                            Else
                                ._dict("HashedIndex:" & item.key.GetHashCode) = CreateFromObject(item.value)
                            End If
                        Next
                    End With
                End If
            ElseIf interfaces.Contains("IList`1") OrElse interfaces.Contains("IList") Then
                ' Lists and arrays, which implement IList, are copied element by element in
                ' enumeration order. Null elements become Nothing entries.
                result = New ComplexList
                With DirectCast(result, ComplexList)
                    For Each item In obj
                        ._values.Add(CreateFromObject(item))
                    Next
                End With
            ElseIf interfaces.Contains("ICollection`1") OrElse interfaces.Contains("ICollection") Then
                result = New ComplexCollection
                With DirectCast(result, ComplexCollection)
                    For Each item In obj
                        ._values.Add(CreateFromObject(item))
                    Next
                End With
            ElseIf interfaces.Contains("IEnumerable`1") OrElse interfaces.Contains("IEnumerable") Then
                result = New ComplexEnumerable
                With DirectCast(result, ComplexEnumerable)
                    For Each item In obj
                        ._values.Add(CreateFromObject(item))
                    Next
                End With
            End If

            ' Container types also receive their public properties and fields, so a custom list
            ' carries members such as Count alongside its items.
            SetPropertiesOnComplexType(obj, objType, result, propsToInclude)
        Else
            'Create a simple complex type
            result = New ComplexType
            SetPropertiesOnComplexType(obj, objType, result, propsToInclude)
        End If

        Return result
    End Function

    Private Shared Sub SetPropertiesOnComplexType(obj As Object, objType As Type, complexType As ComplexType, propsToInclude As HashSet(Of String))
        ' OriginalType records the runtime type's full name, not the static type of the caller's
        ' variable.
        complexType.OriginalType = obj.GetType.FullName

        ' Each readable public instance property getter is invoked. An exception thrown by a
        ' getter is not caught here and propagates to the caller.
        For Each pi As PropertyInfo In objType.GetProperties(BindingFlags.Instance Or BindingFlags.Public).Where(Function(__) __.CanRead)

            If propsToInclude.Count <> 0 AndAlso propsToInclude.Contains(pi.Name) = False Then Continue For
            ' Indexers take parameters and cannot be read without arguments. A nonzero Length
            ' converts to True, so indexers are skipped.
            If pi.GetIndexParameters.Length Then Continue For

            ' Nested values are converted with no filter, so the filter applies only to this
            ' object's own members.
            complexType.Properties(pi.Name) = CreateFromObject(pi.GetValue(obj, Nothing), Nothing)
        Next

        Const flags = BindingFlags.Instance Or BindingFlags.Public
        ' Public instance fields share the same case-insensitive Properties dictionary. A field
        ' named like a property, ignoring case, overwrites that property's entry because fields
        ' are written afterwards.
        For Each fi As FieldInfo In objType.GetFields(flags)
            If propsToInclude.Count <> 0 AndAlso propsToInclude.Contains(fi.Name) = False Then Continue For

            complexType.Properties(fi.Name) = CreateFromObject(fi.GetValue(obj), Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Treats primitives, String, DateTime and Guid, and arrays of any of these, as primitive.
    ''' Decimal is not IsPrimitive, so it returns False here.
    ''' </summary>
    Public Shared Function IsTypePrimativeType(objType As Type) As Boolean
        'First take care of the special Object and string types
        If objType.IsPrimitive Then Return True
        If objType Is GetType(String) Then Return True
        If objType Is GetType(DateTime) Then Return True 'I am making this type "primitive"
        If objType Is GetType(Guid) Then Return True 'I am making this type "primitive"

        If objType.IsArray AndAlso objType.GetElementType.IsPrimitive Then Return True
        If objType.IsArray AndAlso objType.GetElementType Is GetType(String) Then Return True
        If objType.IsArray AndAlso objType.GetElementType Is GetType(DateTime) Then Return True
        If objType.IsArray AndAlso objType.GetElementType Is GetType(Guid) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' A type is core when its assembly's simple name is in FZ.CoreAssemblies. A generic type also
    ''' needs every type argument to be core, checked recursively. So List(Of String) passes when
    ''' both assemblies are listed, while a list of a type from another assembly does not.
    ''' </summary>
    Protected Shared Function IsObjectCoreType(objType As Type) As Boolean
        If objType.IsGenericType AndAlso FZ.CoreAssemblies.Contains(objType.Assembly.GetName.Name) Then
            'Generic types need to have all arguments as core types, too!
            If objType.GetGenericArguments().All(Function(__) IsObjectCoreType(__)) Then Return True

            Return False
        ElseIf FZ.CoreAssemblies.Contains(objType.Assembly.GetName.Name) Then
            Return True
        Else
            Return False
        End If
    End Function


#Region "Implicit conversions -- Exceptions"
    ''' <summary>
    ''' These widening operators let callers assign an Exception or a simple value directly to a
    ''' TypelessObject.
    ''' </summary>
    Public Shared Widening Operator CType(value As Exception) As TypelessObject
        Return GetSimplifiedException(value)
    End Operator
#End Region

#Region "Implicit conversions -- CoreTypes"
    ''' <summary>
    ''' The CoreType is built directly, with BaseType set to the parameter type and without the
    ''' FZ.Freeze check that CreateFromObject performs.
    ''' </summary>
    Public Shared Widening Operator CType(value As Guid) As TypelessObject
        Dim ct As New CoreType
        ct.Value = value
        ct.BaseType = GetType(Guid)
        Return ct
    End Operator

    Public Shared Widening Operator CType(value As Int64) As TypelessObject
        Dim ct As New CoreType
        ct.Value = value
        ct.BaseType = GetType(Int64)
        Return ct
    End Operator

    Public Shared Widening Operator CType(value As DateTime) As TypelessObject
        Dim ct As New CoreType
        ct.Value = value
        ct.BaseType = GetType(DateTime)
        Return ct
    End Operator

    Public Shared Widening Operator CType(value As Integer) As TypelessObject
        Dim ct As New CoreType
        ct.Value = value
        ct.BaseType = GetType(Integer)
        Return ct
    End Operator

    Public Shared Widening Operator CType(value As Boolean) As TypelessObject
        Dim ct As New CoreType
        ct.Value = value
        ct.BaseType = GetType(Boolean)
        Return ct
    End Operator

    ''' <summary>
    ''' A null string converts to Nothing rather than to a CoreType wrapping null.
    ''' </summary>
    Public Shared Widening Operator CType(value As String) As TypelessObject
        If value Is Nothing Then Return Nothing

        Dim ct As New CoreType
        ct.Value = value
        ct.BaseType = GetType(String)
        Return ct
    End Operator

#End Region

End Class

''' <summary>
''' Holds the source enum's type name, member name and numeric value, so it can be compared without
''' loading the enum type.
''' </summary>
Public Class EnumType
    Inherits TypelessObject
    Public OriginalType As String
    Public EnumName As String
    Public EnumValue As Long

    Public Overrides Function ToString() As String
        Return "EnumType of original type:" & OriginalType & "; Value = " & EnumName & " [" & EnumValue & "]"
    End Function

    Public Shared Narrowing Operator CType(value As EnumType) As String
        Return value.EnumName
    End Operator

    Public Shared Narrowing Operator CType(value As EnumType) As Integer
        Return CInt(value.EnumValue)
    End Operator

    Public Shared Narrowing Operator CType(value As EnumType) As Long
        Return value.EnumValue
    End Operator

    ''' <summary>
    ''' The comparison is by member name and ignores case, so "tuesday" equals a Tuesday EnumType.
    ''' </summary>
    Public Shared Operator =(a As EnumType, b As String) As Boolean
        Return String.Equals(a.EnumName, b, StringComparison.OrdinalIgnoreCase)
    End Operator

    Public Shared Operator <>(a As EnumType, b As String) As Boolean
        Return Not String.Equals(a.EnumName, b, StringComparison.OrdinalIgnoreCase)
    End Operator

    ''' <summary>
    ''' Only the numeric values are compared. The type of b is not checked against OriginalType, so
    ''' members of different enums with the same number compare equal.
    ''' </summary>
    Public Shared Operator =(a As EnumType, b As [Enum]) As Boolean
        Return a.EnumValue = [Enum].ToObject(b.GetType, b)
    End Operator

    Public Shared Operator <>(a As EnumType, b As [Enum]) As Boolean
        Return Not a.EnumValue = [Enum].ToObject(b.GetType, b)
    End Operator

    ''' <summary>
    ''' Two EnumType values are equal when their numbers match, regardless of name or OriginalType.
    ''' </summary>
    Public Shared Operator =(a As EnumType, b As EnumType) As Boolean
        Return a.EnumValue = b.EnumValue
    End Operator

    Public Shared Operator <>(a As EnumType, b As EnumType) As Boolean
        Return Not a.EnumValue = b.EnumValue
    End Operator

End Class

Public Class ComplexType
    Inherits TypelessObject

    Public OriginalType As String
    ''' <summary>
    ''' Property names are case-insensitive, so "name" and "Name" refer to one entry.
    ''' </summary>
    Public Properties As New Dictionary(Of String, TypelessObject)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' A missing name throws KeyNotFoundException from the dictionary, unlike the ComplexDictionary
    ''' indexer, which returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property [Property](ByVal propName As String) As Object
        Get
            Dim tl = Properties(propName)

            Return tl
        End Get
    End Property

    ''' <summary>
    ''' Only a CoreType entry is unwrapped, to its raw Value. Any other entry, including Nothing, is
    ''' returned as the stored object, and a missing name throws.
    ''' </summary>
    Public ReadOnly Property PropValue(ByVal propName As String) As Object
        Get
            If TypeOf (Properties(propName)) Is CoreType Then
                Return Properties(propName).ToCoreType.Value
            ElseIf TypeOf (Properties(propName)) Is ComplexType Then
                Return Properties(propName).ToComplexType()
            ElseIf TypeOf (Properties(propName)) Is ComplexList Then
                Return Properties(propName).ToComplexList()
            ElseIf TypeOf (Properties(propName)) Is ComplexCollection Then
                Return Properties(propName).ToComplexCollection()
            ElseIf TypeOf (Properties(propName)) Is ComplexEnumerable Then
                Return Properties(propName).ToComplexEnumerable()
            Else
                Return Properties(propName)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Prints one line per property. Nested values insert their own multi-line ToString output
    ''' after the key.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.AppendLine("ComplexType of original type: " & OriginalType)
        For Each kvp In Properties
            If kvp.Value Is Nothing Then
                sb.AppendLine(kvp.Key & ": <NULL>")
            Else
                sb.AppendLine(kvp.Key & ": " & kvp.Value.ToString)
            End If
        Next

        Return sb.ToString
    End Function
End Class

Public Class ComplexEnumerable
    Inherits ComplexType
    Implements IEnumerable(Of TypelessObject)

    ''' <summary>
    ''' The shared backing list for enumerables, collections and lists. TypelessObject fills it
    ''' through Protected Friend access, and items may be Nothing.
    ''' </summary>
    Protected Friend _values As New List(Of TypelessObject)

    ''' <summary>
    ''' The non-generic enumerator delegates to the typed one, so both walk the same list.
    ''' </summary>
    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return _values.Count
        End Get
    End Property

    ''' <summary>
    ''' The runtime type name labels subclasses correctly. Only the items are printed, not the
    ''' inherited Properties.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.AppendLine(Me.GetType.Name & " of original type: " & OriginalType)
        For Each item In _values
            If item Is Nothing Then
                sb.AppendLine("<NULL>")
            Else
                sb.AppendLine(item.ToString)
            End If
        Next

        Return sb.ToString
    End Function

    Public Function GetEnumerator() As IEnumerator(Of TypelessObject) Implements IEnumerable(Of TypelessObject).GetEnumerator
        Return _values.GetEnumerator
    End Function
End Class

Public Class ComplexCollection
    Inherits ComplexEnumerable
    ''' <summary>
    ''' Each read copies the list into a new array, so changing the array leaves the collection
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property Items As TypelessObject()
        Get
            Return _values.ToArray
        End Get
    End Property
End Class

Public Class ComplexList
    Inherits ComplexCollection

    ''' <summary>
    ''' An out-of-range index throws ArgumentOutOfRangeException from the underlying List.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As TypelessObject
        Get
            Return _values(index)
        End Get
    End Property

    ''' <summary>
    ''' The same filter is passed to every element, and the elements keep the order of the input
    ''' collection.
    ''' </summary>
    Friend Shared Function PSObjectsToComplexList(psObjects As Collection(Of PSObject), propsToInclude As HashSet(Of String)) As ComplexList
        Dim cl As New ComplexList
        For Each pso In psObjects
            cl._values.Add(TypelessObject.CreateFromPSObject(pso, propsToInclude))
        Next
        Return cl
    End Function

    ''' <summary>
    ''' This narrowing conversion applies no property filter.
    ''' </summary>
    Public Shared Narrowing Operator CType(psObjects As Collection(Of PSObject)) As ComplexList
        Return PSObjectsToComplexList(psObjects, Nothing)
    End Operator
End Class

Public Class ComplexDictionary
    Inherits ComplexType

    ''' <summary>
    ''' Keys use the default case-sensitive comparer, unlike the case-insensitive Properties
    ''' dictionary.
    ''' </summary>
    Friend _dict As New Dictionary(Of String, TypelessObject)

    ''' <summary>
    ''' A missing key returns Nothing instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Value(key As String) As Object
        Get
            If _dict.ContainsKey(key) Then
                Return _dict.Item(key)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Values and Keys each copy the dictionary into a new array. Taken with no change in between,
    ''' they list entries in the same order.
    ''' </summary>
    Public ReadOnly Property Values As Object()
        Get
            Return _dict.Values.ToArray
        End Get
    End Property

    Public ReadOnly Property Keys As String()
        Get
            Return _dict.Keys.ToArray
        End Get
    End Property


    ''' <summary>
    ''' Unlike the ComplexType ToString, only the dictionary entries are printed, not the inherited
    ''' Properties.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.AppendLine("ComplexDictionary of original type: " & OriginalType)
        For Each kvp In _dict
            If kvp.Value Is Nothing Then
                sb.AppendLine(kvp.Key & ": <NULL>")
            Else
                sb.AppendLine(kvp.Key & ": " & kvp.Value.ToString)
            End If
        Next

        Return sb.ToString
    End Function

End Class
