Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Ellerix.Proxies

Partial Public Class PowershellProxyInstance
    Implements ImsOnLineProxy

    ''' <summary>
    ''' Raised again, unchanged, when the underlying proxy client reports that it exited.
    ''' </summary>
    Public Event ProxyExited()
    Private WithEvents _proxy As Proxies.Powershell.ProxyClient

    Private _exchSessionID As Guid
    Private _msolSessionID As Guid

    ''' <summary>
    ''' Only sessions whose flag is True are reconnected per call. A method that uses the other
    ''' session keeps whatever session ID was stored earlier. With both flags False every operation
    ''' throws InvalidOperationException.
    ''' </summary>
    Public DoConnectMSOL As Boolean = True
    Public DoConnectExch As Boolean = True

    Sub New()
        _proxy = New Proxies.Powershell.ProxyClient(True)
        Dim retConnectToProxy As Powershell.Return = _proxy.ConnectToProxy()
        ' The proxy signals success here with Accepted (202), not OK. The message shows the code
        ' as number and name, for example "[404]NotFound.".
        If retConnectToProxy.Code <> Net.HttpStatusCode.Accepted Then
            Throw New Net.WebException(
                "Unable to connect to the Powershell Proxy.  Returned status code is: [" _
                & retConnectToProxy.Code.ToString("d") & "]" _
                & retConnectToProxy.Code.ToString() & ".")
        End If
    End Sub

    Sub PurgeDeletedMSOLUser(ByVal Username As String, ByVal Password As String, ByVal ObjectIDToRemove As String) Implements ImsOnLineProxy.PurgeDeletedMSOLUser
        DoConnections(Username, Password)

        ' -RemoveFromRecycleBin deletes an already deleted user permanently. Without it, as in
        ' RemoveMsolUser, the user goes to the recycle bin.
        Dim cmdScript As String = "remove-MsolUser -ObjectID '" & If(ObjectIDToRemove, "").Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "' -RemoveFromRecycleBin -Force"
        Dim retResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, cmdScript, True)
        CheckReturnForErrors(retResult, cmdScript)
    End Sub

    Sub CloseDownProxy() Implements ImsOnLineProxy.CloseDownProxy
        ' Disconnects the proxy client. The stored session IDs are left as they are.
        _proxy.DisconnectFromProxy()
    End Sub

    ReadOnly Property ProxyClient As Powershell.ProxyClient
        Get
            Return _proxy
        End Get
    End Property

    ''' <summary>
    ''' Shared and stateless apart from the registry read, so it can be called without a proxy
    ''' connection.
    ''' </summary>
    Public Shared ReadOnly Property Office365CalculatedPassword(ByVal ExchangeOrgGUID As Guid) As String
        Get
            Dim sReturnPwd As String = ""
            Dim sSeedPwd As String = "<PASSWORD-SEED>"
            ' Uses only the first 8 bytes of ExchangeOrgGUID.ToByteArray(). Bytes below 33 get 33
            ' added and bytes above 127 are halved, so every byte lands in 33..127. For example 5
            ' becomes 38 ('&'), 200 becomes 100 ('d') and 65 stays 'A'. The bytes are decoded with
            ' Encoding.Default. Byte 127 is then turned into '?', and the PowerShell quote and
            ' escape characters (apostrophe, double quote, backtick) become '&', '#' and 'T'. The
            ' same GUID always yields the same string.
            sReturnPwd = sSeedPwd & Encoding.Default.GetString((From [char] As Byte In ExchangeOrgGUID.ToByteArray() Select CByte(If([char] < 33, [char] + 33, If([char] > 127, [char] \ 2, [char])))).ToArray, 0, 8).Replace(vbNullChar, "!").Replace(Chr(&H7F), "?").Replace("'", "&").Replace("""", "#").Replace("`", "T")

            ' Reads the current user's hive. A missing key or value leaves the default derivation
            ' unchanged.
            Using hkcuKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.6\Control")
                If hkcuKey IsNot Nothing Then
                    ' An absent value reads as False, so the alternate translation is opt-in per
                    ' user.
                    If CBool(hkcuKey.GetValue("UseAlternateO365CalculatedPassword", False)) Then
                        Dim sbCalc As New StringBuilder(sReturnPwd)

                        'alphanumeric translation - the 'bad' stuff
                        'ASCII CHARACTERS 0-255 :: bad characters are "% / \ < > [ ] { } "
                        For idx As Integer = sReturnPwd.Length - 1 To 0 Step -1
                            Select Case sbCalc(idx)
                                Case "%"c, "/"c, "\"c, "<"c, ">"c, "["c, "]"c, "{"c, "}"c
                                    ' Maps the character code mod 62 onto 0-25 = 'A'-'Z', 26-35 =
                                    ' '0'-'9' and 36-61 = 'a'-'z'. For example '%' (37) gives 'b',
                                    ' '\' (92 mod 62 = 30) gives '4', '<' (60) gives 'Y' and '{'
                                    ' (123 mod 62 = 61) gives 'z'. Each character is replaced in
                                    ' place, so the length and the scan direction do not change
                                    ' the result. The scan covers the whole string, the seed part
                                    ' included.
                                    Dim c As Integer = Asc(sbCalc(idx)) Mod 62

                                    If c < 26 Then sbCalc(idx) = Chr(65 + c) Else If c >= 36 Then sbCalc(idx) = Chr(97 + c - 36) Else sbCalc(idx) = Chr(48 + c - 26)
                            End Select
                        Next
                        sReturnPwd = sbCalc.ToString()
                    End If
                End If
            End Using
            Return sReturnPwd
        End Get
    End Property

    Public ReadOnly Property ExchSessionID() As Guid
        Get
            Return _exchSessionID
        End Get
    End Property

    Public ReadOnly Property MsolSessionID() As Guid
        Get
            Return _msolSessionID
        End Get
    End Property

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Connect to Office 365 Exchange Online Powershell using the provided credentials.  Powershell reference: http://technet.microsoft.com/en-us/library/fp161372.aspx
    ''' </summary>
    ''' <param name="username">Office365 Administrator</param>
    ''' <param name="password">Office365 Administrator Password</param>
    ''' <returns>Proxies.Powershell.Return ; NOTE you must call ReturnValue.ValueAs(Of T)() to inspect the return value of the method call</returns>
    ''' <remarks>Throws WebException if the return code is not HttpStatusCode.OK</remarks>
    Public Function ConnectO365Powershell(ByVal username As String, ByVal password As String) As Powershell.Return
        Dim srvAddress As String = "outlook.office365.com"
        ' The environment variable EllerixO365Endpoint overrides the default endpoint when it is
        ' set and non-empty.
        If Not String.IsNullOrEmpty(Environ("EllerixO365Endpoint")) Then srvAddress = Environ("EllerixO365Endpoint")
        Dim retConnectExch As Powershell.Return = _proxy.ConnectToOffice365ExchangePowershell(username, password, srvAddress)
        If retConnectExch.Code = Net.HttpStatusCode.OK Then
            ' The session ID is stored only on OK. A failed connect keeps the previous ID.
            _exchSessionID = retConnectExch.SessionID
            Return retConnectExch
        ElseIf retConnectExch.ValueType Is GetType(Exception) Then
            Throw New Net.WebException(
                "Unable to connect to Office365 Exchange powershell. Exception is: " & CType(retConnectExch.Value.Value, Exception).ToString,
                Net.WebExceptionStatus.ConnectFailure)

        Else
            Throw New Net.WebException(
                "Unable to connect to Office365 Exchange powershell. Exception is: " & retConnectExch.Code.ToString,
                Net.WebExceptionStatus.ConnectFailure)

        End If
    End Function

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Connect to Office 365 MOL Powershell using the provided credentials.  Powershell reference: http://technet.microsoft.com/en-us/library/fp161360.aspx
    ''' </summary>
    ''' <param name="username">Office365 Administrator</param>
    ''' <param name="password">Office365 Administrator Password</param>
    ''' <returns>Proxies.Powershell.Return ; NOTE you must call ReturnValue.ValueAs(Of T)() to inspect the return value of the method call</returns>
    ''' <remarks>Throws WebException if the return code is not HttpStatusCode.OK</remarks>
    Public Function ConnectMSOLPowershell(ByVal username As String, ByVal password As String) As Powershell.Return

        Dim retConnectMsol As Powershell.Return = _proxy.ConnectToMSOLPowershell(username, password)
        If retConnectMsol.Code = Net.HttpStatusCode.OK Then
            ' The session ID is stored only on OK. A failed connect keeps the previous ID.
            _msolSessionID = retConnectMsol.SessionID
            Return retConnectMsol
        ElseIf retConnectMsol.ValueType Is GetType(Exception) Then
            Throw New Net.WebException(
                "Unable to connect to Office365 MSOL powershell. Exception is: " & CType(retConnectMsol.Value.Value, Exception).ToString,
                Net.WebExceptionStatus.ConnectFailure)
        Else
            Throw New Net.WebException(
                "Unable to connect to Office365 MSOL powershell. Exception is: " & retConnectMsol.Code.ToString,
                Net.WebExceptionStatus.ConnectFailure)
        End If
    End Function

    ''' <summary>
    ''' Every public operation calls this first. It opens fresh sessions on each call and overwrites
    ''' the stored session IDs. When a connect call throws, it shows a modal dialog and retries
    ''' without limit. A returned non-OK status is not retried and ends in a WebException. The
    ''' return value is True only when both sessions connected in this call. The callers shown here
    ''' ignore it.
    ''' </summary>
    Private Function DoConnections(ByVal username As String, ByVal password As String) As Boolean
        If DoConnectExch = False AndAlso DoConnectMSOL = False Then Throw New InvalidOperationException("Both fields 'DoConnectExch' and 'DoConnectMSOL' are false.")

        Dim MsolStatus As Boolean
        Dim ExchStatus As Boolean
        Dim retValue As Proxies.Powershell.Return

        If DoConnectMSOL = True Then
            ' The loop is left only after a connect call returned without throwing, so retValue is
            ' always assigned before the status check below.
            Do
                Try
                    retValue = _proxy.ConnectToMSOLPowershell(username, password)
                Catch ex As Exception
                    ' Needs a thread that can show a modal MessageBox. The operation stays blocked
                    ' until the connect call stops throwing.
                    MessageBox.Show((String.Format("An error occurred when trying to connect to O365 MSOnline powershell. {0}[{1}]{2}{3}Press OK to try again...", vbNewLine, ex.GetType.FullName, ex.ToString, vbNewLine & vbNewLine)), "EXOv3 Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue Do
                End Try
                Exit Do
            Loop

            If retValue.Code = Net.HttpStatusCode.OK Then
                MsolStatus = True
                _msolSessionID = retValue.SessionID
            ElseIf retValue.ValueType Is GetType(Exception) Then
                Throw New Net.WebException(
                    "Unable to connect to Office365 MSOL powershell. Exception is: " + CType(retValue.Value.Value, Exception).ToString,
                    Net.WebExceptionStatus.ConnectFailure)
            Else
                Throw New Net.WebException(
                    "Unable to connect to Office365 MSOL powershell. Exception is: " + retValue.Code.ToString,
                    Net.WebExceptionStatus.ConnectFailure)
            End If
        End If

        If DoConnectExch = True Then
            Dim srvAddress As String = "outlook.office365.com"
            ' The same endpoint override as ConnectO365Powershell.
            If Not String.IsNullOrEmpty(Environ("EllerixO365Endpoint")) Then srvAddress = Environ("EllerixO365Endpoint")
            Do
                Try
                    retValue = _proxy.ConnectToOffice365ExchangePowershell(username, password, srvAddress)
                Catch ex As Exception
                    MessageBox.Show((String.Format("An error occurred when trying to connect to O365 Exchange Online powershell. {0}[{1}]{2}{3}Press OK to try again...", vbNewLine, ex.GetType.FullName, ex.ToString, vbNewLine & vbNewLine)), "EXOv3 Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue Do
                End Try
                Exit Do
            Loop

            If retValue.Code = Net.HttpStatusCode.OK Then
                ExchStatus = True
                _exchSessionID = retValue.SessionID
            ElseIf retValue.ValueType Is GetType(Exception) Then
                Throw New Net.WebException("Unable to connect to Office365 Exchange powershell. Exception is: " + CType(retValue.Value.Value, Exception).ToString, Net.WebExceptionStatus.ConnectFailure)
            Else
                Throw New Net.WebException("Unable to connect to Office365 Exchange powershell. Exception is: " + retValue.Code.ToString, Net.WebExceptionStatus.ConnectFailure)
            End If
        End If
        ' "Not MsolStatus = False" parses as Not (MsolStatus = False), which is MsolStatus itself.
        ' The result is therefore False whenever only one of the two flags is set.
        If ExchStatus AndAlso Not MsolStatus = False Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The checks run in a fixed order: typeless exception, PowerShellException,
    ''' MultipleErrorsException, plain Exception, then a generic message. An OK status returns
    ''' without inspecting the value.
    ''' </summary>
    Public Shared Sub CheckReturnForErrors(ByVal ret As Powershell.Return, ByVal script As String)
        If ret.Code <> Net.HttpStatusCode.OK Then
            ' Tested before ValueType so that a typeless exception is unwrapped to its real
            ' exception before the type checks below.
            If TypeOf ret.Value Is TypelessException Then
                Throw ret.Value.ToTyplessException().Exception
            End If
            If ret.ValueType Is GetType(Powershell.PowerShellException) Then
                Throw CType(ret.Value.Value, Exception)
            End If
            If ret.ValueType Is GetType(Powershell.MultipleErrorsException) Then
                Dim errMsg As New StringBuilder
                ' The errors are flattened into one ProxyException. The batch message comes first,
                ' then one line per inner error message.
                Dim merrs As Powershell.MultipleErrorsException = CType(CType(ret.Value, CoreType).Value, Powershell.MultipleErrorsException)
                errMsg.AppendLine(merrs.Message)
                For Each e As Exception In merrs.Exceptions
                    errMsg.AppendLine(e.Message)
                Next
                Throw New Powershell.ProxyException(errMsg.ToString)
            End If
            If ret.ValueType Is GetType(Exception) Then
                Throw CType(ret.Value.Value, Exception)
            End If
            ' The status appears as number and name, for example "[500] InternalServerError",
            ' followed by the script text.
            Throw New Powershell.ProxyException("Failed to call script: [" & ret.Code.ToString("d") & "] " & ret.Code.ToString & vbNewLine & "Script was: " & script)
        End If
    End Sub

    ''' <summary>
    ''' Only an Exception value type is unwrapped here. Other value types, including
    ''' PowerShellException and MultipleErrorsException, reach the generic message with just the
    ''' cmdlet name and status.
    ''' </summary>
    Public Shared Sub CheckReturnForErrors(ByVal ret As Powershell.Return, ByVal cmdlet As Powershell.CmdLet)
        If ret.Code <> Net.HttpStatusCode.OK Then
            If ret.ValueType Is GetType(Exception) Then
                If TypeOf ret.Value Is TypelessException Then
                    Throw ret.Value.ToTyplessException().Exception
                End If
                If TypeOf ret.Value.Value Is Exception Then
                    Throw CType(ret.Value.Value, Exception)
                End If
                ' Reached when the value type is Exception but the value itself is not an
                ' exception instance. The value's text is appended.
                Throw New Powershell.ProxyException("Failed to call cmdlet '" & cmdlet.Name & "': [" & ret.Code.ToString("d") & "] " & ret.Code.ToString & ".  " & ret.Value.ToString)
            End If
            Throw New Powershell.ProxyException("Failed to call cmdlet '" & cmdlet.Name & "': [" & ret.Code.ToString("d") & "] " & ret.Code.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Adds a FullAccess mailbox permission for an Office365 Identity (User)
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="ObjectId">Mailbox Identity</param>
    ''' <param name="TrusteeID">Office365 Identity (User) to grant the permission to.</param>
    Sub AddFullAccessMailboxPermission(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal TrusteeID As String) Implements ImsOnLineProxy.AddFullAccessMailboxPermission
        DoConnections(Username, Password)

        ' Nothing also fails this test, because VB compares Nothing equal to String.Empty.
        If ObjectId = String.Empty Then Throw New Exception("You must pass a valid 'Identity' property to this method.")
        If TrusteeID = String.Empty Then Throw New Exception("You must pass a valid 'TrusteeID' property to this method.")

        Dim cmdLet As New Powershell.CmdLet("Add-MailboxPermission", {"Identity", ObjectId}, {"User", TrusteeID}, {"AccessRights", "FullAccess"}, {"InheritanceType", "All"})
        Dim runScript As Powershell.Script = cmdLet.ToScript

        ' Arguments are passed as session variables rather than inlined, so their values need no
        ' quoting in ScriptText.
        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        ' The variables are removed before the error check, so a cmdlet that returns an error does
        ' not leave them set in the session.
        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Add a Mailbox permssion for an Office365 Identity (User)
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="objectID">Mailbox Identity</param>
    ''' <param name="trusteeID">Office365 Identity (User) to grant the permission to.</param>
    ''' <param name="permissionsAsMask">Access rights to grant</param>
    ''' <param name="denySwitch">Not used</param>
    ''' <param name="inheritanceType">Inheritance type of the permission</param>
    Public Sub AddMailboxPermission(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal trusteeID As String, ByVal permissionsAsMask As Integer, ByVal denySwitch As Boolean, ByVal inheritanceType As Integer) Implements ImsOnLineProxy.AddMailboxPermission
        DoConnections(Username, Password)
        ' Nothing also fails this test and throws ProxyException rather than a plain Exception.
        If objectID = String.Empty Then Throw New Powershell.ProxyException("You must pass a valid 'Identity' property to this method.")
        If trusteeID = String.Empty Then Throw New Powershell.ProxyException("You must pass a valid 'TrusteeID' property to this method.")
        Dim cmdLet As New Powershell.CmdLet("Add-MailboxPermission", {"Identity", objectID},
                                                                     {"User", trusteeID},
                                                                     {"AccessRights", permissionsAsMask},
                                                                     {"InheritanceType", inheritanceType},
                                                                     {"Confirm", False})

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Adds a SendAs permission to an Office365 Identity (User)  ** DEPRECATED METHOD ** - Replaced by ADD-MAILBOXPERMISSION method.
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="objectID">Recipient Identity</param>
    ''' <param name="user">Trustee to grant the permission to.</param>
    ''' <remarks>SendAs permission is now obsolete (has been deprecated by Microsoft as of June 2013).  The correct way to administer send-as permission is via ADD-MAILBOXPERMISSION</remarks>
    Public Sub AddSendAsPermission(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal user As String) Implements ImsOnLineProxy.AddSendAsPermission
        DoConnections(Username, Password)
        If objectID = String.Empty Then Throw New Powershell.ProxyException("You must pass a valid 'Identity' property to this method.")
        If user = String.Empty Then Throw New Powershell.ProxyException("You must pass a valid 'User' property to this method.")

        ' Uses Add-RecipientPermission with SendAs rather than Add-MailboxPermission.
        Dim cmdLet As New Powershell.CmdLet("Add-RecipientPermission", {"Identity", objectID},
                                                                         {"Trustee", user},
                                                                         {"AccessRights", "SendAs"}, {"Confirm", False})

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Append an Office365 Exchange Distribution Group with a list of new members.
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="ObjectId">Distribution Group Identity or Name</param>
    ''' <param name="Members">List of members to be appended to the Distribution Group</param>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Sub AppendDistributionGroupMembership(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal Members As List(Of String)) Implements ImsOnLineProxy.AppendDistributionGroupMembership
        DoConnections(Username, Password)
        Dim newMembersHandle As String = "newMembers_" & Date.Now.Ticks
        ' The member list goes over as a session variable, so member names are never spliced into
        ' script text and need no quoting.
        Dim ReturnValue As Powershell.Return = _proxy.SetVariable(_exchSessionID, newMembersHandle, Members)

        ' Each member is added by its own add-DistributionGroupMember call inside the pipeline.
        ' With an empty list the foreach body never runs.
        Dim scriptText As String = "$" & newMembersHandle & " | foreach {add-DistributionGroupMember -BypassSecurityGroupManagerCheck -Identity '" & If(ObjectId, "").Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "' -Member $_}"

        ReturnValue = _proxy.CallExchangePowershellScript(_exchSessionID, scriptText, True)

        '-- V0.6.13:  Power Shell does not return an error when trying to append (add -member) a list of members to a DL
        '--            which includes dup member values into DL membership, nor does it return an error when adding things like
        '--            invitees to DL membership (these appear in powershell as empty objects).  These actions only return a warning
        '--            and adding users which are not enabled for exchange will return a (batchable) error "AlreadyExists".  We must handle
        '--            this, otherwise it cause the entire write to halt on account of this one inconsequential error.
        If ReturnValue.Code <> Net.HttpStatusCode.OK Then

            ' A single error is tolerated when either its Reason or its Message contains
            ' "AlreadyExists". The match is a case-sensitive substring test.
            If ReturnValue.ValueType Is GetType(Powershell.PowerShellException) Then
                '-- if we have a single exception that is not 'AlreadyExists', rethrow it
                If Not CType(CType(ReturnValue.Value, CoreType).Value, Powershell.PowerShellException).Reason.Contains("AlreadyExists") AndAlso Not CType(CType(ReturnValue.Value, CoreType).Value, Exception).Message.Contains("AlreadyExists") Then
                    Throw CType(ReturnValue.Value.Value, Exception)
                End If
            ElseIf ReturnValue.ValueType Is GetType(Powershell.MultipleErrorsException) Then
                '-- if we have multiple errors, check the exception for 'AlreadyExists'
                Dim errMsg As New StringBuilder
                Dim merrs As Powershell.MultipleErrorsException = CType(CType(ReturnValue.Value, CoreType).Value, Powershell.MultipleErrorsException)
                For Each e As Exception In merrs.Exceptions
                    ' An inner error is dropped when its Reason or its Message contains
                    ' "AlreadyExists". Errors that are not PowerShellException are judged by
                    ' Message alone.
                    If Not TypeOf (e) Is Powershell.PowerShellException OrElse Not (CType(e, Powershell.PowerShellException).Reason.Contains("AlreadyExists")) Then
                        If Not e.Message.Contains("AlreadyExists") Then errMsg.AppendLine(e.Message)
                    End If
                Next

                ' If every inner error was dropped, the call counts as a success.
                If errMsg.Length <> 0 Then
                    errMsg.Insert(0, merrs.Message & vbNewLine)
                    Throw New Powershell.ProxyException(errMsg.ToString)
                End If

            Else
                '-- Expecting a straight exception type.  Look for 'AlreadyExists' in the message, otherwise fail.  An exception is NOT an org member.
                If ReturnValue.ValueType Is GetType(Exception) Then
                    If Not CType(ReturnValue.Value.ToCoreType.Value, Exception).Message.Contains("AlreadyExists") Then
                        Throw CType(ReturnValue.Value.Value, Exception)
                    End If
                Else
                    ' Reached for a non-OK status whose value is not an exception. The script text
                    ' is included to identify the failing call.
                    Throw New Powershell.ProxyException("Failed to call script: [" & ReturnValue.Code.ToString("d") & "] " & ReturnValue.Code.ToString & vbNewLine & "Script was: " & scriptText & "")
                End If
            End If
        End If
        ReturnValue = _proxy.RemoveVariable(_exchSessionID, newMembersHandle)

    End Sub

    Private Sub _proxy_ProxyExited() Handles _proxy.ProxyExited
        RaiseEvent ProxyExited()
    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Enable's an Office365 User's MSOnline Mailbox
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="UPN">MSOL User To Enable</param>
    ''' <param name="License">MSOL License</param>
    ''' <param name="UsageLocation">Usage Location of the user</param>
    Public Sub EnableMsOlMailbox(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal License As String, ByVal UsageLocation As String) Implements ImsOnLineProxy.EnableMsOlMailbox
        DoConnections(UserName, Password)

        ' VB compares Nothing equal to String.Empty, so a Nothing argument is rejected here as
        ' well.
        If UPN = String.Empty Then Throw New Exception("You must provide a valid UPN value in order to call this method.")
        If License = String.Empty Then Throw New Exception("You must provide a valid MsOnline license in order to call this method.")
        If UsageLocation = String.Empty Then Throw New Exception("You must provide a usage Location in order to call this method.")
        Dim opScript As New Xml.Linq.XElement(XName.Get("script", ""))

        With opScript
            '-- V0.6.14 - Ellerix.Proxies.MSOLEx.dll v0.8.2:   Fixes issue in GWW314539650 when enabling user with one license, adding another
            '--                                                where a valid email address has a dash in the name and it fails because of the '-' character.
            '--                       Update:  Customers who have certain license plans (E1 for example) will experience an error when assigning licenses.  Only the first license is
            '--                                applied and if the use has use of a O365 security group, that assigned license is also given to the use.  This script will workaround this
            '--                                by assigning the license defined in the properties and by detecting already assigned licenses, it will try to disable the other components in the 
            '--                                pre-assigned license for a user.  This will throw an exception if more than one license (with exchange) is assigned.

            .Add(vbLf & "                                   $user = get-MsolUser -userPrincipalName '")
            .Add(UPN.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’"))
            ' A user with no licences at all simply gets License added.
            .Add("'" & vbLf &
                 "                                  if (!(get-msoluser -userPrincipalName $user.UserPrincipalName | select-object -ExpandProperty Licenses)){" & vbLf &
                 "                                      set-MsolUserLicense -userPrincipalName $user.UserPrincipalName -AddLicenses '")
            .Add(License.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’"))
            ' $lc counts Exchange service plans across all of the user's licences. It skips
            ' archive, analytics and foundation plans, and -like matching is case-insensitive.
            ' With exactly one such plan, the first licence's SKU is re-applied with only its
            ' currently disabled non-Exchange plans disabled. A disabled Exchange plan is thereby
            ' enabled while the other disabled plans stay off. With none, License is added. With
            ' two or more, the thrown script error comes back through CheckReturnForErrors.
            .Add("'" & vbLf &
                 "                                  }" & vbLf &
                 "                                  else {" & vbLf &
                 "                                      $lc = 0" & vbLf &
                 "                                      $lics = $user.licenses" & vbLf &
                 "                                      foreach ($i in $user.licenses){" & vbLf &
                 "                                        foreach ($s in $i.servicestatus) {" & vbLf &
                 "                                            if($s.serviceplan.servicename -like 'exchange*archive*'){continue}" & vbLf &
                 "                                            if($s.serviceplan.servicename -like 'exchange*analytics*'){continue}" & vbLf &
                 "                                            if($s.serviceplan.servicename -like 'exchange*foundation*'){continue}" & vbLf &
                 "                                            if($s.serviceplan.servicename -like 'exchange*'){$lc+=1}" & vbLf &
                 "                                        }" & vbLf &
                 "                                      }" & vbLf &
                 "                                      if ($lc -eq 1) {" & vbLf &
                 "                                          $opt = New-MsolLicenseOptions -AccountSkuId $($lics[0].AccountSku.AccountName + ':' + $lics[0].AccountSku.SkuPartNumber) -DisabledPlans ($lics|select -ExpandProperty servicestatus|?{$_.provisioningstatus -eq 'Disabled' -and $_.serviceplan.servicename -notlike 'exchange*'}|select -ExpandProperty serviceplan|select -ExpandProperty servicename)" & vbLf &
                 "                                          set-MsolUserLicense -userPrincipalName $user.UserPrincipalName -LicenseOptions $opt" & vbLf &
                 "                                      }" & vbLf &
                 "                                      elseif($lc -eq 0) {" & vbLf &
                 "                                          set-MsolUserLicense -userPrincipalName $user.UserPrincipalName -AddLicenses '")
            .Add(License.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’"))
            .Add("'" & vbLf &
                 "                                      }" & vbLf &
                 "                                      else { throw ""User has multiple licenses assigned that support Exchange.  Unable to determine how to assign licenses""}" & vbLf &
                 "                                  }" & vbLf &
                 "                               ")

        End With

        ' Converting the XElement to String yields its concatenated text content, not XML markup.
        ' The element serves only as a text buffer, and no XML escaping reaches the script.
        Dim runScript As String = opScript
        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, runScript, True)

        CheckReturnForErrors(cmdResult, runScript)

    End Sub


    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Search MSOnline for a user's mail account
    ''' </summary>
    ''' <param name="SearchString">Main search string to use</param>
    ''' <returns>MsolUser</returns>
    Public Function FindMsolUser(ByVal UserName As String, ByVal Password As String, ByVal SearchString As String) As MsolUser Implements ImsOnLineProxy.FindMsolUser
        DoConnections(UserName, Password)
        ' Nothing also fails this test. The escaping below runs only after this check.
        If SearchString = String.Empty Then Throw New Exception("You must provide a valid SearchString value in order to call this method.")

        '-- Mutate the search string to handle apostrophe's
        SearchString = SearchString.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’")

        Dim scriptCmd As String = "get-MSOLUser -SearchString '" & SearchString & "'"
        ' The property list fixes which MsolUser fields come back. Fields not listed are not
        ' populated.
        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, scriptCmd, {"DisplayName", "UserPrincipalName", "IsLicensed", "ObjectID", "AlternateEmailAddresses", "BlockCredential", "City", "CloudExchangeRecipientDisplayType", "Country", "Department", "FirstName", "ImmutableId", "LastName", "Licenses", "LiveId", "MSExchRecipientTypeDetails", "Office", "OverallProvisioningStatus", "PasswordNeverExpires", "PhoneNumber", "PostalCode", "PreferredLanguage", "ProxyAddresses", "SignInName", "State", "StreetAddress", "Title", "UsageLocation", "UserType", "WhenCreated"})

        CheckReturnForErrors(cmdResult, scriptCmd)
        ' A single result can arrive either as one complex object or as a one-item collection.
        If cmdResult.ValueCount = 1 Then
            If TypeOf cmdResult.Value Is ComplexType Then Return CType(cmdResult.Value, MsolUser)

            If TypeOf cmdResult.Value Is ComplexEnumerable Then
                Dim retType As TypelessObject = CType(cmdResult.Value, ComplexCollection).Items(0)
                If TypeOf retType Is ComplexType Then Return CType(retType, MsolUser)
            End If
        ElseIf cmdResult.ValueCount > 1 Then
            ' More than one match is an error rather than a choice of the first match.
            Throw New InvalidCastException("The SearchString returned more than one result.  This method expects only a single result to be returned.")

        End If

        ' Zero matches, or a single result that is not a complex object, yield Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' GUI Exposed Method.
    ''' Returns a default DateTime value.
    ''' </summary>
    ''' <returns>DateTime</returns>
    Public Function GetDateTime() As Date Implements ImsOnLineProxy.GetDateTime
        ' Nothing converts to the default Date value.
        Return Nothing
    End Function

    ''' <summary>
    ''' GUI Exposed Method.
    ''' Returns an Office365OrgInfo object containing the exchange organisation name, is synchronised, guid etc.
    ''' </summary>
    ''' <returns>Office365OrgInfo</returns>
    Public Function GetExchangeOrgDetails(ByVal UserName As String, ByVal Password As String) As Office365OrgInfo Implements ImsOnLineProxy.GetExchangeOrgDetails
        DoConnections(UserName, Password)
        Dim scriptCmd As String = "get-OrganizationConfig"
        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, scriptCmd, True)

        CheckReturnForErrors(cmdResult, scriptCmd)

        Return cmdResult.Value
    End Function

    ''' <summary>
    ''' GUI Exposed Method.
    ''' Return the mailbox that matches the parameters
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="Parameters">Search Parameters to use to judge if the returned value is valid and is the object we are moving.</param>
    ''' <returns>Office365Mailbox</returns>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Function GetMailbox(UserName As String, Password As String, Parameters As Dictionary(Of String, String)) As Office365Mailbox Implements ImsOnLineProxy.GetMailbox

        DoConnections(UserName, Password)
        Dim cmdLet As New Powershell.CmdLet("get-Mailbox")
        For Each pKVP As KeyValuePair(Of String, String) In Parameters
            cmdLet.Arguments.Add(pKVP.Key, pKVP.Value)
        Next
        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

        Return cmdResult.Value
    End Function

    ''' <summary>
    ''' GUI Exposed Method.
    ''' Returns an MsolUser object using the passed in UPN name
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="UPN">User Principle Name to use in the MSOLUser fetch method</param>
    ''' <returns>MsolUser</returns>
    Public Function GetMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String) As MsolUser Implements ImsOnLineProxy.GetMsolUser
        DoConnections(UserName, Password)
        ' UPN must not be Nothing here, because Replace is called on it directly.
        Dim scriptCmd As String = "get-MsolUser -UserPrincipalName '" & UPN.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'"
        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, scriptCmd, {"DisplayName", "UserPrincipalName", "IsLicensed", "ObjectID", "AlternateEmailAddresses", "BlockCredential", "City", "CloudExchangeRecipientDisplayType", "Country", "Department", "FirstName", "ImmutableId", "LastName", "Licenses", "LiveId", "MSExchRecipientTypeDetails", "Office", "OverallProvisioningStatus", "PasswordNeverExpires", "PhoneNumber", "PostalCode", "PreferredLanguage", "ProxyAddresses", "SignInName", "State", "StreetAddress", "Title", "UsageLocation", "UserType", "WhenCreated"})

        CheckReturnForErrors(cmdResult, scriptCmd)

        Return CType(cmdResult.Value, MsolUser)

    End Function

    ''' <summary>
    ''' GUI Exposed Method.
    ''' Returns a default PID value of 0.
    ''' </summary>
    ''' <returns>int</returns>
    Public Function GetPID() As Integer Implements ImsOnLineProxy.GetPID
        ' Nothing converts to 0 for Integer.
        Return Nothing
    End Function

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Create a new Office365 Exchange Distribution Group at the server.
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="Name">Distribution Group Name</param>
    ''' <param name="GroupAlias">O365 Alias</param>
    ''' <param name="DisplayName">Distribution Group DisplayName</param>
    ''' <returns>Office365ExchangeGroup item</returns>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Function NewDistributionGroup(ByVal Username As String, ByVal Password As String, ByVal Name As String, ByVal GroupAlias As String, ByVal DisplayName As String, ByVal GroupType As NewGroupType) As Office365ExchangeGroup Implements ImsOnLineProxy.NewDistributionGroup
        DoConnections(Username, Password)
        Dim scriptCmd As New StringBuilder
        ' Doubling escapes a single quote inside a PowerShell single-quoted string. PowerShell
        ' also treats the curly quotes as single quotes, so they are doubled too. For example
        ' O'Brien becomes 'O''Brien'.
        scriptCmd.Append("new-DistributionGroup -Name '").Append(If(Name, "").Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’")).Append("' -IgnoreNamingPolicy")
        ' DisplayName and Alias are sent only when non-empty.
        If Not String.IsNullOrEmpty(DisplayName) Then scriptCmd.Append(" -DisplayName '" & DisplayName.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'")

        If Not String.IsNullOrEmpty(GroupAlias) Then scriptCmd.Append(" -Alias '" & GroupAlias.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'")

        ' Any other GroupType sends no -Type, leaving the type to the cmdlet's default.
        If GroupType = NewGroupType.Distribution Then scriptCmd.Append(" -Type Distribution") Else If GroupType = NewGroupType.Security Then scriptCmd.Append(" -Type Security")

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, scriptCmd.ToString, True)

        CheckReturnForErrors(cmdResult, scriptCmd.ToString)

        Return CType(cmdResult.Value, Office365ExchangeGroup)
    End Function

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Create a new Office365 Exchange MailUser.
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="DisplayName">Display Name</param>
    ''' <param name="Name">Name</param>
    ''' <param name="UserAlias">User Alias</param>
    ''' <param name="ExternalEmailAddress">External Email Address</param>
    ''' <param name="UPN">User Principal Name</param>
    ''' <param name="MailUserPassword">PlainText Password string</param>
    ''' <param name="RemotePowerShellEnabled">Enable PowershellAccess</param>
    ''' <param name="Parameters">Name/Value Pair additional command line parameters</param> 
    ''' <returns>Office365MailUser</returns>
    Public Function NewMailUser(ByVal UserName As String, ByVal Password As String, ByVal DisplayName As String, ByVal Name As String, ByVal UserAlias As String, ByVal ExternalEmailAddress As String, ByVal UPN As String, ByVal MailUserPassword As String, Optional ByVal RemotePowerShellEnabled As Boolean = True, Optional Parameters As Dictionary(Of String, Object) = Nothing) As Office365MailUser Implements ImsOnLineProxy.NewMailUser
        DoConnections(UserName, Password)
        Dim cResult As Proxies.Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, "ConvertTo-SecureString '" & MailUserPassword.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "' -AsPlainText -Force", True)
        ' Only a label is passed, so a failure message does not carry the script text.
        CheckReturnForErrors(cResult, "ConvertTo-SecureString")
        Dim cmdLet As New Powershell.CmdLet("new-MailUser")
        If Parameters IsNot Nothing Then
            For Each p As KeyValuePair(Of String, Object) In Parameters
                ' Entries with a Nothing value are skipped rather than sent as empty arguments.
                If p.Value IsNot Nothing Then cmdLet.Arguments.Add(p.Key, p.Value)
            Next
        End If

        cmdLet.Argument("MicrosoftOnlineServicesID") = UPN
        cmdLet.Argument("Name") = Name
        cmdLet.Argument("DisplayName") = DisplayName
        cmdLet.Argument("Alias") = UserAlias
        cmdLet.Argument("ExternalEmailAddress") = ExternalEmailAddress
        cmdLet.Argument("RemotePowershellEnabled") = RemotePowerShellEnabled
        ' The object returned by ConvertTo-SecureString becomes the Password argument value.
        cmdLet.Argument("Password") = cResult.Value.Value

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

        Return cmdResult.Value

    End Function

    ''' <summary>
    ''' Remove a MailUser from the O365 tenant.
    ''' </summary>
    ''' <param name="Identity">Identity to remove from O365 tenant</param>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Sub RemoveMailUser(ByVal Username As String, ByVal Password As String, ByVal Identity As String) Implements ImsOnLineProxy.RemoveMailUser
        DoConnections(Username, Password)
        Dim scriptCmd As String = "remove-MailUser '" & Identity.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "' -Confirm:$False"
        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, scriptCmd, True)
        CheckReturnForErrors(cmdResult, scriptCmd)

    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Deletes an MsolUser from office365.
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="ObjectIDToRemove">ObjectID of user to remove</param>
    Public Sub RemoveMsolUser(ByVal UserName As String, ByVal Password As String, ByVal ObjectIDToRemove As String) Implements ImsOnLineProxy.RemoveMsolUser
        DoConnections(UserName, Password)
        ' A Nothing ObjectIDToRemove becomes an empty quoted string instead of throwing.
        Dim scriptCmd As String = "remove-MsolUser -ObjectID '" & If(ObjectIDToRemove, "").Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "' -Force"
        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, scriptCmd, True)
        CheckReturnForErrors(cmdResult, scriptCmd)
    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Replace an Office365 Exchange Distribution Group's membership membership.  Note that all existing members will be replaced with the incoming set of members.
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="ObjectId">Distribution Group Identity or Name</param>
    ''' <param name="Members">List of members to be replace the existing DistributionGroup membership</param>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Sub ReplaceDistributionGroupMembership(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal Members As List(Of String)) Implements ImsOnLineProxy.ReplaceDistributionGroupMembership
        DoConnections(Username, Password)

        Dim cmdLet As New Powershell.CmdLet("update-DistributionGroupMember")
        cmdLet.Argument("Identity") = ObjectId
        cmdLet.Argument("Confirm") = False
        cmdLet.Argument("BypassSecurityGroupManagerCheck") = True
        ' update-DistributionGroupMember replaces the whole membership with this array. Members
        ' must not be Nothing.
        cmdLet.Argument("Members") = Members.ToArray

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Set a CAS Mailbox
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="ObjectId">Mailbox ID to modify the parameters of.</param>
    ''' <param name="Parameters">Name/Value Pair set of Parameters to modify on a SPECIFIC mailbox.  This function only needs to know the parameters that need to be changed.</param>
    Public Sub SetCASMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal Parameters As Dictionary(Of String, Object)) Implements ImsOnLineProxy.SetCASMailbox
        DoConnections(UserName, Password)
        '-- An array of all the new properties to set.
        Dim cmdlet As New Powershell.CmdLet("set-CASMailbox")
        ' Unlike the other setters, Nothing values are passed through. Parameters must not be
        ' Nothing.
        For Each param As KeyValuePair(Of String, Object) In Parameters
            cmdlet.Argument(param.Key) = param.Value
        Next
        ' Identity is assigned after the caller's parameters, so any "Identity" entry in
        ' Parameters does not decide the target.
        cmdlet.Argument("Identity") = ObjectId

        Dim runScript As Powershell.Script = cmdlet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdlet)
    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Set an Office365 Exchange Distribution Group
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="objectID">Exchange Distribution Group ID to modify the parameters of.</param>
    ''' <param name="Parameters">Name/Value Pair set of Parameters to modify on a SPECIFIC distribution group.  This function only needs to know the parameters that need to be changed.</param>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Sub SetDistributionGroup(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal Parameters As Dictionary(Of String, Object)) Implements ImsOnLineProxy.SetDistributionGroup
        DoConnections(Username, Password)
        '-- An array of all the new properties to set.
        Dim cmdLet As New Powershell.CmdLet("set-DistributionGroup")
        For Each param As KeyValuePair(Of String, Object) In Parameters
            ' Parameters must not be Nothing here, unlike in SetMsolUser. Nothing values are
            ' skipped.
            If param.Value IsNot Nothing Then cmdLet.Argument(param.Key) = param.Value
        Next

        cmdLet.Argument("Identity") = objectID

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub


    Public Function SetMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal Parameters As Dictionary(Of String, Object)) As Office365Mailbox Implements ImsOnLineProxy.SetMailbox
        DoConnections(UserName, Password)
        '-- An array of all the new properties to set.
        Dim cmdlet As New Powershell.CmdLet("set-Mailbox")
        For Each param As KeyValuePair(Of String, Object) In Parameters
            If Not param.Value Is Nothing Then cmdlet.Argument(param.Key) = param.Value
        Next
        cmdlet.Argument("Identity") = ObjectId

        Dim runScript As Powershell.Script = cmdlet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdlet)

        '-- Does the fetch after the set operation.
        Dim strScript As String = "get-Mailbox '" & If(ObjectId, "").Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'"
        cmdResult = _proxy.CallExchangePowershellScript(_exchSessionID, strScript, True)
        CheckReturnForErrors(cmdResult, strScript)

        Return cmdResult.Value

    End Function

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Set a Mailbox's Regional Configuration.
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="Identity">Mailbox ID to modify the parameters of.</param>
    ''' <param name="LocalizeDefaultFolderName">Specifies whether the default mailbox folders names in the preferred language included in the Language parameter should be used. False by default</param>
    ''' <param name="Language">Specifies the language you want to set for the mailbox root display name, and when LocalizeDefaultFolderName parameter is set to true, the default mailbox folder names get localized to the specified language</param>
    ''' <param name="DateFormat">Specifies the date format to set rhe date format that is used in Outlook on the web to be displayed in the mailbox time zone for the users.</param>
    ''' <param name="TimeFormat">Specifies the time format to set the time format that is used in Outlook on the web to be displayed in the mailbox time zone for the users.</param>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Sub SetMailboxRegionalConfiguration(ByVal Username As String, ByVal Password As String, ByVal Identity As String, ByVal LocalizeDefaultFolderName As Boolean, ByVal Language As String, ByVal DateFormat As String, ByVal TimeFormat As String) Implements ImsOnLineProxy.SetMailboxRegionalConfiguration
        DoConnections(Username, Password)
        '-- An array of all the new properties to set.
        Dim cmdlet As New Powershell.CmdLet("set-MailboxRegionalConfiguration")
        cmdlet.Argument("Identity") = Identity
        cmdlet.Argument("LocalizeDefaultFolderName") = LocalizeDefaultFolderName
        cmdlet.Argument("Language") = Language
        cmdlet.Argument("DateFormat") = DateFormat
        cmdlet.Argument("TimeFormat") = TimeFormat

        Dim runScript As Powershell.Script = cmdlet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdlet)
    End Sub


    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Set an Office365 Exchange MailUser using the Name|Value pair parameters provided
    ''' </summary>
    ''' <param name="Username">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="Identity">MailUser ID to modify the parameters of.</param>
    ''' <param name="Parameters">Name/Value Pair set of Parameters to modify on a SPECIFIC mail user.  This function only needs to know the parameters that need to be changed.</param>
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Sub SetMailUser(ByVal Username As String, ByVal Password As String, ByVal Identity As String, ByVal Parameters As Dictionary(Of String, Object)) Implements ImsOnLineProxy.SetMailUser
        DoConnections(Username, Password)
        '-- An array of all the new properties to set.

        Dim cmdLet As New Powershell.CmdLet("set-MailUser")
        For Each param As KeyValuePair(Of String, Object) In Parameters
            If param.Value IsNot Nothing Then cmdLet.Argument(param.Key) = param.Value
        Next
        cmdLet.Argument("Identity") = Identity

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_exchSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallExchangePowershellScript(_exchSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub

    ''' <summary>
    ''' Main GUI Exposed Method.
    ''' Sets an Office 365 MsolUser using a Name/Value pair of parameters.  Optionally (default) returns a MsolUser to the caller.
    ''' </summary>
    ''' <param name="UserName">Office365 Administrator</param>
    ''' <param name="Password">Office365 Administrator Password</param>
    ''' <param name="UPN">The UPN value of the user to set the new parameters on.</param>
    ''' <param name="Parameters">Name/Value Pair set of Parameters to modify on a SPECIFIC user.  This function only needs to know the parameters that need to be changed.</param>
    ''' <param name="ReturnMsolUser">Returns the changed user back to the calling function</param> 
    ''' <remarks>Throws an exception if the powershell command fails</remarks>
    Public Function SetMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal Parameters As Dictionary(Of String, Object), Optional ByVal ReturnMsolUser As Boolean = True) As MsolUser Implements ImsOnLineProxy.SetMsolUser
        DoConnections(UserName, Password)

        '-- An array of all the new properties to set.
        Dim cmdLet As New Powershell.CmdLet("set-MsolUser")
        ' Nothing Parameters is allowed and results in a call carrying only UserPrincipalName.
        If Parameters IsNot Nothing Then
            For Each param As KeyValuePair(Of String, Object) In Parameters
                If param.Value IsNot Nothing Then cmdLet.Argument(param.Key) = param.Value
            Next
        End If
        cmdLet.Argument("UserPrincipalName") = UPN

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_msolSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_msolSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)
        ' With ReturnMsolUser False the follow-up fetch is skipped and Nothing is returned.
        If Not ReturnMsolUser Then Return Nothing
        ' UPN must not be Nothing here, because Replace is called on it directly.
        Dim scriptExec As String = "get-MsolUser -UserPrincipalName '" & UPN.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'"
        cmdResult = _proxy.CallMSOLPowershellScript(_msolSessionID, scriptExec, {"DisplayName", "UserPrincipalName", "IsLicensed", "ObjectID", "AlternateEmailAddresses", "BlockCredential", "City", "CloudExchangeRecipientDisplayType", "Country", "Department", "FirstName", "ImmutableId", "LastName", "Licenses", "LiveId", "MSExchRecipientTypeDetails", "Office", "OverallProvisioningStatus", "PasswordNeverExpires", "PhoneNumber", "PostalCode", "PreferredLanguage", "ProxyAddresses", "SignInName", "State", "StreetAddress", "Title", "UsageLocation", "UserType", "WhenCreated"})
        CheckReturnForErrors(cmdResult, scriptExec)

        Return CType(cmdResult.Value, MsolUser)
    End Function

    Public Sub SetMsolUserPassword(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal NewPassword As String, Optional ByVal RequireUserToChangePassword As Boolean = False) Implements ImsOnLineProxy.SetMsolUserPassword
        DoConnections(UserName, Password)
        Dim cmdLet As New Powershell.CmdLet("set-MsolUserPassword")
        cmdLet.Argument("NewPassword") = NewPassword
        ' When True, the user must change the password at next sign-in.
        cmdLet.Argument("ForceChangePassword") = RequireUserToChangePassword
        cmdLet.Argument("ObjectID") = ObjectId

        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_msolSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_msolSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

    End Sub

    Function NewMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal DisplayName As String, Optional ByVal UsageLocation As String = "US", Optional ByVal AlternateEmailAddresses As String() = Nothing, Optional ByVal ForceChangePassword As Boolean = False, Optional ByVal PasswordNeverExpires As Boolean = False, Optional ByVal UserPassword As String = "") As MsolUser Implements ImsOnLineProxy.NewMsolUser
        DoConnections(UserName, Password)
        Dim cmdLet As New Powershell.CmdLet("new-MsolUser")
        ' An empty UsageLocation sends no argument at all rather than an empty one.
        If Not String.IsNullOrEmpty(UsageLocation) Then cmdLet.Argument("UsageLocation") = UsageLocation
        cmdLet.Argument("ForceChangePassword") = ForceChangePassword

        ' Sent only when True. Otherwise the cmdlet's default applies.
        If PasswordNeverExpires Then cmdLet.Argument("PasswordNeverExpires") = PasswordNeverExpires
        If Not String.IsNullOrEmpty(UserPassword) Then
            cmdLet.Argument("Password") = UserPassword
            ' Relaxes the strong-password rule only when an explicit password is supplied. Without
            ' one, neither argument is sent.
            cmdLet.Argument("StrongPasswordRequired") = False
        End If

        ' An empty array is treated like Nothing and not sent.
        If AlternateEmailAddresses IsNot Nothing AndAlso AlternateEmailAddresses.Length > 0 Then cmdLet.Argument("AlternateEmailAddresses") = AlternateEmailAddresses
        cmdLet.Argument("UserPrincipalName") = UPN
        cmdLet.Argument("DisplayName") = DisplayName
        Dim runScript As Powershell.Script = cmdLet.ToScript

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.SetVariable(_msolSessionID, varName.Key, varName.Value)
        Next

        Dim cmdResult As Powershell.Return = _proxy.CallMSOLPowershellScript(_msolSessionID, runScript.ScriptText, True)

        For Each varName As KeyValuePair(Of String, Object) In runScript.ScriptVars
            _proxy.RemoveVariable(_msolSessionID, varName.Key)
        Next

        CheckReturnForErrors(cmdResult, cmdLet)

        Return cmdResult.Value
    End Function

End Class
