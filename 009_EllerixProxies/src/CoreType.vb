''Represents a type used for passing CoreType(s), which are often expected.
''<example><code>
''TargetObject.DoSomeWork(CType("string", CoreType))
''TargetObject.DoSomeWork("string") =&gt; auto unwrapped to Proxies.CoreType
''</code></example> 
Public Class CoreType

    Inherits TypelessObject
    Public BaseType As Type
    Public Value As Object

    'CoreType support for auto-marshall parsing.
    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Neither argument is checked, so BaseType and Value may disagree.
    ''' </summary>
    Public Sub New(BaseType As Type, value As Object)
        Me.BaseType = BaseType
        Me.Value = value
    End Sub

    Public Overrides Function ToString() As String
        ' Value must not be Nothing here, because this calls ToString on it.
        Return Value.ToString()
    End Function

    ''' <summary>Wraps an exception as a CoreType, keeping the exception's own type as the base type.</summary>
    Public Shared Widening Operator CType(x As Exception) As CoreType
        ' BaseType is the runtime type, so an ArgumentException gets ArgumentException as its base
        ' type, not Exception.
        Return New CoreType(x.GetType(), x)
    End Operator

#Region "Overloaded Operators"

    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is equivilent to a string.</summary>
    Public Shared Operator =(a As CoreType, b As String) As Boolean
        ' Value is Object, so this comparison is late-bound and its result depends on the type of
        ' the stored value at run time. A Nothing operand a throws.
        Try
            Return a.Value = b
        Catch ex As InvalidCastException
            Return False
        End Try
    End Operator
    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is NOT equivilent to a string.</summary>
    Public Shared Operator <>(a As CoreType, b As String) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is equivilent to an integer.</summary>
    Public Shared Operator =(a As CoreType, b As Integer) As Boolean
        Return a.Value = b
    End Operator
    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is NOT equivilent to an integer.</summary>
    Public Shared Operator <>(a As CoreType, b As Integer) As Boolean
        Return Not (a.Value = b)
    End Operator

    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is equivilent to an integer64.</summary>
    Public Shared Operator =(a As CoreType, b As Int64) As Boolean
        Return a.Value = b
    End Operator
    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is NOT equivilent to an integer64.</summary>
    Public Shared Operator <>(a As CoreType, b As Int64) As Boolean
        Return Not (a.Value = b)
    End Operator

    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is equivilent to an unsigned integer.</summary>
    Public Shared Operator =(a As CoreType, b As UInteger) As Boolean
        Return a.Value = b
    End Operator
    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is NOT equivilent to an unsigned integer.</summary>
    Public Shared Operator <>(a As CoreType, b As UInteger) As Boolean
        Return Not (a.Value = b)
    End Operator


    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is equivilent to a short.</summary>
    Public Shared Operator =(a As CoreType, b As Int16) As Boolean
        Return a.Value = b
    End Operator
    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is NOT equivilent to a short.</summary>
    Public Shared Operator <>(a As CoreType, b As Int16) As Boolean
        Return Not (a.Value = b)
    End Operator

    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is equivilent to an Enum with the same type or names.</summary>
    Public Shared Operator =(a As CoreType, b As [Enum]) As Boolean

        ' A string Value is compared with the enum's name, so Value "Basic" equals
        ' PowershellAuthTypes.Basic, but Value "1" does not.
        If TypeOf (a.Value) Is String Then
            Return a.Value = b.ToString()
        Else
            ' Any other Value is compared late-bound with a boxed enum of b's own type, which
            ' compares the underlying numbers: Value 1 equals Basic (1).
            Return a.Value = [Enum].ToObject(b.[GetType](), b)
        End If
    End Operator

    ''' <summary>Returns true of the underlying CoreType, (which primitives behave like), is NOT equivilent to an Enum type.</summary>
    Public Shared Operator <>(a As CoreType, b As [Enum]) As Boolean
        ' This reuses the enum operator, so the string and numeric branches both apply here too.
        Return Not a = b
    End Operator

    ''' <summary>Returns true of the two underlying base-types are equivilent to one another.</summary>
    Public Shared Operator =(a As CoreType, b As CoreType) As Boolean
        ' Both values are compared late-bound, so the outcome depends on the runtime types of both
        ' stored values.
        Return a.Value = b.Value
    End Operator

    ''' <summary>Returns true of the two underlying base-types are NOT equivilent to one another.</summary>
    Public Shared Operator <>(a As CoreType, b As CoreType) As Boolean
        Return a.Value <> b.Value
    End Operator

#End Region
End Class
