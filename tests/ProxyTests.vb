Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Ellerix.MSOL
Imports Ellerix.Proxies.Powershell
Imports Ellerix.Proxies.ЛИСЭНСЬ
Imports Xunit

<CollectionDefinition("Proxy", DisableParallelization:=True)>
Public Class ProxyCollection
End Class

''' <summary>
''' 006's PowershellProxyInstance as a program uses it: it starts the proxy exe in out/ (015), which
''' runs the Exchange commands in the PowerShell stand-in and the MSOnline ones in MSOLProxy.exe.
''' Each test disconnects at its end, so the tray's "Shutdown Proxy" may end the proxy at any time.
''' </summary>
<Collection("Proxy")>
Public Class ProxyTests
    Implements IClassFixture(Of ProxyTests.Tenant)

    Private Const Admin As String = "Administrator@source.example"
    Private Const AdminPassword As String = "Source#Pass1"

    ''' <summary>The windows there were before the proxy started; its tray icon's window is not among them.</summary>
    Private Shared _otherWindows As String()

    ''' <summary>
    ''' Points the MSOnline and directory stand-ins at copies of their files and Exchange Online at
    ''' the directory's Exchange server; ends a proxy still running at the end through its tray menu.
    ''' </summary>
    Public Class Tenant
        Implements IDisposable

        Public Sub New()
            _otherWindows = Windows(False)
            For Each data As String() In {({"ELLERIX_MSOL", "msol.xml"}), ({"ELLERIX_DIRECTORY", "directory.xml"})}
                Dim copy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & "-" & data(1))
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, data(1)), copy)
                Environment.SetEnvironmentVariable(data(0), copy)
            Next
            Environment.SetEnvironmentVariable("EllerixO365Endpoint", "SRCEX1")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If MailSlotWriter.SlotExists("Powershell.Proxy.SlotIn.v1.0.0.0") Then ClickShutdownProxy()
        End Sub
    End Class

    <Fact>
    Public Sub RunsAnExchangeCmdletThroughTheProxy()
        Dim proxy As New PowershellProxyInstance()
        Try
            Dim mailbox As Office365Mailbox = proxy.GetMailbox(Admin, AdminPassword, New Dictionary(Of String, String) From {{"Identity", "aadams"}})
            Assert.Equal("Alice Adams", mailbox.DisplayName)

            ' A failing cmdlet (not a script) is reported by its name and status only.
            Dim failed As ProxyException = Assert.Throws(Of ProxyException)(Sub() proxy.GetMailbox(Admin, AdminPassword, New Dictionary(Of String, String) From {{"Identity", "nobody"}}))
            Assert.Equal("Failed to call cmdlet 'get-Mailbox': [500] InternalServerError", failed.Message)
        Finally
            proxy.CloseDownProxy()
        End Try
    End Sub

    <Fact>
    Public Sub RunsAnMSOnlineCallThroughTheProxy()
        Dim proxy As New PowershellProxyInstance()
        Try
            Dim user As MsolUser = proxy.GetMsolUser(Admin, AdminPassword, "jane.doe@target.example")
            Assert.Equal("Jane Doe", user.DisplayName)
            Assert.True(user.IsLicensed)
            Assert.Equal({"SMTP:jane.doe@target.example", "smtp:jane.doe@ellerixdemo.onmicrosoft.com"}, user.ProxyAddresses)
            Assert.Equal("ellerixdemo:ENTERPRISEPACK", user.Licenses.Single().AccountSkuId)
            Assert.Equal("EXCHANGE_S_ENTERPRISE", user.Licenses.Single().ServiceStatus(0).serviceplan.ServiceName)
        Finally
            proxy.CloseDownProxy()
        End Try
    End Sub

    ''' <summary>
    ''' 006's Exchange Online methods on seed and new recipients: each change lands on the directory's
    ''' objects, and the reads find them.
    ''' </summary>
    <Fact>
    Public Sub AdministersExchangeRecipientsThroughTheProxy()
        Dim proxy As New PowershellProxyInstance()
        Try
            Assert.Equal("Source Org", proxy.GetExchangeOrgDetails(Admin, AdminPassword).Name)
            Assert.Equal(4, proxy.GetAllMailboxes(Admin, AdminPassword).Count)
            Assert.Equal("moved", proxy.SetMailbox(Admin, AdminPassword, "bbrown", New Dictionary(Of String, Object) From {{"CustomAttribute5", "moved"}}).CustomAttribute5)
            proxy.SetCASMailbox(Admin, AdminPassword, "bbrown", New Dictionary(Of String, Object) From {{"OWAEnabled", False}})
            proxy.AddFullAccessMailboxPermission(Admin, AdminPassword, "bbrown", "cclark")

            Assert.Equal("projectx@source.example", proxy.NewDistributionGroup(Admin, AdminPassword, "Project X", "projectx", "Project X", NewGroupType.Security).PrimarySmtpAddress)
            proxy.AppendDistributionGroupMembership(Admin, AdminPassword, "projectx", New List(Of String) From {"aadams", "ddavis"})
            ' A member already there is no failure.
            proxy.AppendDistributionGroupMembership(Admin, AdminPassword, "projectx", New List(Of String) From {"aadams"})

            proxy.NewMailUser(Admin, AdminPassword, "Mia Mail", "Mia Mail", "mmail", "mia@partner.example", "mmail@source.example", "Mia#Pass1")
            Assert.Equal("SMTP:mia@partner.example", proxy.GetMailUser(Admin, AdminPassword, "mmail").Single().ExternalEmailAddress)
            ' The new mail user signs in with its own password, not the administrator's.
            Assert.Equal("Mia#Pass1", XDocument.Load(Environment.GetEnvironmentVariable("ELLERIX_DIRECTORY"))...<object>.Single(Function(o) o.@dn = "CN=Mia Mail,CN=Users,DC=source,DC=example").<a>.Single(Function(a) a.@n = "unicodePwd").Value)
            proxy.RemoveMailUser(Admin, AdminPassword, "mmail")
            Assert.Empty(proxy.GetMailUser(Admin, AdminPassword, GetALLMailUsers:=True))
        Finally
            proxy.CloseDownProxy()
        End Try

        Dim directory As XDocument = XDocument.Load(Environment.GetEnvironmentVariable("ELLERIX_DIRECTORY"))
        Dim values = Function(dn As String, name As String) directory...<object>.Single(Function(o) o.@dn = dn).<a>.Where(Function(a) a.@n = name).Select(Function(a) a.Value).ToArray()
        Assert.Equal({"OWA§0"}, values("CN=Bob Brown,OU=Staff,DC=source,DC=example", "protocolSettings"))
        Assert.Equal({"CN=Carol Clark,OU=Staff,DC=source,DC=example"}, values("CN=Bob Brown,OU=Staff,DC=source,DC=example", "msExchDelegateListLink"))
        Assert.Single(values("CN=Bob Brown,OU=Staff,DC=source,DC=example", "msExchMailboxSecurityDescriptor"))
        Assert.Equal({"CN=Alice Adams,OU=Staff,DC=source,DC=example", "CN=Dave Davis,OU=Staff,DC=source,DC=example"}, values("CN=Project X,CN=Users,DC=source,DC=example", "member"))
    End Sub

    ''' <summary>
    ''' EnableMsOlMailbox's licence script: a user without licences gets the SKU; a user with one
    ''' Exchange plan keeps the plans it has disabled.
    ''' </summary>
    <Fact>
    Public Sub EnablesAnMSOnlineMailboxThroughTheProxy()
        Dim proxy As New PowershellProxyInstance()
        Try
            proxy.EnableMsOlMailbox(Admin, AdminPassword, "john.smith@target.example", "ellerixdemo:ENTERPRISEPACK", "GB")
            proxy.EnableMsOlMailbox(Admin, AdminPassword, "jane.doe@target.example", "ellerixdemo:ENTERPRISEPACK", "US")
        Finally
            proxy.CloseDownProxy()
        End Try

        Dim statuses = Function(upn As String) XDocument.Load(Environment.GetEnvironmentVariable("ELLERIX_MSOL"))...<User>.Single(Function(u) u.<UserPrincipalName>.Value = upn)...<ServiceStatus>.<ProvisioningStatus>.Select(Function(s) s.Value).ToArray()
        Assert.Equal({"Success", "Success"}, statuses("john.smith@target.example"))
        Assert.Equal({"Success", "Disabled"}, statuses("jane.doe@target.example"))
    End Sub

    <Fact>
    Public Sub AFailingCommandComesBackAsPowerShellException()
        Dim proxy As New PowershellProxyInstance()
        Try
            Dim failed As PowerShellException = Assert.Throws(Of PowerShellException)(Sub() proxy.GetMsolUser(Admin, AdminPassword, "nobody@target.example"))
            Assert.Equal("nobody@target.example", failed.Target)
        Finally
            proxy.CloseDownProxy()
        End Try
    End Sub

    ''' <summary>
    ''' Two callers of the proxy and their MSOnline sessions, each in its own MSOLProxy.exe.
    ''' </summary>
    <Fact>
    Public Sub KeepsEachCallersMSOnlineSessions()
        Dim first As New ProxyClient(), second As New ProxyClient()
        ' Two loaded assemblies share a simple name.
        For i As Integer = 1 To 2
            AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName("Ellerix.Twin"), Reflection.Emit.AssemblyBuilderAccess.Run)
        Next
        Assert.Equal(Net.HttpStatusCode.Accepted, first.ConnectToProxy().Code)
        second.ConnectToProxy()
        Try
            Dim taken As Guid = first.ConnectToMSOLPowershell("first@target.example", "x").SessionID
            Dim own As Guid = second.ConnectToMSOLPowershell("second@target.example", "x").SessionID
            ' Taking up the first caller's session leaves the second caller's own one to it.
            Assert.Equal(taken, second.ConnectToMSOLPowershell("first@target.example", "x").SessionID)
            Assert.Equal(own, second.ConnectToMSOLPowershell("second@target.example", "x").SessionID)
            ' A variable read from an MSOnline session is of the type of the value its process sent.
            Assert.Equal(GetType(String), second.GetVariable(own, "x").ValueType)
            ' A value that cannot be sent fails its call at once.
            Dim unsent = Tasks.Task.Run(Function() second.SetVariable(own, "address", New Net.Mail.MailAddress("second@target.example")))
            Assert.True(unsent.Wait(30000), "The call waits for the answer to a message never sent.")
            Assert.Equal(Net.HttpStatusCode.InternalServerError, unsent.Result.Code)

            ' A session process that ends before it answers a call ends the call.
            Dim helper As String = Directory.GetDirectories("/proc").Select(AddressOf Path.GetFileName).Single(Function(pid) pid.All(AddressOf Char.IsDigit) AndAlso File.Exists("/proc/" & pid & "/cmdline") AndAlso File.ReadAllText("/proc/" & pid & "/cmdline").Contains("/msolInstanceID=" & taken.ToString()))
            Dim signal = Sub(name As String) Process.Start(New ProcessStartInfo("kill", "-" & name & " " & helper) With {.UseShellExecute = False}).WaitForExit()
            signal("STOP")
            Dim unanswered = Tasks.Task.Run(Function() first.CallMSOLPowershellScript(taken, "Get-MsolDomain"))
            Thread.Sleep(2000)
            signal("KILL")
            Assert.True(unanswered.Wait(30000), "The call still waits.")
            Assert.Equal(Net.HttpStatusCode.ServiceUnavailable, unanswered.Result.Code)
            ' Once the proxy has dropped the ended session, the callers keep their others.
            Assert.True(SpinWait.SpinUntil(Function() Not CBool(CType(first.MSOLSessionExists("first@target.example").Value, Ellerix.Proxies.CoreType).Value), 10000))
            Assert.Equal(own, second.ConnectToMSOLPowershell("second@target.example", "x").SessionID)
        Finally
            first.DisconnectFromProxy()
            second.DisconnectFromProxy()
        End Try
    End Sub

    <Fact>
    Public Sub RefusesALogPathItCannotCreate()
        Dim client As New ProxyClient()
        client.ConnectToProxy()
        Dim inTheWay As String = Path.GetTempFileName()
        Try
            Assert.Equal(Net.HttpStatusCode.NotFound, CType(client.SetProxyLogPath(Path.Combine(inTheWay, "logs")), [Return]).Code)
        Finally
            client.DisconnectFromProxy()
            File.Delete(inTheWay)
        End Try
        ' The proxy goes on with its log where it was.
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ProxyLog.svclog")))
    End Sub

    <Fact>
    Public Sub TrayShutdownEndsTheProxyOnceNoCallerIsLeft()
        Dim proxy As New PowershellProxyInstance()
        Dim exited As New ManualResetEvent(False)
        AddHandler proxy.ProxyExited, Sub() exited.Set()

        proxy.CloseDownProxy()
        ClickShutdownProxy()

        Assert.True(exited.WaitOne(30000), "The proxy did not end.")
    End Sub

    ''' <summary>
    ''' Right-clicks the proxy's windows, newest first, until one opens a menu (the tray icon's),
    ''' then clicks that menu's first item, "Shutdown Proxy".
    ''' </summary>
    Private Shared Sub ClickShutdownProxy()
        Xdo("mousemove 300 300")
        For Each window As String In Windows(False).Except(_otherWindows).Reverse()
            Dim shown As String() = Windows(True)
            Xdo("click --window " & window & " 3")
            Thread.Sleep(500)
            Dim menu As String = Windows(True).Except(shown).FirstOrDefault()
            If menu IsNot Nothing Then
                Dim position As Match = Regex.Match(Xdo("getwindowgeometry " & menu), "Position: (\d+),(\d+)")
                Xdo("mousemove " & (CInt(position.Groups(1).Value) + 20) & " " & (CInt(position.Groups(2).Value) + 10) & " click 1")
                Return
            End If
        Next
    End Sub

    Private Shared Function Windows(ByVal onlyVisible As Boolean) As String()
        Return Xdo("search " & If(onlyVisible, "--onlyvisible", "--all") & " --name """"").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Shared Function Xdo(ByVal arguments As String) As String
        Dim start As New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(start)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function
End Class
