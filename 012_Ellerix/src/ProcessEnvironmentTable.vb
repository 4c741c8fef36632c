''' <summary>
''' The environment another process was started with. Here (Linux) it is read from
''' /proc/&lt;pid&gt;/environ; a variable that is not there reads as Nothing.
''' </summary>
Public Class ProcessEnvironmentTable
    Public Shared Function ReadEnvironmentVariables(ByVal process As Process) As Specialized.StringDictionary
        Dim result As New Specialized.StringDictionary
        Dim block = IO.File.ReadAllText("/proc/" & process.Id & "/environ")
        For Each entry In block.Split(ChrW(0))
            Dim eq = entry.IndexOf("="c)
            If eq > 0 Then result(entry.Substring(0, eq)) = entry.Substring(eq + 1)
        Next
        Return result
    End Function
End Class
