Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
''' <summary>
''' Turns proxy objects into plain .NET values and objects. Value unwraps a TypelessObject into its
''' underlying payload. PropsToFields copies a ComplexType's properties into the public fields of a
''' target object through reflection. For each property it first picks a branch by the proxy kind of
''' the value (CoreType, EnumType, ComplexEnumerable or anything else), then converts by the field's
''' declared type. Nested complex values and lists of them are built only when the target type, or
''' the list's element type, declares a public Shared op_Implicit that takes a ComplexType.
''' </summary>
Public Module Extensions

    <Extension>
    Public Function Value(obj As TypelessObject)
        If TypeOf obj Is CoreType Then
            Return DirectCast(obj, CoreType).Value
        ElseIf TypeOf obj Is ComplexEnumerable Then
            Return DirectCast(obj, ComplexEnumerable)._values
        ElseIf TypeOf obj Is ComplexType Then
            Return DirectCast(obj, ComplexType).Properties
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Fills returnObject in place and returns nothing. Any combination of proxy kind and field
    ''' type that no branch handles leaves that field as it was, so a partly filled object is a
    ''' normal result rather than an error.
    ''' </summary>
    <Extension>
    Public Sub PropsToFields(obj As Proxies.ComplexType, returnObject As Object)

        ' Names are matched case-insensitively, and only public instance fields are filled;
        ' properties of returnObject are ignored. ToDictionary throws if two public fields differ
        ' only in case.
        Dim fields = returnObject.GetType().GetFields(Reflection.BindingFlags.Public Or _
                                                      Reflection.BindingFlags.Instance).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)

        ' Properties with no matching field are skipped without error.
        For Each prop In obj.Properties

            If fields.ContainsKey(prop.Key) Then

                ' The proxy kind is tested in a fixed order: CoreType, then EnumType, then
                ' ComplexEnumerable. Anything else falls to the op_Implicit fallback at the end.
                If TypeOf prop.Value Is Proxies.CoreType Then

                    Dim val As Object = DirectCast(prop.Value, Proxies.CoreType).Value

                    ' Only an exact runtime type match is copied as is. An Integer value for a
                    ' Long field falls through and leaves the field unchanged. val must not be
                    ' Nothing here, or GetType throws.
                    If val.GetType() Is fields(prop.Key).FieldType Then

                        ' For example, a Guid value and a Guid field take this path. A Guid value
                        ' with a String field instead reaches the String branch below.
                        fields(prop.Key).SetValue(returnObject, val)

                    ElseIf fields(prop.Key).FieldType Is GetType(String) Then 'we are likely to specify strings as property type

                        ' Primitives, DateTime and Guid become text through ToString, so DateTime
                        ' follows the current culture. Other types, such as Decimal, leave the
                        ' field unchanged.
                        If val.GetType().IsPrimitive Then

                            ' For example, an Integer 42 gives "42", and a Boolean True gives
                            ' "True".
                            fields(prop.Key).SetValue(returnObject, val.ToString())

                        ElseIf TypeOf val Is DateTime Then

                            fields(prop.Key).SetValue(returnObject, val.ToString())

                        ElseIf TypeOf val Is Guid Then

                            fields(prop.Key).SetValue(returnObject, val.ToString())

                        End If

                    ElseIf fields(prop.Key).FieldType Is GetType(List(Of Guid)) Then

                        ' A List(Of Guid) field accepts a sequence, a single Guid, or a single
                        ' string that contains a GUID-shaped substring.
                        Dim l As New List(Of Guid)()

                        If TypeOf val Is System.Collections.IEnumerable AndAlso Not TypeOf val Is String Then

                            For Each n In DirectCast(val, System.Collections.IEnumerable)

                                ' Elements that are neither Guid nor a matching string are dropped
                                ' silently, so the list can end up shorter than the source.
                                If TypeOf n Is Guid Then

                                    l.Add(n)

                                ElseIf TypeOf n Is String AndAlso Regex.IsMatch(n.ToString(), "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase) Then

                                    ' The pattern has no anchors, so text around the GUID is
                                    ' allowed. Regex.Match takes only the first match, so a string
                                    ' holding two GUIDs adds just one.
                                    l.Add(New Guid(Regex.Match(n.ToString(), "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase).Value))

                                End If

                            Next

                        ElseIf TypeOf val Is Guid Then

                            l.Add(val)

                        ElseIf TypeOf val Is String AndAlso Regex.IsMatch(val.ToString(), "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase) Then

                            l.Add(New Guid(Regex.Match(val.ToString(), "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase).Value))

                        End If

                        ' The field is always replaced, even with an empty list when nothing
                        ' matched.
                        fields(prop.Key).SetValue(returnObject, l)

                    ElseIf fields(prop.Key).FieldType Is GetType(List(Of String)) Then

                        ' A List(Of String) field accepts either a non-string sequence or a single
                        ' string.
                        Dim l As New List(Of String)()

                        If TypeOf val Is System.Collections.IEnumerable AndAlso Not TypeOf val Is String Then

                            For Each n In DirectCast(val, System.Collections.IEnumerable)

                                ' A Nothing element makes ToString throw NullReferenceException,
                                ' which ends the whole copy.
                                l.Add(n.ToString())

                            Next

                            fields(prop.Key).SetValue(returnObject, l)

                        ElseIf TypeOf val Is String Then

                            l.Add(CType(val, String))

                            ' If val is neither enumerable nor String, the field keeps its
                            ' previous value.
                            fields(prop.Key).SetValue(returnObject, l)

                        End If

                    End If

                ElseIf TypeOf prop.Value Is Proxies.EnumType Then

                    ' An EnumType copies its EnumName to String fields and its EnumValue to the
                    ' numeric and enum field types listed here. Other field types are left
                    ' unchanged.
                    If fields(prop.Key).FieldType Is GetType(String) Then

                        fields(prop.Key).SetValue(returnObject, DirectCast(prop.Value, Proxies.EnumType).EnumName)

                    ElseIf fields(prop.Key).FieldType Is GetType(Long) Then

                        fields(prop.Key).SetValue(returnObject, DirectCast(prop.Value, Proxies.EnumType).EnumValue)

                    ElseIf fields(prop.Key).FieldType Is GetType(Integer) Then

                        ' CType throws OverflowException when EnumValue is outside the target
                        ' range, unless integer overflow checks are turned off.
                        fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, Integer))

                    ElseIf fields(prop.Key).FieldType Is GetType(UInt32) Then

                        fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, UInt32))

                    ElseIf fields(prop.Key).FieldType Is GetType(UInt64) Then

                        fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, UInt64))

                    ElseIf fields(prop.Key).FieldType Is GetType(Byte) Then

                        fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, Byte))

                    ElseIf fields(prop.Key).FieldType Is GetType(Int16) Then

                        fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, Int16))

                    ElseIf fields(prop.Key).FieldType Is GetType(UInt16) Then

                        fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, UInt16))

                    ElseIf GetType(System.Enum).IsAssignableFrom(fields(prop.Key).FieldType) Then

                        ' The value is converted to the enum's underlying type before SetValue.
                        ' Enums whose underlying type is SByte or ULong match no branch, so their
                        ' fields keep their previous value.
                        If System.Enum.GetUnderlyingType(fields(prop.Key).FieldType) Is GetType(Byte) Then

                            fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, Byte))

                        ElseIf System.Enum.GetUnderlyingType(fields(prop.Key).FieldType) Is GetType(Integer) Then

                            fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, Integer))

                        ElseIf System.Enum.GetUnderlyingType(fields(prop.Key).FieldType) Is GetType(UInt32) Then

                            fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, UInt32))

                        ElseIf System.Enum.GetUnderlyingType(fields(prop.Key).FieldType) Is GetType(Long) Then

                            fields(prop.Key).SetValue(returnObject, DirectCast(prop.Value, Proxies.EnumType).EnumValue)

                        ElseIf System.Enum.GetUnderlyingType(fields(prop.Key).FieldType) Is GetType(Short) Then

                            fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, Short))

                        ElseIf System.Enum.GetUnderlyingType(fields(prop.Key).FieldType) Is GetType(UInt16) Then

                            fields(prop.Key).SetValue(returnObject, CType(DirectCast(prop.Value, Proxies.EnumType).EnumValue, UInt16))

                        End If

                    End If

                ElseIf TypeOf prop.Value Is Proxies.ComplexEnumerable Then

                    ' For a ComplexEnumerable, the list element type of the field decides how each
                    ' element is converted. A new list always replaces the field.
                    If fields(prop.Key).FieldType Is GetType(List(Of String)) Then

                        Dim l As New List(Of String)()

                        ' Elements that are neither CoreType nor EnumType are skipped.
                        For Each n In DirectCast(prop.Value, Proxies.ComplexEnumerable)

                            If TypeOf n Is Proxies.CoreType Then

                                ' A CoreType whose Value is Nothing throws here.
                                l.Add(DirectCast(n, Proxies.CoreType).Value.ToString())

                            ElseIf TypeOf n Is Proxies.EnumType Then

                                l.Add(DirectCast(n, Proxies.EnumType).EnumName)

                            End If

                        Next

                        fields(prop.Key).SetValue(returnObject, l)

                    ElseIf fields(prop.Key).FieldType Is GetType(List(Of Guid)) Then

                        Dim l As New List(Of Guid)()

                        For Each n In DirectCast(prop.Value, Proxies.ComplexEnumerable)

                            ' EnumType elements and nested complex elements are skipped in the
                            ' Guid list.
                            If TypeOf n Is Proxies.CoreType Then

                                ' A string element that contains no GUID-shaped text is skipped,
                                ' so the list can be shorter than the source sequence.
                                If TypeOf DirectCast(n, Proxies.CoreType).Value Is Guid Then

                                    l.Add(DirectCast(n, Proxies.CoreType).Value)

                                ElseIf TypeOf DirectCast(n, Proxies.CoreType).Value Is String AndAlso Regex.IsMatch(DirectCast(n, Proxies.CoreType).Value, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase) Then

                                    l.Add(New Guid(Regex.Match(DirectCast(n, Proxies.CoreType).Value.ToString(), "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase).Value))

                                End If

                            End If

                        Next

                        fields(prop.Key).SetValue(returnObject, l)

                    ElseIf fields(prop.Key).FieldType Is GetType(List(Of Integer)) Then

                        Dim l As New List(Of Integer)()

                        For Each n In DirectCast(prop.Value, Proxies.ComplexEnumerable)

                            ' EnumType items go in by value. Every other element must be a CoreType
                            ' here, because this DirectCast throws InvalidCastException on any other proxy.
                            If TypeOf n Is Proxies.EnumType Then

                                l.Add(CType(DirectCast(n, Proxies.EnumType).EnumValue, Integer))

                            ElseIf TypeOf DirectCast(n, Proxies.CoreType).Value Is Integer Then

                                ' Only a boxed Integer is taken as is. A Long or Double element
                                ' matches neither this test nor the string test, so it is dropped.
                                l.Add(DirectCast(n, Proxies.CoreType).Value)

                            ElseIf TypeOf DirectCast(n, Proxies.CoreType).Value Is String AndAlso IsNumeric(DirectCast(n, Proxies.CoreType).Value) Then

                                ' CDbl parses with the current culture, like IsNumeric, and CInt
                                ' then rounds to even. "12.6" gives 13 and "12.5" gives 12.
                                l.Add(CInt(CDbl(DirectCast(n, Proxies.CoreType).Value)))

                            End If

                        Next

                        fields(prop.Key).SetValue(returnObject, l)

                    ElseIf fields(prop.Key).FieldType.IsGenericType AndAlso fields(prop.Key).FieldType.Name.StartsWith("List") Then

                        ' This catches any other generic type whose name starts with "List", for
                        ' example List(Of T), whose Name is "List`1". For a List(Of Widget), the
                        ' list is built only if Widget declares an op_Implicit from ComplexType.
                        Dim enclosedType As Type() = fields(prop.Key).FieldType.GetGenericArguments()

                        ' A nonzero Length converts to True.
                        If Not enclosedType Is Nothing AndAlso enclosedType.Length Then

                            ' The search covers only the element type's public Shared methods, so
                            ' a conversion operator declared elsewhere is not found.
                            Dim methods = enclosedType(0).GetMethods(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public).Where(Function(__) __.Name = "op_Implicit")

                            For Each m In methods

                                ' The first op_Implicit that has a ComplexType parameter is used.
                                ' The Exit For below stops the search, so later overloads are
                                ' never tried.
                                If m.GetParameters().Any(Function(__) __.ParameterType Is GetType(Proxies.ComplexType)) Then

                                    ' A new list replaces any list already in the field.
                                    Dim o As Object = Activator.CreateInstance(fields(prop.Key).FieldType)

                                    ' Elements keep the order of the source sequence.
                                    For Each m2 In DirectCast(prop.Value, Proxies.ComplexEnumerable)

                                        ' Each element is passed unconverted, so Invoke fails on
                                        ' elements that the operator's parameter cannot accept.
                                        ' The late-bound add needs Option Strict Off.
                                        o.add(m.Invoke(Nothing, New Object() {m2}))

                                    Next

                                    ' When no matching operator exists, this line is never reached
                                    ' and the field keeps its previous value.
                                    fields(prop.Key).SetValue(returnObject, o)

                                    Exit For

                                End If

                            Next

                        End If

                    End If

                Else

                    ' This covers values that are none of the handled proxy kinds. The field type
                    ' itself must supply an op_Implicit from ComplexType.
                    If Not prop.Value Is Nothing Then

                        ' The field's own type is searched here, not a list element type. The
                        ' operator must be public and Shared on that type.
                        Dim t = fields(prop.Key).FieldType
                        Dim methods = t.GetMethods(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public).Where(Function(__) __.Name = "op_Implicit")

                        ' This starts False and is set only when a conversion has been stored.
                        Dim implicitCastFound As Boolean

                        For Each m As Reflection.MethodInfo In methods

                            If m.GetParameters().Any(Function(__) __.ParameterType Is GetType(Proxies.ComplexType)) Then

                                ' prop.Value is passed as is. If it is not a ComplexType, Invoke
                                ' throws instead of skipping the field.
                                fields(prop.Key).SetValue(returnObject, m.Invoke(Nothing, New Object() {prop.Value}))

                                ' This flag controls only the debugger Stop below. It does not
                                ' change the copy itself.
                                implicitCastFound = True

                                Exit For

                            End If

                        Next

                        ' When no conversion exists, Stop breaks into an attached debugger and the
                        ' field is left unchanged.
                        If Not implicitCastFound AndAlso (prop.Value IsNot Nothing) AndAlso Debugger.IsAttached Then Stop

                    End If

                End If

            End If

        Next

    End Sub

End Module
