Imports System.IO

Friend Class StreamHelper

    ''' <summary>Copies the source from its current position to its end into the destination.</summary>
    Public Shared Sub CopyTo(ByVal source As Stream, ByVal destination As Stream)
        source.CopyTo(destination)
    End Sub

End Class
