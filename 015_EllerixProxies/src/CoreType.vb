''' <summary>
''' A class to wrap core type inside..
''' </summary>
''' <remarks></remarks>
Public Class CoreType
    Inherits TypelessObject

    ''' <summary>
    ''' Runtime type recorded for Value; none of the equality operators below look at it.
    ''' </summary>
    Public BaseType As Type
    Public Value As Object

    'Need this to serialize...

    Friend Sub New()
    End Sub

    Public Sub New(ByVal BaseType As Type, ByVal value As Object)
        Me.BaseType = BaseType
        Me.Value = value
    End Sub


    Public Overrides Function ToString() As String
        Return Value.ToString
    End Function

    ''' <summary>
    ''' Wraps the exception object itself, and BaseType is its runtime type, so an
    ''' ArgumentException gives ArgumentException rather than Exception.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal x As Exception) As CoreType
        Return New CoreType(x.GetType, x)
    End Operator

#Region "Operators"

    ''' <summary>
    ''' Value is typed Object, so this and the other comparisons are late-bound and follow the
    ''' runtime type of Value.
    ''' </summary>
    Public Shared Operator =(ByVal a As CoreType, ByVal b As String) As Boolean
        Try
            Return a.Value = b
        Catch ex As InvalidCastException
            Return False
        End Try
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As String) As Boolean
        Return Not (a = b)
    End Operator

    Public Shared Operator =(ByVal a As CoreType, ByVal b As Integer) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As Integer) As Boolean
        Return a.Value <> b
    End Operator

    Public Shared Operator =(ByVal a As CoreType, ByVal b As Long) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As Long) As Boolean
        Return a.Value <> b
    End Operator


    Public Shared Operator =(ByVal a As CoreType, ByVal b As UInteger) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As UInteger) As Boolean
        Return a.Value <> b
    End Operator

    Public Shared Operator =(ByVal a As CoreType, ByVal b As Short) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As Short) As Boolean
        Return a.Value <> b
    End Operator
    ''' <summary>
    ''' A String value is matched against the enum name, so "Running" equals State.Running; any
    ''' other value is compared with the boxed enum.
    ''' </summary>
    Public Shared Operator =(ByVal a As CoreType, ByVal b As [Enum]) As Boolean
        If TypeOf a.Value Is String Then
            Return a.Value = b.ToString
        End If
        Return a.Value = [Enum].ToObject(b.GetType, b)
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As [Enum]) As Boolean
        ' Defined through = so the name-or-value rule above applies here as well.
        Return Not a = b
    End Operator

    ''' <summary>
    ''' Only the wrapped values are compared, so two wrappers with different BaseType can still
    ''' be equal.
    ''' </summary>
    Public Shared Operator =(ByVal a As CoreType, ByVal b As CoreType) As Boolean
        Return a.Value = b.Value
    End Operator

    Public Shared Operator <>(ByVal a As CoreType, ByVal b As CoreType) As Boolean
        Return a.Value <> b.Value
    End Operator
#End Region

End Class
