''' <summary>
''' Wraps the shell32 FindExecutableA call to find the program associated with a file.
''' FindExecutable passes a 1025-character buffer and returns the trimmed path when the result code
''' is 32 or more, or else "Error: (code)". Any thrown exception is turned into an MmmException.
''' </summary>
Public NotInheritable Class NativeMethods

#Region "WinAPI"
    Private Declare Ansi Function FindExecutableA Lib "shell32.dll" (ByVal lpFile As String, _
     ByVal lpdirectory As String, _
     ByVal lpResult As String) As IntPtr
#End Region

    Private Sub New()
        ' can't instantiate...
    End Sub

    Public Shared Function FindExecutable(ByVal fileName As String) As String
        Try
            Dim ret As New String(" "c, 1025)
            Dim code As Long = 0
            Dim t As String = Nothing
            code = FindExecutableA(fileName, t, ret).ToInt64()

            If code >= 32 Then
                Return ret.TrimEnd()
            End If

            Return String.Format("Error: ({0})", code)
        Catch ex As Exception
            Throw New MMMCommon.ExceptionHandling.MmmException(ExceptionHandling.MmmException.UnableToFindAssociatedApplication)
        End Try
    End Function

End Class
