' Defines the 16-bit marker codes that the FZ class uses within its assembly. They are grouped
' into parallel Element, Field and Object families, each pairing a scalar and an array member for
' the same value kinds. The System.Security import is compiled in only when the NoSystemSecurity
' symbol is not defined.
#If Not NoSystemSecurity Then
Imports System.Security
#End If

Partial Public Class FZ
#Region "Enums"
#Disable Warning RECS0108 ' Warns about static fields in generic types
#Disable Warning RECS0062 ' Value type to object conversion can caused boxing at runtime
    ''' <summary>
    ''' No member has an explicit value, so each one equals its position counted from zero.
    ''' Inserting, removing or reordering a member shifts every later value and changes the meaning
    ''' of any stored or compared number. UShort leaves ample room beyond the current highest value,
    ''' 146.
    ''' </summary>
    Friend Enum Markers As UShort
        ''' <summary>
        ''' Unknown is 0, which is also the value a Markers variable holds before it is assigned.
        ''' </summary>
        Unknown
        BaseTypeStart
        ElementObjectStart
        ElementObjectEnd
        ElementArrayEnd
        ElementEnd
        ElementIsArray
        ElementIsBoolean
        ElementIsBooleanArray
        ElementIsByte
        ElementIsByteArray
        ElementIsByteArrayInObjectArray
        ElementIsChar
        ElementIsCharArray
        ElementIsDate
        ElementIsDateArray
        ElementIsDecimal
        ElementIsDecimalArray
        ElementIsDouble
        ElementIsDoubleArray
        ElementIsEmpty
        ElementIsException
        ElementIsGuid
        ElementIsGuidArray
        ElementIsInt16
        ElementIsInt16Array
        ElementIsInt32
        ElementIsInt32Array
        ElementIsInt64
        ElementIsInt64Array
        ElementIsLinkedRef
        ElementIsLinkedStr
        ElementIsObject
        ElementIsSByte
        ElementIsSByteArray
        ElementIsSecureString
        ElementIsSerialized
        ElementIsSingle
        ElementIsSingleArray
        ElementIsString
        ElementIsStringArray
        ElementIsType
        ElementIsTypeArray
        ElementIsUInt16
        ElementIsUInt16Array
        ElementIsUInt32
        ElementIsUInt32Array
        ElementIsUInt64
        ElementIsUInt64Array
        ''' <summary>
        ''' The Field family starts at 49 and repeats the Element family's kinds in the same order,
        ''' except that it has no counterpart of ElementIsByteArrayInObjectArray.
        ''' </summary>
        FieldObjectStart
        FieldObjectEnd
        FieldArrayEnd
        FieldEnd
        FieldIsArray
        FieldIsBoolean
        FieldIsBooleanArray
        FieldIsByte
        FieldIsByteArray
        FieldIsChar
        FieldIsCharArray
        FieldIsDate
        FieldIsDateArray
        FieldIsDecimal
        FieldIsDecimalArray
        FieldIsDouble
        FieldIsDoubleArray
        FieldIsEmpty
        FieldIsException
        FieldIsGuid
        FieldIsGuidArray
        FieldIsInt16
        FieldIsInt16Array
        FieldIsInt32
        FieldIsInt32Array
        FieldIsInt64
        FieldIsInt64Array
        FieldIsLinkedRef
        FieldIsLinkedStr
        FieldIsObject
        FieldIsSByte
        FieldIsSByteArray
        FieldIsSecureString
        FieldIsSerialized
        FieldIsSingle
        FieldIsSingleArray
        FieldIsString
        FieldIsStringArray
        FieldIsType
        FieldIsTypeArray
        FieldIsUInt16
        FieldIsUInt16Array
        FieldIsUInt32
        FieldIsUInt32Array
        FieldIsUInt64
        FieldIsUInt64Array
        ''' <summary>
        ''' The Object family begins at 95 and adds ObjectTypeName and ObjectTypeNameRef before its
        ''' per-kind members.
        ''' </summary>
        ObjectArrayEnd
        ObjectStart
        ObjectEnd
        ObjectTypeName
        ObjectTypeNameRef
        ObjectIsArray
        ObjectIsBoolean
        ObjectIsBooleanArray
        ObjectIsByte
        ObjectIsByteArray
        ObjectIsChar
        ObjectIsCharArray
        ObjectIsDate
        ObjectIsDateArray
        ObjectIsDecimal
        ObjectIsDecimalArray
        ObjectIsDouble
        ObjectIsDoubleArray
        ObjectIsEmpty
        ObjectIsException
        ObjectIsGuid
        ObjectIsGuidArray
        ObjectIsInt16
        ObjectIsInt16Array
        ObjectIsInt32
        ObjectIsInt32Array
        ObjectIsInt64
        ObjectIsInt64Array
        ObjectIsLinkedRef
        ObjectIsLinkedStr
        ObjectIsObject
        ObjectIsSByte
        ObjectIsSByteArray
        ObjectIsSecureString
        ObjectIsSerialized
        ObjectIsSingle
        ObjectIsSingleArray
        ObjectIsString
        ObjectIsStringArray
        ObjectIsType
        ObjectIsTypeArray
        ObjectIsUInt16
        ObjectIsUInt16Array
        ObjectIsUInt32
        ObjectIsUInt32Array
        ObjectIsUInt64
        ObjectIsUInt64Array
        ''' <summary>
        ''' These members come after all three families, so the CultureInfo and URI kinds take
        ''' values 142 to 146 instead of sitting inside their families. Adding new members only at
        ''' the end leaves every earlier value unchanged.
        ''' </summary>
        ObjectIsCultureInfo
        CultureInfoName
        ObjectIsURI
        FieldIsURI
        ElementIsURI
    End Enum
#Enable Warning RECS0062 ' Value type to object conversion can caused boxing at runtime
#Enable Warning RECS0108 ' Warns about static fields in generic types
#End Region
End Class
