''' <summary>Specifies that the item won't be serialized.</summary>
Public Class IgnoreAttribute
    Inherits Attribute
    ''' <summary>Specifies that the item won't be serialized.</summary>
    Public Sub New()
    End Sub
End Class
