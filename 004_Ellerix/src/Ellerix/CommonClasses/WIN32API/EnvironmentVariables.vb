Imports System.Runtime.InteropServices
Imports System.Text

Namespace Ellerix.CommonClasses.WIN32API
''' <summary>
''' Changes made here affect only the current process and any child processes it starts afterwards.
''' </summary>
Friend Module EnvironmentVariables
    ''' <summary>
    ''' 32767 characters is the largest environment variable value Windows allows, so any existing
    ''' value fits. The buffer is shared by every read.
    ''' </summary>
    Private sb As New StringBuilder(32767)

#Region "WIN32 API Calls"
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, EntryPoint:="SetEnvironmentVariable", SetLastError:=True)> _
    Private Function SetEnvironmentVariable(ByVal lpName As String, ByVal lpValue As String) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, EntryPoint:="GetEnvironmentVariable", SetLastError:=True)> _
    Private Function GetEnvironmentVariable(ByVal lpName As String, ByVal lpValue As StringBuilder, ByVal size As Integer) As Integer
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, EntryPoint:="GetEnvironmentStrings", SetLastError:=True)> _
    Private Function GetEnvironmentStrings() As StringBuilder
    End Function

#End Region

    ' The getter retrieves the value of the environment variable name and
    ' returns the value as a string. If the environment variable does not exist
    ' it returns nothing.
    ' The setter sets or changes the value of the environment variable name. If the named
    ' environment variable doesn't exist, it will be created.
    Public Property Variable(ByVal Name As String, Optional ByVal ThrowExceptionOnFail As Boolean = False) As String
        Get
            Dim LastError As Integer
            Dim Ret As String

            ' Set the required capacity of the string 
            sb.Length = 32767

            ' A zero return means the variable is missing or the call failed. An existing variable
            ' with an empty value also returns zero, so it reads as Nothing.
            If GetEnvironmentVariable(Name, sb, 32767) Then
                Ret = sb.ToString
            Else
                ' Get the Last Error result from the Api call
                LastError = System.Runtime.InteropServices.Marshal.GetHRForLastWin32Error
                ' Should an exception be thrown ?
                If ThrowExceptionOnFail Then
                    System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(LastError)
                End If
                Ret = vbNullString
            End If
            Return Ret
        End Get
        Set(ByVal value As String)
            Dim ret As Boolean
            Dim LastError As Integer

            ' A null value would tell the API to delete the variable.
            If value Is Nothing Then value = ""

            ret = SetEnvironmentVariable(Name, value)

            If (ret = False) Then
                ' Get the Last Error result from the Api call
                LastError = System.Runtime.InteropServices.Marshal.GetHRForLastWin32Error
                ' Should an exception be thrown ?
                If ThrowExceptionOnFail Then System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(LastError)
            End If
        End Set
    End Property


End Module
End Namespace
