''' <summary>Represents an exception which has been normalized into a Typeless-accessible structure.</summary>
Public Class TypelessException
    Inherits TypelessObject

    Private _ex As SimplifiedException

    ''' <summary>
    ''' Callers must pass an exception, so public instances always get one through the other
    ''' constructor.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>Wraps an exceptino as a Typeless object.</summary>
    ''' <param name="ex">The exception you want represented Typelessly</param>
    Public Sub New(ex As SimplifiedException)
        _ex = ex
    End Sub

    ''' <summary>The rich error message for the exception.</summary>
    Public ReadOnly Property Message() As String
        Get
            ' If the constructor received Nothing, this member and ToString throw
            ' NullReferenceException.
            Return _ex.Message
        End Get
    End Property

    ''' <summary>The original source of the exception and a reference to the true object.</summary>
    Public ReadOnly Property Exception() As SimplifiedException
        Get
            Return _ex
        End Get
    End Property

    ''' <summary>Prints a full normalized stack-trace of the underlying exception.</summary>
    Public Overrides Function ToString() As String
        Return _ex.ToString()
    End Function

End Class
