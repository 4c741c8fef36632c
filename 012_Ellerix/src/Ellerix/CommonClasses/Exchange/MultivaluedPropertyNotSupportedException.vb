' Serializable exception type that adds nothing to Exception; its constructors only pass a
' message, an inner exception or serialized state to the base class.
Imports System.Runtime.Serialization

Namespace Ellerix.CommonClasses.Exchange
<Serializable()> Public Class MultivaluedPropertyNotSupportedException
    Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    ''' <summary>
    ''' Called when deserializing; the class has no fields of its own, so the base constructor
    ''' restores all of its state.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
End Namespace
