' Marks a class with the full name of a type it can be converted from, stored as a plain string.
Namespace Powershell
<AttributeUsage(AttributeTargets.Class)>
Public Class ConvertibleFromAttribute
    Inherits Attribute

    Private ReadOnly _convertFromType As String

    Public Sub New(ConvertFromType As Type)
        ' Throws if ConvertFromType is Nothing; otherwise only its FullName is kept.
        Me.New(ConvertFromType.FullName)
    End Sub

    Public Sub New(ConvertFromType As String)
        Me._convertFromType = ConvertFromType
    End Sub

    Public ReadOnly Property ConvertFromType As String
        Get
            Return _convertFromType
        End Get
    End Property
End Class
End Namespace
