' Stand-in for MSOLProxy.exe, the process in which the PowerShell proxy (015) runs the MSOnline
' module. It serves one session on the mailslot the proxy names, answers on the slot named after
' the session, and runs the MSOnline commands against the tenant file (Tenant.vb) instead of the
' online service. Sign-in is not rebuilt: any account connects.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Net
Imports System.Threading
Imports Ellerix.Proxies
Imports Ellerix.Proxies.Powershell
Imports Ellerix.Proxies.ЛИСЭНСЬ

Module MSOLProxy

    Private _instanceID As Guid
    Private WithEvents _in As MailSlotReader
    Private _out As MailSlotWriter
    Private _userName As String
    Private ReadOnly _variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _exit As New ManualResetEvent(False)

    Sub Main()
        Dim id As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Command(), "/msolInstanceID=([0-9a-f-]{36})", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Not id.Success Then Return

        _instanceID = New Guid(id.Groups(1).Value)
        _in = New MailSlotReader(New SlotName("Powershell.MSOLProxy.SlotIn.v1.0.0.0-" & _instanceID.ToString()))
        _in.Start()

        _exit.WaitOne()
        Environment.Exit(0)
    End Sub

    Private Sub _in_DataArrived(ByVal Data() As Byte) Handles _in.DataArrived
        Dim m As Method = TryCast(FZ.Thaw(Data), Method)
        If m Is Nothing Then Return

        Dim ret As [Return]
        SyncLock _variables
            ret = DoMethod(m)
        End SyncLock

        ' The proxy waits for no answer to a disconnect or a shutdown.
        If ret Is Nothing Then Return
        ' The session's reply slot is opened by the proxy once this slot is there.
        If _out Is Nothing Then _out = New MailSlotWriter(_instanceID.ToString(), 0)
        _out.WriteData(CType(ret, Byte()), False)
    End Sub

    Private Function DoMethod(ByVal m As Method) As [Return]
        Try
            Select Case m.MethodType
                Case Method.Methods.ConnectToMSOLProxy
                    Return New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, _instanceID, "MSOnline session process ready.")
                Case Method.Methods.ConnectMSOnline
                    _userName = CStr(m.MethodParameters("username"))
                    Return New [Return](GetType(String), HttpStatusCode.OK, m.MethodID, _instanceID, "Connected to MSOnline as '" & _userName & "'.")
                Case Method.Methods.DisconnectMSOnline
                    _userName = Nothing
                    Return Nothing
                Case Method.Methods.ShutdownProxy
                    _exit.Set()
                    Return Nothing
                Case Method.Methods.SetVariable
                    _variables(CStr(m.MethodParameters("varname"))) = m.MethodParameters("value")
                    Return New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                Case Method.Methods.RemoveVariable
                    Return New [Return](GetType(Boolean), HttpStatusCode.OK, m.MethodID, m.SessionID, _variables.Remove(CStr(m.MethodParameters("varname"))))
                Case Method.Methods.RunMSOnlinePowershellScript
                    If _userName Is Nothing Then Throw New PowerShellException("You must call the Connect-MsolService cmdlet before calling any other cmdlets.", "", "OperationStopped", "MicrosoftOnlineException", "", "")
                    Return ResultReturn(m, Tenant.Run(CStr(m.MethodParameters("script")), _variables))
                Case Else
                    Return New [Return](GetType(String), HttpStatusCode.NotImplemented, m.MethodID, m.SessionID, "The MSOnline session process does not serve '" & m.MethodType.ToString() & "'.")
            End Select
        Catch ex As PowerShellException
            Return New [Return](GetType(PowerShellException), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(ex, CoreType))
        Catch ex As Exception
            ' The proxy waits for an answer, so a fault of this process comes back as one too.
            Return New [Return](GetType(Exception), HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New Exception(ex.Message), CoreType))
        End Try
    End Function

    ''' <summary>
    ''' The results go back as the proxy returns those of an Exchange command.
    ''' </summary>
    Private Function ResultReturn(ByVal m As Method, ByVal results As List(Of Object)) As [Return]
        If CBool(m.MethodParameters("returnproperties")) AndAlso results.Count > 0 Then
            Dim propsToGet As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If m.MethodParameters.ContainsKey("propstoget") Then propsToGet = CType(m.MethodParameters("propstoget"), HashSet(Of String))

            Dim o As TypelessObject = TypelessObject.CreateFromPSObjects(New Collection(Of PSObject)(results.Select(Function(r) New PSObject(r)).ToList()), propsToGet)
            Return New [Return](o.GetType(), HttpStatusCode.OK, m.MethodID, m.SessionID, o)
        End If

        Return New [Return](Nothing, HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
    End Function
End Module
