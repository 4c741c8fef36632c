Imports System.Reflection

''' <summary>A type to freeze lives in an assembly outside the accepted set that was passed to Freeze.</summary>
<Serializable()>
Public Class UnsupportedAssemblyException
    Inherits Exception

    Public ReadOnly Property Assembly As Assembly

    Public Sub New(ByVal message As String, ByVal assembly As Assembly)
        MyBase.New(message)
        Me.Assembly = assembly
    End Sub
End Class

''' <summary>A thawed array element that holds an object was not followed by the ObjectEnd marker.</summary>
<Serializable()>
Public Class ObjectEndExpectedException
    Inherits Exception

    Public Sub New()
        MyBase.New("The end of an object was expected in the frozen data.")
    End Sub
End Class

''' <summary>A thawed array element was not followed by an element end marker; the message names the marker found.</summary>
<Serializable()>
Public Class EndOfArrayElementException
    Inherits Exception

    Public Sub New(ByVal marker As String)
        MyBase.New("The end of an array element was expected in the frozen data, found: " & marker)
    End Sub
End Class
