Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Maps the loosely typed object model (CoreType, EnumType, ComplexEnumerable, ComplexType) onto
''' plain .NET values and onto the public fields of ordinary objects, using reflection and late
''' binding.
''' </summary>
Public Module Extensions
    <Extension()>
    Public Function Value(obj As TypelessObject) As Object
        ' The checks run in order and the first match wins, so an object that passes more than one
        ' TypeOf test is handled by the earliest branch. Nothing, or any other subtype, falls
        ' through to return Nothing, because TypeOf on Nothing is False.
        If TypeOf (obj) Is CoreType Then
            Return CType(obj, CoreType).Value
        ElseIf TypeOf (obj) Is ComplexEnumerable Then
            Return CType(obj, ComplexEnumerable)._values
        ElseIf TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType).Properties
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Copies each entry of obj.Properties into the public instance field of returnObject with the
    ''' same name, ignoring case. A field is written only when a branch below can convert the value.
    ''' Properties with no matching field, and fields with no matching property, are left alone.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PropsToFields(obj As ComplexType, returnObject As Object)
        ' Two public fields whose names differ only by case make ToDictionary throw.
        Dim fields = returnObject.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
        ' Each property is handled on its own. A conversion exception stops the loop, leaving the
        ' fields already written in place and later ones untouched.
        For Each kv In obj.Properties
            ' Keys without a field are skipped silently, so extra properties in the source are
            ' harmless.
            If fields.ContainsKey(kv.Key) Then
                If TypeOf (kv.Value) Is CoreType Then
                    ' A CoreType whose Value is Nothing makes the GetType call below throw
                    ' NullReferenceException.
                    Dim rawValue = DirectCast(kv.Value, CoreType).Value
                    ' This is an exact type match with no widening. For example, an Integer 5
                    ' headed for a Long field fails here, and no later branch handles a Long
                    ' field, so the field stays unchanged.
                    If rawValue.GetType Is fields(kv.Key).FieldType Then
                        fields(kv.Key).SetValue(returnObject, rawValue)
                    ElseIf fields(kv.Key).FieldType Is GetType(String) Then
                        ' Decimal is not a primitive, so a Decimal headed for a String field
                        ' matches none of these tests and leaves the field unchanged. Double and
                        ' DateTime text follows the current culture.
                        If rawValue.GetType().IsPrimitive Then
                            fields(kv.Key).SetValue(returnObject, rawValue.ToString)
                        ElseIf TypeOf (rawValue) Is DateTime Then
                            fields(kv.Key).SetValue(returnObject, rawValue.ToString)
                        ElseIf TypeOf (rawValue) Is Guid Then
                            fields(kv.Key).SetValue(returnObject, rawValue.ToString)
                        End If
                    ElseIf fields(kv.Key).FieldType Is GetType(List(Of Guid)) Then
                        ' Accepts either a sequence of values or a single value. A single value
                        ' becomes a list of at most one element.
                        Dim res = New List(Of Guid)
                        ' String is excluded because it is itself IEnumerable of Char.
                        If TypeOf (rawValue) Is IEnumerable AndAlso Not TypeOf (rawValue) Is String Then
                            ' The loop is late-bound over an Object, so every element arrives as
                            ' Object.
                            For Each v In rawValue
                                If TypeOf (v) Is Guid Then
                                    res.Add(v)
                                ElseIf TypeOf (v) Is String AndAlso Regex.IsMatch(v.ToString, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase) Then
                                    ' Match takes only the first GUID-shaped substring, so text
                                    ' containing two GUIDs adds just the first.
                                    res.Add(New Guid(Regex.Match(v.ToString, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase).Value))
                                End If
                            Next
                        Else
                            If TypeOf (rawValue) Is Guid Then
                                res.Add(rawValue)
                            ElseIf TypeOf (rawValue) Is String AndAlso Regex.IsMatch(rawValue.ToString, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase) Then
                                res.Add(New Guid(Regex.Match(rawValue.ToString, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase).Value))
                            End If
                        End If
                        ' Set even when empty, replacing any earlier list.
                        fields(kv.Key).SetValue(returnObject, res)

                    ElseIf fields(kv.Key).FieldType Is GetType(List(Of String)) Then
                        Dim res = New List(Of String)
                        ' A raw value that is neither a string nor a sequence leaves the field
                        ' untouched.
                        If TypeOf (rawValue) Is IEnumerable AndAlso Not TypeOf (rawValue) Is String Then
                            ' Every element is turned into text. An element that is Nothing throws
                            ' NullReferenceException here.
                            For Each v In rawValue
                                res.Add(v.ToString)
                            Next
                            ' Unlike the Guid branch, this branch assigns the list only when the
                            ' raw value was a sequence or a single string.
                            fields(kv.Key).SetValue(returnObject, res)
                        ElseIf TypeOf (rawValue) Is String Then
                            res.Add(rawValue)
                            fields(kv.Key).SetValue(returnObject, res)
                        End If
                    End If

                ElseIf TypeOf (kv.Value) Is EnumType Then
                    ' Readback conversion of Enums into integer or asignment of enum
                    If fields(kv.Key).FieldType Is GetType(String) Then
                        ' For a String field the enum name is stored, not its numeric value.
                        fields(kv.Key).SetValue(returnObject, DirectCast(kv.Value, EnumType).EnumName)

                    ElseIf fields(kv.Key).FieldType Is GetType(Long) Then
                        ' The Long field takes EnumValue as it is. The branches after it narrow
                        ' the value to the field's exact type, because reflection does not convert
                        ' between numeric types.
                        fields(kv.Key).SetValue(returnObject, DirectCast(kv.Value, EnumType).EnumValue)
                    ElseIf fields(kv.Key).FieldType Is GetType(Integer) Then
                        ' The narrowing conversions throw OverflowException when EnumValue is out
                        ' of the target's range.
                        fields(kv.Key).SetValue(returnObject, CInt(DirectCast(kv.Value, EnumType).EnumValue))
                    ElseIf fields(kv.Key).FieldType Is GetType(UInteger) Then
                        fields(kv.Key).SetValue(returnObject, CUInt(DirectCast(kv.Value, EnumType).EnumValue))
                    ElseIf fields(kv.Key).FieldType Is GetType(ULong) Then
                        fields(kv.Key).SetValue(returnObject, CULng(DirectCast(kv.Value, EnumType).EnumValue))
                    ElseIf fields(kv.Key).FieldType Is GetType(Byte) Then
                        fields(kv.Key).SetValue(returnObject, CByte(DirectCast(kv.Value, EnumType).EnumValue))
                    ElseIf fields(kv.Key).FieldType Is GetType(Short) Then
                        fields(kv.Key).SetValue(returnObject, CShort(DirectCast(kv.Value, EnumType).EnumValue))
                    ElseIf fields(kv.Key).FieldType Is GetType(UShort) Then
                        fields(kv.Key).SetValue(returnObject, CUShort(DirectCast(kv.Value, EnumType).EnumValue))

                    ElseIf GetType(System.Enum).IsAssignableFrom(fields(kv.Key).FieldType) Then
                        ' Enums with an SByte or ULong underlying type match no branch and keep
                        ' their value.
                        If [Enum].GetUnderlyingType(fields(kv.Key).FieldType) Is GetType(Byte) Then
                            ' Each branch converts EnumValue to the enum's underlying type before
                            ' storing it in the enum-typed field.
                            fields(kv.Key).SetValue(returnObject, CByte(DirectCast(kv.Value, EnumType).EnumValue))
                        ElseIf [Enum].GetUnderlyingType(fields(kv.Key).FieldType) Is GetType(Integer) Then
                            fields(kv.Key).SetValue(returnObject, CInt(DirectCast(kv.Value, EnumType).EnumValue))
                        ElseIf [Enum].GetUnderlyingType(fields(kv.Key).FieldType) Is GetType(UInteger) Then
                            fields(kv.Key).SetValue(returnObject, CUInt(DirectCast(kv.Value, EnumType).EnumValue))
                        ElseIf [Enum].GetUnderlyingType(fields(kv.Key).FieldType) Is GetType(Long) Then
                            fields(kv.Key).SetValue(returnObject, DirectCast(kv.Value, EnumType).EnumValue)
                        ElseIf [Enum].GetUnderlyingType(fields(kv.Key).FieldType) Is GetType(Short) Then
                            fields(kv.Key).SetValue(returnObject, CShort(DirectCast(kv.Value, EnumType).EnumValue))
                        ElseIf [Enum].GetUnderlyingType(fields(kv.Key).FieldType) Is GetType(UShort) Then
                            fields(kv.Key).SetValue(returnObject, CUShort(DirectCast(kv.Value, EnumType).EnumValue))
                        End If

                    End If

                ElseIf TypeOf (kv.Value) Is ComplexEnumerable Then

                    ' CoreType items go in through ToString and EnumType items by name. Any other
                    ' item is dropped.
                    If fields(kv.Key).FieldType Is GetType(List(Of String)) Then
                        Dim res = New List(Of String)
                        For Each v In CType(kv.Value, ComplexEnumerable)
                            If TypeOf (v) Is CoreType Then
                                ' A CoreType item whose Value is Nothing throws
                                ' NullReferenceException on ToString.
                                res.Add(CType(v, CoreType).Value.ToString)
                            ElseIf TypeOf (v) Is EnumType Then
                                res.Add(CType(v, EnumType).EnumName)
                            End If
                        Next
                        fields(kv.Key).SetValue(returnObject, res)

                    ElseIf fields(kv.Key).FieldType Is GetType(List(Of Guid)) Then
                        ' Follows the same GUID rules as the single-value path above, but only for
                        ' CoreType items. EnumType items and other items are skipped.
                        Dim res = New List(Of Guid)
                        For Each v In CType(kv.Value, ComplexEnumerable)
                            If TypeOf (v) Is CoreType Then
                                If TypeOf (CType(v, CoreType).Value) Is Guid Then
                                    res.Add(CType(v, CoreType).Value)
                                ElseIf TypeOf (CType(v, CoreType).Value) Is String AndAlso Regex.IsMatch(CType(v, CoreType).Value, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase) Then
                                    res.Add(New Guid(Regex.Match(CType(v, CoreType).Value.ToString, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase).Value))
                                End If
                            End If
                        Next
                        fields(kv.Key).SetValue(returnObject, res)
                    ElseIf fields(kv.Key).FieldType Is GetType(List(Of Integer)) Then
                        Dim res = New List(Of Integer)
                        For Each v In CType(kv.Value, ComplexEnumerable)

                            ' EnumType items go in by value. Every other element must be a
                            ' CoreType, or the cast throws.
                            If TypeOf (v) Is EnumType Then
                                res.Add(CInt(CType(v, EnumType).EnumValue))
                            ElseIf TypeOf (CType(v, CoreType).Value) Is Integer Then
                                ' Only boxed Integer values are taken directly. Long, Short and
                                ' other numeric CoreType values match no branch and are dropped.
                                res.Add(CType(v, CoreType).Value)
                            ElseIf TypeOf (CType(v, CoreType).Value) Is String AndAlso IsNumeric(CType(v, CoreType).Value) Then
                                ' CDbl parses with the current culture, like IsNumeric, and returns a
                                ' Double, which is rounded into the Integer list.
                                ' For example, "12.7" adds 13.
                                res.Add(CDbl(CType(v, CoreType).Value))
                            End If

                        Next
                        fields(kv.Key).SetValue(returnObject, res)

                    ElseIf fields(kv.Key).FieldType.IsGenericType AndAlso fields(kv.Key).FieldType.Name.StartsWith("List") Then
                        Dim genericArgs = fields(kv.Key).FieldType.GetGenericArguments
                        If genericArgs IsNot Nothing AndAlso genericArgs.Length > 0 Then
                            ' Only implicit operators declared on the element type are looked for.
                            ' With none, the field stays unchanged.
                            Dim conversionMethods = genericArgs(0).GetMethods(BindingFlags.Static Or BindingFlags.Public).Where(Function(__) __.Name = "op_Implicit")
                            For Each m In conversionMethods
                                '' Convert the generic arguments if possible (ComplexType)
                                Dim parameters = m.GetParameters
                                ' The first operator that has a ComplexType parameter is used for
                                ' the whole list.
                                If parameters.Any(Function(__) __.ParameterType Is GetType(ComplexType)) Then
                                    ' Builds a new empty list of the field's exact type, so the
                                    ' field never shares a list with the source.
                                    Dim retList = Activator.CreateInstance(fields(kv.Key).FieldType)
                                    For Each e In CType(kv.Value, ComplexEnumerable)
                                        ' Add is late-bound. Each element is passed to the
                                        ' operator as it is, so an element of the wrong type makes
                                        ' Invoke throw ArgumentException.
                                        retList.add(m.Invoke(Nothing, {e}))
                                    Next

                                    fields(kv.Key).SetValue(returnObject, retList)
                                    ' Exit For stops after the first usable operator, so no other
                                    ' operator gets to rebuild the list.
                                    Exit For
                                End If
                            Next

                        End If

                    End If
                ElseIf kv.Value IsNot Nothing Then


                    ' Any other non-null value, such as a ComplexType, is converted only by an
                    ' op_Implicit on the field's type that takes a ComplexType.
                    Dim conversionMethods = fields(kv.Key).FieldType.GetMethods(BindingFlags.Public Or BindingFlags.Static).Where(Function(__) __.Name = "op_Implicit")

                    ' Starts as False. It turns True only when an operator has stored a converted
                    ' value.
                    Dim handled As Boolean
                    For Each m In conversionMethods
                        '' Convert the generic arguments if possible (ComplexType)
                        Dim parameters = m.GetParameters
                        If parameters.Any(Function(__) __.ParameterType Is GetType(ComplexType)) Then
                            ' The operator is static, hence the Nothing target. Its result is
                            ' stored as it is, and SetValue throws if the result does not fit the
                            ' field type.
                            Dim ad = m.Invoke(Nothing, {kv.Value})
                            fields(kv.Key).SetValue(returnObject, ad)
                            handled = True
                            ' Only the first operator that has a ComplexType parameter is tried.
                            Exit For
                        End If
                    Next

                    ' If nothing converted the value, the field is left unchanged and execution
                    ' stops in the debugger when one is attached.
                    If handled = False AndAlso kv.Value IsNot Nothing AndAlso Debugger.IsAttached Then
                        ' Break has no effect on the field's value. Without a debugger, the
                        ' unconverted property is skipped silently.
                        Debugger.Break()
                    End If
                End If
            End If
        Next
    End Sub
End Module
