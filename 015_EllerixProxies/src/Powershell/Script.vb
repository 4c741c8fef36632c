Namespace Powershell

    ''' <summary>
    ''' A line of powershell code whose argument values are not written into the text but set as
    ''' session variables first, one per entry of ScriptVars, and removed afterwards.
    ''' </summary>
    Public Class Script
        Public ScriptText As String
        Public ScriptVars As New Dictionary(Of String, Object)
    End Class
End Namespace
